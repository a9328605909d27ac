/*
 * Compiles three small assemblies once, through an xUnit collection fixture, into the test folder.
 * AsmInfo is then checked against them: the signed assembly's identity and key token, module and
 * reference listing, telling assemblies from other files, the CLR version recommendation and the
 * list of files to deploy. Every test class marked with the "Built" collection shares one Built
 * instance, so the compiling happens once for all of them.
 */
using System;
using System.CodeDom.Compiler;
using System.IO;
using System.Security.Cryptography;
using Microsoft.CSharp;
using netDeploy;
using Xunit;

namespace netDeploy.Tests
{
    /// <summary>
    /// Assemblies the tests compile: Dep (unsigned), App (unsigned, uses Dep) and Signed (strong-named).
    /// They are written beside the tests, where Assembly.Load finds App's reference to Dep.
    /// </summary>
    public class Built
    {
        /// <summary>
        /// Outputs go in the tests' base directory so that loading App finds Dep by ordinary
        /// probing.
        /// </summary>
        public readonly string Folder = AppDomain.CurrentDomain.BaseDirectory;
        public readonly string Dep, App, Signed, CoreFilesList = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CoreFilesList.xml");

        public Built()
        {
            string key = Path.Combine(Folder, "key.snk");
            // A fresh 1024-bit key pair, private part included, is written on each fixture build,
            // so the public key token changes from run to run.
            File.WriteAllBytes(key, new RSACryptoServiceProvider(1024).ExportCspBlob(true));
            Dep = Compile("netDeployTestDep", "public class Dep {}", null);
            // Dep must exist first, because App derives from Dep and is compiled against its path.
            App = Compile("netDeployTestApp", "public class App : Dep {}", null, Dep);
            Signed = Compile("netDeployGacProbe", "public class Probe {}", key);
        }

        public string Compile(string name, string source, string keyFile, params string[] references)
        {
            // The output path is the folder plus name and ".dll", which Compile returns.
            var options = new CompilerParameters(references, Path.Combine(Folder, name + ".dll"));
            if (keyFile != null)
                options.CompilerOptions = "/keyfile:" + keyFile;
            var results = new CSharpCodeProvider().CompileAssemblyFromSource(options,
                "[assembly: System.Reflection.AssemblyVersion(\"1.2.3.4\")] " + source);
            Assert.False(results.Errors.HasErrors, string.Join("\n", results.Output));
            return options.OutputAssembly;
        }
    }

    /// <summary>
    /// This name ties the fixture to the [Collection("Built")] attribute on both test classes.
    /// </summary>
    [CollectionDefinition("Built")]
    public class BuiltCollection : ICollectionFixture<Built> {}

    [Collection("Built")]
    public class AsmInfoTests
    {
        readonly Built built;
        readonly AsmInfo info = new AsmInfo();

        public AsmInfoTests(Built built) { this.built = built; }

        [Fact]
        public void TellsIdentity()
        {
            Assert.Equal("netDeployGacProbe", info.GetAsmName(built.Signed));
            Assert.Equal("1.2.3.4", info.GetAsmVersion(built.Signed));
            Assert.Equal("", info.GetAsmCultureInfo(built.Signed));
            object[] token = info.GetAsmKeyToken(built.Signed);
            Assert.Equal(8, token.Length);
            // The token is computed from the returned bytes rather than fixed, because the key
            // differs on each run.
            string hex = string.Concat(Array.ConvertAll(token, b => ((byte)b).ToString("x2")));
            Assert.Equal("netDeployGacProbe, Version=1.2.3.4, Culture=neutral, PublicKeyToken=" + hex, info.GetAsmFullName(built.Signed));
            // An unsigned assembly yields an empty token array.
            Assert.Empty(info.GetAsmKeyToken(built.App));
        }

        [Fact]
        public void ListsModules()
        {
            // A single-file assembly lists only its own path as a module.
            Assert.Equal(new object[] { built.App }, info.GetAsmModules(built.App));
        }

        [Fact]
        public void ListsReferencesByNameAndByPath()
        {
            Assert.Contains("netDeployTestDep, Version=1.2.3.4, Culture=neutral, PublicKeyToken=null", info.GetDependentAsm(built.App, true));
            // With false, the reference to Dep comes back as the path Dep was compiled to.
            Assert.Contains(built.Dep, info.GetDependentAsm(built.App, false));
        }

        [Fact]
        public void TellsAssembliesFromOtherFiles()
        {
            string text = Path.Combine(built.Folder, "notes.txt");
            File.WriteAllText(text, "not an assembly");
            Assert.True(info.FileIsAssembly(built.App));
            Assert.False(info.FileIsAssembly(text));
            // A missing file yields false rather than an exception.
            Assert.False(info.FileIsAssembly(Path.Combine(built.Folder, "missing.dll")));
        }

        [Fact]
        public void RecommendsClrVersionFromFrameworkReferences()
        {
            Assert.Equal("4.0.0.0", info.GetRecommendCLRVersion(built.App, built.CoreFilesList));
        }

        [Fact]
        public void CollectsFilesToDeployWithoutFrameworkAssemblies()
        {
            object[] files = info.GetDependentFiles(built.App, built.CoreFilesList);
            // Only App and Dep remain; framework references are left out through the core files
            // list.
            Assert.Equal(2, files.Length);
            Assert.Contains(built.App, files);
            Assert.Contains(built.Dep, files);
        }
    }
}

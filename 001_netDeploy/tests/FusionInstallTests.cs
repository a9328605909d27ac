/*
 * Installs the fixture's signed assembly through FusionInstall and then uninstalls it. Each step
 * is checked on disk by searching Mono's GAC folder. A second test checks that an unsigned
 * assembly is refused and never appears there.
 */
using System;
using System.IO;
using netDeploy;
using Xunit;

namespace netDeploy.Tests
{
    [Collection("Built")]
    public class FusionInstallTests
    {
        readonly Built built;

        public FusionInstallTests(Built built) { this.built = built; }

        // Mono's GAC lies beside its framework folder: gac/NAME/VERSION__TOKEN/NAME.dll.
        static bool InGac(string name)
        {
            // The GAC folder is found one level above the folder that holds the core library.
            string gac = Path.Combine(Path.GetDirectoryName(typeof(object).Assembly.Location), "..", "gac", name);
            // The search goes through all subfolders because the VERSION__TOKEN folder name
            // changes with each run's key.
            return Directory.Exists(gac) && Directory.GetFiles(gac, name + ".dll", SearchOption.AllDirectories).Length > 0;
        }

        [Fact]
        public void InstallsSignedAssemblyAndUninstallsIt()
        {
            var fusion = new FusionInstall();
            Assert.True(fusion.Install(built.Signed));
            Assert.True(InGac("netDeployGacProbe"));
            Assert.True(fusion.Uninstall(built.Signed));
            Assert.False(InGac("netDeployGacProbe"));
        }

        [Fact]
        public void RefusesUnsignedAssembly()
        {
            Assert.False(new FusionInstall().Install(built.App));
            Assert.False(InGac("netDeployTestApp"));
        }
    }
}

/*
 * Checks for exactly one argument and resolves it to a full path. It then registers an
 * AssemblyResolve handler that looks for a referenced DLL in that file's folder. AsmInfo is asked
 * whether the file is an assembly; if so, its identity, modules, references, recommended CLR
 * version and files to deploy are printed. The last two calls get the CoreFilesList.xml from the
 * program's own folder. The exit code is 1 on bad usage or a non-assembly, 0 otherwise.
 */
using System;
using System.IO;
using System.Reflection;
using netDeploy;

// Prints the facts of the assembly named on the command line, with the system-library list that
// ships with netDeploy.
class Program
{
    static int Main(string[] args)
    {
        if (args.Length != 1)
        {
            Console.Error.WriteLine("usage: Example.exe ASSEMBLY");
            return 1;
        }
        // The handler below captures this path and probes its folder for referenced DLLs.
        string file = Path.GetFullPath(args[0]);
        string coreFiles = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CoreFilesList.xml");
        // netDeploy resolves references by name, so let them be found beside the assembly too.
        AppDomain.CurrentDomain.AssemblyResolve += (sender, e) =>
        {
            string beside = Path.Combine(Path.GetDirectoryName(file), new AssemblyName(e.Name).Name + ".dll");
            // Returning null leaves the load unresolved, so the runtime reports the failure as
            // usual.
            return File.Exists(beside) ? Assembly.LoadFrom(beside) : null;
        };

        var info = new AsmInfo();
        if (!info.FileIsAssembly(file))
        {
            Console.Error.WriteLine(file + " is not a .NET assembly");
            return 1;
        }
        Console.WriteLine("Name:        " + info.GetAsmName(file));
        Console.WriteLine("Version:     " + info.GetAsmVersion(file));
        Console.WriteLine("Culture:     " + info.GetAsmCultureInfo(file));
        Console.WriteLine("Full name:   " + info.GetAsmFullName(file));
        // The token comes back as boxed bytes; each is cast and printed as two lowercase hex
        // digits, and an unsigned assembly prints nothing.
        Console.WriteLine("Key token:   " + string.Concat(Array.ConvertAll(info.GetAsmKeyToken(file), b => ((byte)b).ToString("x2"))));
        Print("Modules:", info.GetAsmModules(file));
        // Passing true lists references by display name rather than by file path.
        Print("References:", info.GetDependentAsm(file, true));
        Console.WriteLine("CLR version: " + info.GetRecommendCLRVersion(file, coreFiles));
        Print("Files to deploy:", info.GetDependentFiles(file, coreFiles));
        return 0;
    }

    static void Print(string heading, object[] values)
    {
        Console.WriteLine(heading);
        foreach (object value in values)
            Console.WriteLine("  " + value);
    }
}

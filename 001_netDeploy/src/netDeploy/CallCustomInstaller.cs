using System;
using System.Collections;
using System.Configuration.Install;
using System.Windows.Forms;

namespace netDeploy
{
	/// <summary>
	/// Install or uninstall an assembly by calling the AssemblyInstaller.Install or AssemblyInstaller.Uninstall method.
	/// </summary>
	/// <remarks>
	/// Classes that extend the Installer class, and therefore do not have their own custom installer classes, 
	/// may mark this method with the RunInstaller attribute. This process is useful for situations where the 
	/// Installer class can perform most or all of the tasks necessary to do the install or uninstall. For example, 
	/// if all the install class does is read the installation parameters in from fields in a dialog box, it might 
	/// be easier to extend Installer directly, rather than to extend it and uses the Installer's methods to carry out everything else.
	/// </remarks>
	public class CallCustomInstaller
	{
		/// <summary>
		/// Install the given assembly using AssemblyInstaller.Install method.
		/// </summary>
		/// <param name="AssemblyFile">The full path to the assembly file</param>
		/// <param name="CmdLine">The command line passed to the installer.</param>
		public void Install(string AssemblyFile, string CmdLine)
		{
			// One dictionary is declared outside the try, so Install, Commit and Rollback all see
			// the same saved state.
			IDictionary savedState = new Hashtable();
			AssemblyInstaller installer = new AssemblyInstaller();
			try
			{
				// Only an empty string skips the command line. A null CmdLine takes this branch as
				// well.
				if (CmdLine != "")
				{
					installer.Path = AssemblyFile;
					// The whole CmdLine is passed as a single argument and is not split on spaces.
					string[] CmdLines = new string[1];
					CmdLines[0] = CmdLine;
					installer.CommandLine = CmdLines;
                    // UseNewContext gives this run its own InstallContext rather than reusing an
                    // earlier one.
                    installer.UseNewContext = true;
                    savedState.Clear();
                    installer.Install(savedState);
                    // Commit must receive the same dictionary that Install filled.
                    installer.Commit(savedState);
				}
				else
				{
					installer.Path = AssemblyFile;
					installer.UseNewContext = true;
					savedState.Clear();
					installer.Install(savedState);
					installer.Commit(savedState);
				}
			}
			catch (Exception exc)
			{
				// Rollback undoes whatever steps were recorded in savedState before the failure.
				// The exception is then rethrown.
				installer.Rollback(savedState);
				throw exc;
			}
		}

		/// <summary>
		/// Uninstall the given assembly using AssemblyInstaller.Uninstall method.
		/// </summary>
		/// <param name="AssemblyFile">The full path to the assembly file</param>
		/// <remarks>Installers need to know where all the changed bits of software have been stored.<br></br>
		/// So that they can be undone by completely uninstalling the software component.</remarks>
		public void Uninstall(string AssemblyFile)
		{
			// No state is kept from Install, so the installers receive an empty dictionary here.
			AssemblyInstaller installer = new AssemblyInstaller(AssemblyFile, new string[0]);
			installer.Uninstall(new Hashtable());
		}
	}
}

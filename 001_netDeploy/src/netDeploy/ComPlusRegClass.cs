using System;
using System.Reflection;
using System.EnterpriseServices;


namespace netDeploy
{
	/// <summary>
	/// Registers .NET binaries in the same manner as using Regsvcs.exe.
	/// </summary>
	public class ComPlusRegClass
	{
		/// <summary>
		/// Registers the assembly and configures it with the given ComponentServices application.
		/// </summary>
		/// <param name="AssemblyFileName">The full path of the assembly file.</param>
		/// <param name="AppName">The name of the application.</param>
		/// <returns> The name of the installed application. If AppName was null, returns the name of the newly created application.</returns>
		public string InstallAssembly(string AssemblyFileName, string AppName)
		{
			IRegistrationHelper oRegSrvs = new RegistrationHelper();

			string TypeLibFilePath = null;
			// With FindOrCreateTargetApplication, an existing COM+ application named AppName is
			// reused, or a new one is created. If AppName is null, the generated name is written
			// back through ref. A null TypeLibFilePath leaves the type library path to the helper.
			oRegSrvs.InstallAssembly(AssemblyFileName, ref AppName, ref TypeLibFilePath, InstallationFlags.FindOrCreateTargetApplication );

			// If AppName is still null after the call, it is reported as no eligible types.
			if (AppName == null)
				throw new Exception("Assembly contains no eligible types!");
		
			return AppName;
		}


		/// <summary>
		/// Uninstalls the assembly from the given ComponentServices application.
		/// </summary>
		/// <param name="AssemblyFileName">The full path of the assembly file.</param>
		/// <param name="AppName">The name of the application to remove.</param>
		public void UnInstallAssembly(string AssemblyFileName, string AppName)
		{
			IRegistrationHelper oRegSrvs = new RegistrationHelper();
			// AppName should be the name returned by InstallAssembly.
			oRegSrvs.UninstallAssembly(AssemblyFileName, AppName);
		}
	}
}

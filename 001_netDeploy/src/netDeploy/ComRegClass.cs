using System;
using System.Runtime.InteropServices;
using System.Reflection;

namespace netDeploy
{
	/// <summary>
	/// Registers or unregisters .NET binaries in the same manner as using RegAsm.Exe, but without generating a TLB.
	/// </summary>
	public class ComRegClass
	{
		/// <summary>
		/// Registers the specified assembly for use from COM.
		/// </summary>
		/// <param name="AssemblyFileName">The full path to the assembly file</param>
		/// <param name="SetCodeBase">Specifies whether to generate the codebase-entry in the registry.</param>
		public void RegisterAssembly(string AssemblyFileName, bool SetCodeBase)
		{
			System.Reflection.Assembly oAssembly = Assembly.LoadFrom(AssemblyFileName);

			// RegistrationServices writes the same registry entries that RegAsm does, but produces
			// no type library.
			IRegistrationServices oRegSrvs = new RegistrationServices();

			// SetCodeBase also records the file path, so COM can locate an
			// assembly that is outside the GAC.
			AssemblyRegistrationFlags assemblyFlags = AssemblyRegistrationFlags.None;
			if (SetCodeBase)
				assemblyFlags = AssemblyRegistrationFlags.SetCodeBase;

			// This returns false when no type in the assembly qualifies for COM registration. That
			// case is raised as an exception.
			bool assembly_registered = oRegSrvs.RegisterAssembly(oAssembly , assemblyFlags) ;
			
			if (!assembly_registered)
				throw new Exception("Assembly contains no eligible types!");
		}


		/// <summary>
		/// Unregisters the assembly from COM.
		/// </summary>
		///<param name="AssemblyFileName">The full path of the assembly file.</param>
		public void UnRegisterAssembly(string AssemblyFileName)
		{
			System.Reflection.Assembly oAssembly = Assembly.LoadFrom(AssemblyFileName);

			IRegistrationServices oRegSrvs = new RegistrationServices();
		
			// As with registration, false means there were no eligible types.
			bool assembly_UnRegistered = oRegSrvs.UnregisterAssembly(oAssembly) ;
			
			if (!assembly_UnRegistered)
				throw new Exception("Assembly contains no eligible types!");
			
			return ;
		}
	}
}

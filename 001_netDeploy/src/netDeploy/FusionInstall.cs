using System;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace netDeploy
{ 
	/// <summary>
	/// Install or uninstall a .net assembly to or from GAC.
	/// </summary>
	/// <remarks>
    /// ASP.NET pages can take advantage of assemblies that are installed in the global assembly cache.<br></br>
    /// To add an assembly to global assembly cache, it must have a simple text name, version, and public/private key pair and be signed with the cryptographic key pair.
	/// </remarks>
	public class FusionInstall
	{
		/// <summary>
		/// Create a fusion assembly cache.
		/// </summary>
		/// <param name="ppAsmCache">Pointer to the IAssemblyCache interface pointer</param>
		/// <param name="dwReserved">Reserved</param>
		/// <returns>Returns an HRESULT. A return value of S_OK indicates that the method completed successfully. Any error codes are defined in winerror.h.</returns>
		[DllImport("Fusion.dll", EntryPoint="CreateAssemblyCache", CharSet=CharSet.Auto)]
		extern static internal int CreateAssemblyCache (out IAssemblyCache ppAsmCache, uint dwReserved);


		/// <summary>
        /// Adds installed assemblies or modules to the global assembly cache.
		/// </summary>
        /// <param name="assembly">The full path to the assembly file.</param>
		/// <returns>Returns an HRESULT. A return value of S_OK indicates that the method completed successfully. Any error codes are defined in winerror.h.</returns>
		static internal int AddAssemblyToCache(string assembly)
		{
			IAssemblyCache cache=null;
			int hr;

			// The reserved argument must be zero. Each call gets a fresh cache interface.
			hr = CreateAssemblyCache(out cache, 0);
			// S_OK is zero. Any other HRESULT is passed back unchanged.
			if (hr != 0)
			{
				return hr;
			}

			// Flags of zero request neither refresh nor force-refresh. The pointer argument must
			// be IntPtr.Zero.
			hr = cache.InstallAssembly(0, assembly, System.IntPtr.Zero);

			return hr;
		}

		/// <summary>
        /// Removes preinstalled assemblies or modules from the global assembly cache.
		/// </summary>
		/// <param name="assembly">The display name of the assembly.</param>
		/// <returns>Returns an HRESULT. A return value of S_OK indicates that the method completed successfully. Any error codes are defined in winerror.h.</returns>
		static internal int RemoveAssemblyFromCache(string assembly)
		{
			IAssemblyCache cache=null;
			int hr;
			uint disposition;
      
			hr = CreateAssemblyCache(out cache, 0);
			if (hr != 0)
			{
				return hr;
			}

			// The cache removes by display name, not by path. The disposition value is not used.
			hr = cache.UninstallAssembly(0, assembly, System.IntPtr.Zero, out disposition);

			return hr;
		}

 
		/// <summary>
		/// Install the specified assembly to Global Assembly Cache.
		/// </summary>
		/// <param name="AssemblyFile">The full path to the assembly file</param>
		/// <returns>False if the user does not have administrator privileges on the computer; otherwise true.</returns>
		public bool Install(string AssemblyFile)
		{
			// Every nonzero HRESULT becomes false, whatever its cause.
			if (AddAssemblyToCache(AssemblyFile) != 0)
			{
				return false;
			}
			return true;
		}

		/// <summary>
		/// Uninstall the specified assembly from Global Assembly Cache.
		/// </summary>
		/// <param name="AssemblyFile">The full path to the assembly file</param>
		/// <returns>False if the user does not have administrator privileges on the computer; otherwise true.</returns>
		public bool Uninstall(string AssemblyFile)
		{
			// The file must still exist and load, because its FullName (name, version, culture,
			// key token) selects the exact cache entry to remove.
			Assembly MyAssembly = Assembly.LoadFrom(AssemblyFile);
			if (RemoveAssemblyFromCache(MyAssembly.FullName) != 0)
			{
				return false;
			}
			return true;
		}
	}

	/// <summary>
	/// This is the IID of the fusion IAssemblyCache interface. It derives from IUnknown only, so
	/// its methods start right after the IUnknown slots.
	/// </summary>
	[ComImport, Guid("e707dcde-d1cd-11d2-bab9-00c04f8eceae"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	internal interface IAssemblyCache
	{
        /// <summary>
        /// Removes preinstalled assemblies or modules from the global assembly cache.
        /// </summary>
        /// <param name="dwFlags">A reserved bitmask that must be zero.</param>
        /// <param name="pszAssemblyName">The display name of the assembly to uninstall. If pszAssemblyName is a fully specified strong name, then the appropriate module is removed from the global assembly cache.</param>
        /// <param name="pvReserved">Reserved.</param>
        /// <param name="pulDisposition">Reserved. Currently returns 0 for success or an HRESULT for failure.</param>
		/// <returns>S_OK is the only success code; all others are failure codes.<br></br>The most common failure code is HRESULT_FROM_WIN32(ERROR_INVALID_PARAMETER).</returns>
		[PreserveSig]
		int UninstallAssembly(uint            dwFlags,
			[MarshalAs(UnmanagedType.LPWStr)] String pszAssemblyName,
			IntPtr          pvReserved,
			out uint           pulDisposition);

		/// <summary>
		/// Members must stay in this vtable order, even those never called. Removing or reordering
		/// one shifts the slot that InstallAssembly is called through. PreserveSig returns the
		/// HRESULT as an int instead of throwing.
		/// </summary>
		[PreserveSig]
		int QueryAssemblyInfo(uint            dwFlags,
			[MarshalAs(UnmanagedType.LPWStr)] String pszAssemblyName,
			IntPtr          pAsmInfo); // IASSEMBLYINFO *

		[PreserveSig]
		int CreateAssemblyCacheItem(uint             dwFlags,
			IntPtr           pvReserved,
			out IntPtr        ppAsmItem,
			[MarshalAs(UnmanagedType.LPWStr)] String  pszAssemblyName);

		[PreserveSig]
		int CreateAssemblyScavenger(out object ppAsmScavenger);

        /// <summary>
        /// Adds installed assemblies or modules to the global assembly cache.
        /// </summary>
        /// <param name="dwFlags">A flag that controls various options of the function.</param>
        /// <param name="pszManifestFilePath">The full path to the manifest of an installed assembly or to an installed file module.</param>
        /// <param name="pvReserved">Reserved. Currently ignored and must be IntPtr.Zero.</param>
        /// <returns>S_OK is the only success code; all others are failure codes.<br></br>The most common failure code is HRESULT_FROM_WIN32(ERROR_INVALID_PARAMETER).</returns>
		[PreserveSig]
		int InstallAssembly(uint  dwFlags, [MarshalAs(UnmanagedType.LPWStr)] String pszManifestFilePath, IntPtr pvReserved);
	}
}

using System;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;

namespace netDeploy
{
	/// <summary>
	/// Provides information about an .Net assembly.
	/// </summary>
	public class AsmInfo
	{
		/// <summary>
        /// Provides information about an .Net assembly.
		/// </summary>
		public AsmInfo()
		{}

		/// <summary>
		/// Get the version of an assembly.
		/// </summary>
		/// <param name="AssemblyFile">The full path to the assembly file</param>
		/// <returns>The version of the assembly.</returns>
		public string GetAsmVersion(string AssemblyFile)
		{ 
			// LoadFrom loads the file into the current AppDomain, where it stays until the domain
			// unloads. Every method here loads the assembly again by path.
			Assembly asm = Assembly.LoadFrom(AssemblyFile);

			return asm.GetName().Version.ToString();
		}

		/// <summary>
		/// Get the public key token of an assembly.
		/// </summary>
		/// <param name="AssemblyFile">The full path to the assembly file</param>
		/// <returns>The public key token of the assembly.</returns>
		public Object[] GetAsmKeyToken(string AssemblyFile)
		{ 
			//public key token
			Object[] value = new Object[0];

			// Unsigned assemblies have no key token, so the method returns a zero-length array.
			Assembly asm = Assembly.LoadFrom(AssemblyFile);
			AssemblyName asmName = asm.GetName();
			byte[] keytoken = asmName.GetPublicKeyToken();
			if (keytoken != null)
			{
				// Each byte is boxed into its own element, so an 8-byte token becomes an Object[8]
				// of bytes.
				value = new Object[keytoken.Length];
				for(int i = keytoken.GetLowerBound(0);i <= keytoken.GetUpperBound(0);i++)
				{
					value[i] = keytoken[i];
				}
			}

			return value;
		}

		/// <summary>
		/// Get the culture of an assembly.
		/// </summary>
		/// <param name="AssemblyFile">The full path to the assembly file</param>
		/// <returns>The culture of the assembly.</returns>
		/// <remarks><b>culture-neutral</b> if there is no assciated with the assembly.</remarks>
		public string GetAsmCultureInfo(string AssemblyFile)
		{ 
			Assembly asm = Assembly.LoadFrom(AssemblyFile);

			return asm.GetName().CultureInfo.ToString();
		}

		/// <summary>
		/// Get the name of the assembly, not including other information such as the assembly's version number, culture, or public key.
		/// </summary>
		/// <param name="AssemblyFile">The full path to the assembly file</param>
		/// <returns>The name of the assembly.</returns>
		public string GetAsmName(string AssemblyFile)
		{ 
			Assembly asm = Assembly.LoadFrom(AssemblyFile);

			return asm.GetName().Name;
		}

		/// <summary>
		/// Get the display name of the assembly.
		/// </summary>
		/// <param name="AssemblyFile">The full path to the assembly file</param>
		///  <returns>The display name of the specified assembly.<br></br>This is typically the same as the value returned by the AssemblyName.ToString() method.</returns>
		public string GetAsmFullName(string AssemblyFile)
		{ 
			Assembly asm = Assembly.LoadFrom(AssemblyFile);

			return asm.FullName;
		}

		/// <summary>
		/// Get the modules of the assembly.
		/// </summary>
		/// <param name="AssemblyFile">The full path to the assembly file</param>
		/// <returns>Collection of the any assembly's modules, including the manifest module.</returns>
		public Object[] GetAsmModules(string AssemblyFile)
		{ 
			Assembly asm = Assembly.LoadFrom(AssemblyFile);

			// Passing true includes resource modules, and each entry is the module's full file
			// path.
			Object[] values = new Object[(asm.GetModules(true).Length)];
			for (int i=asm.GetModules(true).GetLowerBound(0); i<= asm.GetModules(true).GetUpperBound(0); i++)
			{
				values[i] = asm.GetModules(true)[i].FullyQualifiedName;
			}
			return values;
		}

		/// <summary>
        /// Return the names of all the assemblies referenced by the specified assembly
		/// </summary>
		/// <param name="AssemblyFile">The full path to the assembly file</param>
        /// <param name="GetFullName">Whether we want to return the full name of the referenced assembly</param>
		///<returns>A slice of assembly names.</returns>
		public Object[] GetDependentAsm(string AssemblyFile, bool GetFullName)
		{
			Assembly asm = Assembly.LoadFrom(AssemblyFile);
			AssemblyName[] asmNames = asm.GetReferencedAssemblies();
			Object[] values = new Object[asmNames.Length];
			for (int i = asmNames.GetLowerBound(0); i <= asmNames.GetUpperBound(0); i++)
			{
				// To return a path, each reference must be resolved and loaded by its display
				// name. If any reference cannot be found, the whole call throws.
				if (!GetFullName)
				{
					values[i] = Assembly.Load(asmNames[i].FullName).Location;
				}
				else
				{
					values[i] = asmNames[i].FullName;
				}
			}
			return values;
		}

		/// <summary>
		/// Tell whether the assembly is a .NET system library.
		/// </summary>
		/// <param name="AssemblyName">The simple name of the assembly</param>
		/// <param name="CoreFilesList">All .NET system library list.</param>
        private bool ThisIsSystemAsm(string AssemblyName, string CoreFilesList)
		{
			bool bValue = false;
			XmlTextReader xmlCoreAsm = null;
            try
            {
                xmlCoreAsm = new XmlTextReader(CoreFilesList);
                // A null resolver stops the reader from fetching external DTDs or entities named
                // in the list file.
                xmlCoreAsm.XmlResolver = null;
                while (xmlCoreAsm.Read())
                {
                    // Only elements named "assembly" are checked, matched case-sensitively on
                    // their name attribute. If such an element has no name attribute, the
                    // comparison throws and control goes to the catch.
                    if (xmlCoreAsm.NodeType == XmlNodeType.Element && xmlCoreAsm.Name.CompareTo("assembly") == 0)
                    {
                        if (xmlCoreAsm.GetAttribute("name").CompareTo(AssemblyName) == 0)
                        {
                            bValue = true;
                            break;
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                // After a read failure the method returns whatever it had found, so the assembly
                // is usually treated as non-system.
                System.Windows.Forms.MessageBox.Show("Failed to read the file " + CoreFilesList + ". " + exc.ToString());
            }
            finally { if (xmlCoreAsm != null) xmlCoreAsm.Close(); }

			return bValue;
		}

		/// <summary>
		/// Get the recommend .NET CLR version.
		/// </summary>
		/// <param name="AssemblyFile">The full path to the assembly file</param>
		/// <param name="CoreFilesList">All .NET system library list.</param>
		public string GetRecommendCLRVersion(string AssemblyFile, string CoreFilesList)
		{
			Assembly asm = Assembly.LoadFrom(AssemblyFile);
			AssemblyName[] asmNames = asm.GetReferencedAssemblies();

			Version recommendCLRVersion = new Version("0.0.0.0");
			for (int i = asmNames.GetLowerBound(0); i <= asmNames.GetUpperBound(0); i++)
			{
				// The list file is read again for every reference.
				if (ThisIsSystemAsm(asmNames[i].Name, CoreFilesList) && recommendCLRVersion.CompareTo(asmNames[i].Version) < 0)
				{
					recommendCLRVersion = asmNames[i].Version;
				}
			}
			return recommendCLRVersion.ToString();
		}

		/// <summary>
		/// Return the files needed when deploy .NET assembly.
		/// </summary>
		/// <param name="AssemblyFile">The full path to the assembly file</param>
		/// <param name="CoreFilesList">All .NET system library list.</param>
		///<param name="FilesList">Files needed when deploy .NET assembly.</param>
        private void getDependentFiles(string AssemblyFile, string CoreFilesList, ref System.Collections.ArrayList FilesList)
		{
            try
            {
                //得到该程序集的模块
                Object[] Modules = GetAsmModules(AssemblyFile);
                for (int i = Modules.GetLowerBound(0); i <= Modules.GetUpperBound(0); i++)
                {
                    // BinarySearch needs the list sorted with the same comparer, so it is sorted
                    // again before each search. Paths are compared case-insensitively, as Windows
                    // file names are.
                    FilesList.Sort(new System.Collections.CaseInsensitiveComparer());
                    if (FilesList.BinarySearch(Modules[i], new System.Collections.CaseInsensitiveComparer()) < 0)
                        FilesList.Add(Modules[i]);
                }

                //得到该程序集引用的程序集
                Modules = GetDependentAsm(AssemblyFile, false);
                for (int i = Modules.GetLowerBound(0); i <= Modules.GetUpperBound(0); i++)
                {
                    FilesList.Sort(new System.Collections.CaseInsensitiveComparer());
                    if (FilesList.BinarySearch(Modules[i], new System.Collections.CaseInsensitiveComparer()) < 0)
                    {
                        // References named in CoreFilesList are not descended into. This keeps
                        // framework assemblies out and limits how deep the recursion goes.
                        if (!ThisIsSystemAsm(GetAsmName(Modules[i].ToString()), CoreFilesList))
                        {
                            // FilesList is shared by ref across every recursion level.
                            getDependentFiles(Modules[i].ToString(), CoreFilesList, ref FilesList);
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                // An error at any depth is shown and swallowed, so the caller gets the files
                // collected up to that point.
                MessageBox.Show(exc.ToString());
            }
		}

		
		/// <summary>
		/// Return the files needed when deploy .NET assembly.
		/// </summary>
		/// <param name="AssemblyFile">The full path to the assembly file</param>
		/// <param name="CoreFilesList">All .NET system library list.</param>
		///<returns>.Net assemblies and all of the associated modules.</returns>
		public Object[] GetDependentFiles(string AssemblyFile, string CoreFilesList)
		{
			System.Collections.ArrayList FilesList = new System.Collections.ArrayList();
            getDependentFiles(AssemblyFile, CoreFilesList, ref FilesList);

			// The list is copied into an Object[] so callers receive an array rather than an
			// ArrayList.
			Object[] Results = new Object[FilesList.Count];
			for (int i=0; i<=FilesList.Count -1; i++)
				Results[i] = FilesList[i];

			return Results;
		}


		/// <summary>
		/// Tell whether the file is a valid .Net assembly.
		/// </summary>
		/// <param name="AssemblyFile">The full path to the assembly file</param>
		/// <returns>True if the file is valid .Net assembly; otherwise false.</returns>
		public bool FileIsAssembly(string AssemblyFile)
		{ 
			bool IsAssembly = true;

			try
			{
				// Any load failure counts as "not an assembly", including a missing file or a
				// native image. On success the assembly stays loaded.
				Assembly.LoadFrom(AssemblyFile);
			}
			catch
			{
				IsAssembly = false;
			}

			return IsAssembly;
		}
	}
}

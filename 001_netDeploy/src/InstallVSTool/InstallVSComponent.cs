using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Reflection;

namespace InstallVSTool
{
	/// <summary>
	/// Install or uninstall a .net component to Visual Studio ToolBox.
	/// </summary>
	public class InstallVSComponent
	{
		/// <summary>
		/// Check whether the specified type name has been exist. If it is not exist, add it to the specified ToolBox tab.
		/// </summary>
		/// <param name="tab">The specified ToolBox tab</param>
		/// <param name="fullTypeName">Type name</param>
		/// <param name="AssemblyFile">The full path to the assembly file</param>
		private void CheckToolBoxItem(EnvDTE.ToolBoxTab tab, string fullTypeName, string AssemblyFile)
		{
			// The toolbox shows short names while fullTypeName carries the namespace, so an item
			// counts as already present when its name is fullTypeName or its last dotted part.
			foreach(EnvDTE.ToolBoxItem item in tab.ToolBoxItems) 
			{
				if (fullTypeName == item.Name || fullTypeName.EndsWith("." + item.Name))
				{
					return;
				}
			}
			tab.ToolBoxItems.Add(fullTypeName, AssemblyFile, EnvDTE.vsToolBoxItemFormat.vsToolBoxItemFormatDotNETComponent);
		}

        /// <summary>
		/// Install the component to Visual Studio ToolBox.
		/// </summary>
        /// <param name="toolboxTabName">Visual Studio tool box tab name</param>
		/// <param name="AssemblyFile">The full path to the assembly file</param>
		/// <returns>Installed .NET compontnt name.</returns>
        public Object[] Install(string toolboxTabName, string AssemblyFile)
		{
			ArrayList ComponentNames = new ArrayList();

			// The version-independent ProgID starts a new Visual Studio instance through COM. It
			// is minimized at once.
			Type oVSAppType = Type.GetTypeFromProgID("VisualStudio.DTE");
			EnvDTE.DTE vs = Activator.CreateInstance(oVSAppType) as EnvDTE.DTE;
			vs.MainWindow.WindowState = EnvDTE.vsWindowState.vsWindowStateMinimize;

			try
			{
				vs.ExecuteCommand("View.PropertiesWindow", System.String.Empty);
			    // The toolbox window's object is cast to EnvDTE.ToolBox below. A null
			    // object skips all work, and the method returns the empty list.
			    object toolbox = vs.Windows.Item(EnvDTE.Constants.vsWindowKindToolbox).Object;
			    
				if (toolbox != null)
				{
					EnvDTE.ToolBoxTabs rstabs = ((EnvDTE.ToolBox) toolbox).ToolBoxTabs;
					Assembly MyAssembly = Assembly.LoadFrom(AssemblyFile);

				    Type[] asmTypes = MyAssembly.GetTypes();
					foreach (Type type in asmTypes) 
					{
						// Only public, concrete, non-abstract classes qualify. GetInterface finds
						// the interface by name and is then compared with typeof. An IComponent
						// from another assembly therefore does not qualify.
						if (type.IsClass && !type.IsAbstract && !type.IsNestedFamORAssem && type.IsPublic && type.GetInterface("IComponent", false) == typeof(System.ComponentModel.IComponent))
						{
							string componentName = type.FullName;
							
					        EnvDTE.ToolBoxTab ourTab = null;
							// The tab lookup runs again for each component. The tab is created by
							// the first qualifying type, and later types find it.
							foreach(EnvDTE.ToolBoxTab tab in rstabs) 
							{
								if (tab.Name == toolboxTabName)
								{
									ourTab = tab;
									break;
								}
							}
					        //If our tab doesn't exist, we create it
					        if (ourTab == null)
							{
					            ourTab = rstabs.Add(toolboxTabName);
							}					        

					        //Our tab exists, so we add our component if it is not already in the tab
					        if (ourTab != null) 
							{
								//Need select a tab first, and then add the specified type to the Toolbox.
								vs.MainWindow.Visible = true;
								vs.MainWindow.WindowState = EnvDTE.vsWindowState.vsWindowStateMinimize;
								ourTab.Activate();
								// EnvDTE collections are 1-based, so Item(1) is the tab's first
								// entry.
								ourTab.ToolBoxItems.Item(1).Select();
								CheckToolBoxItem(ourTab, componentName, AssemblyFile);
								
								// The name is reported even when the item was already in the tab.
								ComponentNames.Add(componentName);
					        }
				        }
					}

					vs.MainWindow.Visible = false;
					vs.Quit();
				}
			}
			catch(Exception exc)
			{
				// The Visual Studio instance started here is closed before the error is rethrown.
				vs.Quit();
				throw exc;
			}

			// If no type qualifies, an empty array is returned.
			Object[] Results = new Object[ComponentNames.Count];
			for (int i=0; i<=ComponentNames.Count -1; i++)
				Results[i] = ComponentNames[i];

			return Results;
		}


		/// <summary>
		/// Uninstall a component from Visual Studio ToolBox.
		/// </summary>
		/// <param name="toolboxTabName">Visual Studio tool box tab name</param>
        /// <param name="ComponentName">Component name</param>
        /// <param name="RemoveTab">Whether to remove the tab when it holds nothing but the pointer.</param>
		/// <returns>True if the specified .NET component is removed else would be false.</returns>
		public bool Uninstall(string toolboxTabName, string ComponentName, bool RemoveTab)
		{
			bool bValue = false;

			Type oVSAppType = Type.GetTypeFromProgID("VisualStudio.DTE");
			EnvDTE.DTE vs = Activator.CreateInstance(oVSAppType) as EnvDTE.DTE;
			vs.MainWindow.WindowState = EnvDTE.vsWindowState.vsWindowStateMinimize;

			try
			{
				object toolbox = vs.Windows.Item(EnvDTE.Constants.vsWindowKindToolbox).Object;
			    
				if (toolbox != null)
				{
					EnvDTE.ToolBoxTabs rstabs = ((EnvDTE.ToolBox) toolbox).ToolBoxTabs;
					
					EnvDTE.ToolBoxTab oTab = null;
					foreach(EnvDTE.ToolBoxTab tab in rstabs) 
					{
						if (tab.Name == toolboxTabName)
						{
							oTab = tab;
							break;
						}
					}
					if (oTab == null)
						throw new Exception(toolboxTabName + " tab not present!");

					foreach (EnvDTE.ToolBoxItem item in oTab.ToolBoxItems)
					{
						// The same name match as CheckToolBoxItem is used, and only the first
						// matching item is deleted.
						if (ComponentName == item.Name || ComponentName.EndsWith("." + item.Name))
						{
							item.Delete();
							break;
						}
					}

					// The tab is deleted only when RemoveTab is set and its single remaining item
					// is "Pointer".
					if (RemoveTab & oTab.ToolBoxItems.Count == 1 & oTab.ToolBoxItems.Item(1).Name == "Pointer")
					{
						oTab.Delete();
					}

					vs.Quit();
					// This is true once the toolbox was reached, even if no item matched
					// ComponentName.
					bValue = true;
				}
			}
			catch(Exception exc)
			{
				vs.Quit();
				throw exc;
			}
			return bValue;
		}
	}
}

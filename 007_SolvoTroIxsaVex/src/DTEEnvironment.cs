/*
 * Finds the development environment instance hosting the current process and reports whether the
 * project or document in use is Visual Basic. UsingVBNet is the entry point: it asks
 * GetCurrentDTEObject for the automation object through the running object table, then tries
 * project code models, then a web project file search, then the process identity.
 * LoadEnvDTEAssembly stands apart and loads the automation assembly by trying two versions in
 * turn. Every public check swallows exceptions and falls back to null or false.
 */
using System;
using System.Runtime.InteropServices;
using System.Diagnostics;
using System.Reflection;

namespace SolvoTro.IxsaVex
{
	/// <summary>
	/// Locates the hosting development environment and its project language.
	/// </summary>
	public class DTEEnvironment
	{
		/// <summary>
		/// Standard External Definitions
		/// </summary>
		private const uint S_OK = 0;
		/// <summary>
		/// Both imports return an HRESULT, which callers compare against S_OK.
		/// </summary>
		[DllImport("ole32.dll")]
		[CLSCompliant(false)]
		public static extern UInt32 GetRunningObjectTable(UInt32 res, out UCOMIRunningObjectTable ROT);
		[DllImport("ole32.dll")]
		[CLSCompliant(false)]
		public static extern UInt32 CreateBindCtx(UInt32 res, out UCOMIBindCtx ctx);

		/// <summary>
		/// Returns null with ver left at None when neither version loads, because a throw from the
		/// 8.0 load reaches the outer catch.
		/// </summary>
		public static Assembly LoadEnvDTEAssembly(out EnvDTEVersion ver)
		{
			Assembly asmEnvDTE = null;
			ver = EnvDTEVersion.None;
			try
			{
				// A failed load throws, so it is caught here and the 8.0 version is tried next.
				try { asmEnvDTE = Assembly.Load("EnvDTE, Version=7.0.3300.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"); } catch (Exception) { }
				// Reached only when the 7.0 load failed, so ver reports whichever version actually
				// loaded.
				if (asmEnvDTE == null)
				{
					asmEnvDTE = Assembly.Load("EnvDTE, Version=8.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a");
					if (asmEnvDTE != null) ver = EnvDTEVersion.Version8_0_0_0;
				}
				else
					ver = EnvDTEVersion.Version7_0_3300_0;

			}
			catch(Exception) {}
			return asmEnvDTE;
		}

		/// <summary>
		/// Returns null and an empty name when the table is unavailable, nothing matches, or any
		/// COM call throws.
		/// </summary>
		[CLSCompliant(false)]
		public static EnvDTE._DTE GetCurrentDTEObject(out string VisualStudioName)
		{
			EnvDTE._DTE DTEObject = null;
			VisualStudioName = string.Empty;
			try
			{
				UCOMIRunningObjectTable pprot;
				UInt32 bReturn = GetRunningObjectTable(0, out pprot);
				if(bReturn == S_OK)
				{
					UCOMIEnumMoniker pPropertyEnum;
					pprot.EnumRunning(out pPropertyEnum);						
					// Monikers are read in batches of 20; the loop ends after a short batch, which
					// means the enumeration is exhausted, or after a match.
					while(pPropertyEnum != null)
					{
						UCOMIMoniker [] ppPropertyElt = new UCOMIMoniker[20];
						int iFetched = 0;
						// Only the first iFetched slots of the array are filled, so the inner loop
						// stops there.
						pPropertyEnum.Next(20, ppPropertyElt, out iFetched);

						string pbstrPropertyName;
						UCOMIBindCtx ppPropertyBC;							
						bReturn = CreateBindCtx(0, out ppPropertyBC);

						// The process id is matched as decimal text, so an instance started by
						// another process is skipped.
						Process currentProcess = Process.GetCurrentProcess();
						string currentProcessId = currentProcess.Id.ToString();

						for(int i=0; i < iFetched; i++)
						{
							ppPropertyElt[i].GetDisplayName(ppPropertyBC, null, out pbstrPropertyName);
							//Sometimes a VB.Net Visual Studio Solution will return more
							//than one EnvDTE object, but the Current decimal Process ID
							//ALWAYS appears at the END of the running object's
							//display name, even in version 7.0.3300.0.
							if(pbstrPropertyName.IndexOf("!VisualStudio.DTE") == 0 && pbstrPropertyName.LastIndexOf(currentProcessId) > 0)
							{
								Object oDTEObject;
								pprot.GetObject(ppPropertyElt[i], out oDTEObject);						
								DTEObject = (EnvDTE._DTE) oDTEObject;
								VisualStudioName = pbstrPropertyName;
								break;
							}
						}
						// For example, a batch returning 7 monikers with no match ends the search
						// with null.
						if(iFetched < 20 || DTEObject != null)
						{
							break;
						}
					}
				}
			}
			catch(Exception) {}
			return DTEObject;
		}

		/// <summary>
		/// Any exception leaves bVBNet at whatever value was set before it was thrown.
		/// </summary>
		[CLSCompliant(false)]
		public static bool UsingVBNet()
		{
			string visualStudioName = string.Empty;
			EnvDTE._DTE oDTEObject = GetCurrentDTEObject(out visualStudioName);
			bool bVBNet = false;
			try
			{
				// Each link in the chain is null-checked before the next property is read, since
				// any of them can be absent.
				if(oDTEObject != null && oDTEObject.ActiveWindow != null && oDTEObject.ActiveWindow.Project != null && oDTEObject.ActiveWindow.Project.CodeModel != null && oDTEObject.ActiveWindow.Project.CodeModel.Language != null)
				{
					if(oDTEObject.ActiveWindow.Project.CodeModel.Language == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}")
					{
						bVBNet = true;
					}
				}
				else if(oDTEObject != null && oDTEObject.Solution != null && oDTEObject.Solution.Projects != null)
				{
					EnvDTE.Projects vsProjects = oDTEObject.Solution.Projects;
					foreach(EnvDTE.Project activeProject in vsProjects)
					{
						if(activeProject.CodeModel != null && activeProject.CodeModel.Language != null && activeProject.CodeModel.Language == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}")
						{
							bVBNet = true;
							break;
						}
					}
				}

				// The web project check runs only if neither code model lookup found the language
				// GUID that sets bVBNet.
				if(bVBNet == false && oDTEObject != null)
				{
					bVBNet = CheckLangugageVisualStudio2005WebProject(oDTEObject.ActiveWindow, oDTEObject.ActiveDocument, oDTEObject.Solution);					
				}

				// Identifying the process by name is used only when no automation object was found
				// at all.
				if(oDTEObject == null && bVBNet == false)
				{					
					bVBNet = VBExpressIsRunning();
				}
			}
			catch(Exception) {}
			return bVBNet;
		}

		/// <summary>
		/// Returns true only for Visual Basic; bCSharp merely ends the search early and is never
		/// returned.
		/// </summary>
		[CLSCompliant(false)] 
		public static bool CheckLangugageVisualStudio2005WebProject(EnvDTE.Window activeWindow, EnvDTE.Document activeDocument, EnvDTE.Solution solution)
		{
			bool bVBNet = false, bCSharp = false;
			if(IsValid2005WebProject(activeWindow, activeDocument, solution))
			{
				// A project counts only if its FullPath property occurs within the active
				// document's path, compared case-insensitively.
				foreach(EnvDTE.Project activeProject in solution.Projects)
				{
					EnvDTE.Properties properties = activeProject.Properties;
					string prop_FullPath = string.Empty;
					foreach(EnvDTE.Property prop in properties)
					{
						string sName = prop.Name;
						Object oValue = prop.Value;
						if(sName == "FullPath")
						{
							prop_FullPath = oValue.ToString();
							break;
						}
					}
				
					// For example, document path C:\Site\App\ and FullPath C:\Site give nIndex 0,
					// and skipping 7 characters plus the separator leaves App\ as subfolders.
					int nIndex = activeDocument.Path.ToUpper().IndexOf(prop_FullPath.ToUpper() );
					if(nIndex >= 0)
					{
						string subfolders = string.Empty;
						if(activeDocument.Path.Length > nIndex + prop_FullPath.Length)
							subfolders = activeDocument.Path.Substring(nIndex + prop_FullPath.Length + 1);
						
						bool bFound = false;
						EnvDTE.ProjectItems origProjItems = GetSubFolderProjectItems(subfolders, activeProject.ProjectItems);
						foreach(EnvDTE.ProjectItem projectItem in origProjItems)
						{
							if(projectItem.Kind == "{6BB5F8EE-4483-11D3-8BCF-00C04F8EC28C}")
							{							
								string extension = projectItem.Name.Substring( projectItem.Name.LastIndexOf(".") );

								try
								{
									if(projectItem.Document != null)
									{										
										EnvDTE.Document doc = projectItem.Document;
										if(doc.Path == activeDocument.Path)
										{
											// The first pass looks for a code-behind file in the
											// same folder, named as the active document plus .cs
											// or .vb.
											if(doc.Name.ToUpper() == activeDocument.Name.ToUpper() + ".CS" )
											{
												bCSharp = true;
												bFound = true;
												break;
											}
											else if(doc.Name.ToUpper() == activeDocument.Name.ToUpper() + ".VB")
											{	
												bVBNet = true;
												bFound = true;
												break;
											}
										}
									}
								}
								catch{}
							}
						}
						// The second pass runs only if no code-behind matched; it reads the
						// language GUID of the file with the same path and name.
						if(bVBNet == false && bCSharp == false)
						{
							foreach(EnvDTE.ProjectItem projectItem in origProjItems)
							{
								if(projectItem.Kind == "{6BB5F8EE-4483-11D3-8BCF-00C04F8EC28C}")
								{							
									try
									{
										if(projectItem.Document != null)
										{										
											EnvDTE.Document doc = projectItem.Document;
											if(doc.Path == activeDocument.Path && doc.Name == activeDocument.Name)
											{
												if(projectItem.FileCodeModel.Language == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}")
												{
													bCSharp = true;
													bFound = true;
													break;
												}
												else if(projectItem.FileCodeModel.Language == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}")
												{	
													bVBNet = true;
													bFound = true;
													break;
												}
											}
										}
									}
									catch{}
								}
							}
						}
						// Once a match is found, later projects are not searched.
						if(bFound)
						{
							break;
						}
					}
				}				
			}
			return bVBNet;
		}

		/// <summary>
		/// True only when the window's project kind and the document kind equal the GUIDs listed
		/// and the solution has projects; short-circuit order null-checks each object before
		/// reading its Kind.
		/// </summary>
		[CLSCompliant(false)] 
		public static bool IsValid2005WebProject(EnvDTE.Window activeWindow, EnvDTE.Document activeDocument, EnvDTE.Solution solution)
		{
			bool bValid = false;	
			if(activeWindow != null && activeWindow.Project != null && activeWindow.Project.Kind != null
				&& activeWindow.Project.Kind == "{E24C65DC-7377-472b-9ABA-BC803B73C61A}"
				&& activeDocument != null && activeDocument.Kind != null && activeDocument.Kind == "{57312C73-6202-49E9-B1E1-40EA1A6DC1F6}"
				&& solution != null && solution.Projects != null)
			{
				bValid = true;
			}

			return bValid;
		}

		/// <summary>
		/// Walks down folder items one path segment at a time and returns the deepest collection
		/// reached.
		/// </summary>
		[CLSCompliant(false)] 
		public static EnvDTE.ProjectItems GetSubFolderProjectItems(string subfolders, EnvDTE.ProjectItems origProjItems)
		{
			if(subfolders.Length > 0)
			{
				// Only a segment followed by a backslash is used, so App\Sub\ descends into App
				// and then Sub, while a trailing App with no backslash returns the current items
				// unchanged.
				int nIndex = subfolders.IndexOf("\\");
				if(nIndex > 0)
				{
					string subFolder = subfolders.Substring(0, nIndex);
					foreach(EnvDTE.ProjectItem projectItem in origProjItems)
					{
						if(projectItem.Kind == "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}" && projectItem.Name == subFolder)
						{	
							string subSubFolders = string.Empty;
							if(subfolders.Length > nIndex+1)
								subSubFolders = subfolders.Substring(nIndex+1);
							// Recursion ends when the remaining string is empty or no folder item
							// has the segment's name.
							return GetSubFolderProjectItems(subSubFolders, projectItem.ProjectItems);
						}
					}
				}
			}
			// Also returned when the segment matches no folder item, so the caller searches the
			// nearest level reached.
			return origProjItems;
		}


		/// <summary>
		/// Either of the two module name and file description pairs makes this return true; an
		/// exception, for example while reading MainModule, returns false.
		/// </summary>
		public static bool VBExpressIsRunning()
		{
			bool bVBNet = false;
			try
			{
				Process currentProcess = Process.GetCurrentProcess();
				if(currentProcess != null)
				{
					// Both comparisons upper-case each side, so letter case in the names does not
					// matter.
					if(currentProcess.MainModule.ModuleName.ToUpper() == ("VBExpress.exe").ToUpper() 
						&& currentProcess.MainModule.FileVersionInfo.FileDescription.ToUpper() == ("Microsoft Visual Basic 2005 Express Edition").ToUpper())
					{
						bVBNet = true;
					}
					else if(currentProcess.MainModule.ModuleName.ToUpper() == ("VWDExpress.exe").ToUpper() 
						&& currentProcess.MainModule.FileVersionInfo.FileDescription.ToUpper() == ("Microsoft Visual Web Developer 2005 Express Edition").ToUpper())
					{
						bVBNet = true;
					}
				}
			}
			catch(Exception) {}
			return bVBNet;
		}
	}
}

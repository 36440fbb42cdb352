using System;
using System.Collections;
using System.IO;
using System.Text;
using System.Web;
using System.Drawing;
using System.Drawing.Imaging;
using System.Security;
using System.Security.Permissions;

namespace SolvoTro.IxsaVex.Charting
{
	//#######################################################
	// This class sets properties for the web control
	//#######################################################

	internal class WebControlHelper
	{
		static internal string ASPNetTempLog = "IxsaVexWebChartNames.log";
		private static readonly object ASPNetTempLogLock = new object();

		//#### Start of Load/Unload ##################################################

		// Dynamically construct a unique image name
		internal static void ConstructImageFileName(ref string runTimeImageDir, string RunTimeDir, HttpContext Context,
			RunTimeImagesFolderLocation runTimeImagesFolderLocation, string ImageHardDiskFolder,
			ref int activeFilesToDelete, int FilesToDelete, ref int activeMinutesOld,  int MinutesOld,
			ref string imageFilename, ref string uniqueFilename, System.Drawing.Imaging.ImageFormat imageFormat,
			bool inDesignTime, string designTimeImageDir, string designTimeFileName, string tempFilePrefix)
		{
			// Dynamically construct the full image file name
            try
            {  
				if (inDesignTime)
				{
					imageFilename = designTimeImageDir + designTimeFileName;
				}
				else
				{
					GetRunTimeDirectory(ref runTimeImageDir, RunTimeDir, Context, runTimeImagesFolderLocation,
						ImageHardDiskFolder, ref activeFilesToDelete, FilesToDelete, ref activeMinutesOld, MinutesOld);
	
					// GetTempFileName creates an empty, uniquely named file in the temp folder.
					// Its name without the extension becomes the unique part of the image name,
					// and its full path is logged so DeleteASPNetTemp can remove it later in
					// OnlyWebControlFiles mode.
					string TempFileName = System.IO.Path.GetTempFileName();
					PermissionSet ps = new PermissionSet(PermissionState.None);
					ps.AddPermission(new FileIOPermission(FileIOPermissionAccess.AllAccess, System.IO.Path.GetTempPath()));
					ps.Assert();

					string TempFilePathName = System.IO.Path.GetTempPath() + ASPNetTempLog;
					System.IO.FileInfo TempFileFileInfo = new System.IO.FileInfo(TempFilePathName);
					// Append mode creates the log when it is missing and otherwise adds one line
					// per generated name, so the log keeps growing until DeleteASPNetTemp rewrites
					// it.
					lock (ASPNetTempLogLock)
					{
						System.IO.FileStream TempFileFileStream = new System.IO.FileStream(TempFilePathName, System.IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.Read);
						System.IO.StreamWriter TempFileStreamWriter = new System.IO.StreamWriter(TempFileFileStream);
						TempFileStreamWriter.WriteLine(TempFileName);
						TempFileStreamWriter.Close();
						TempFileFileStream.Close();
					}
					ps.Deny();

					switch (runTimeImagesFolderLocation)
					{
						case RunTimeImagesFolderLocation.UnderDefaultWebSite: // 0 ... IIS web site
						case RunTimeImagesFolderLocation.UnderWebApplication: // 1 ... IIS virtual directory
							// For the two web-site cases runTimeImageDir is a folder relative to
							// the site or application root, so it stays part of the name and the
							// physical root is prepended at save time.
							imageFilename = runTimeImageDir + tempFilePrefix + Path.GetFileNameWithoutExtension(TempFileName);
							break;
						case RunTimeImagesFolderLocation.UserDefined: // 2 ... user-defined folder
							// For a user-defined folder the name carries no directory, because
							// GetFullPhysicalPath returns runTimeImageDir for this case and the
							// folder is prepended when the image is saved.
							imageFilename = tempFilePrefix + Path.GetFileNameWithoutExtension(TempFileName);
							break;
					}
		
					if (System.Drawing.Imaging.ImageFormat.Png.Equals(imageFormat))
					{
						imageFilename = imageFilename + ".png";
					}
					else
					{
						if (System.Drawing.Imaging.ImageFormat.Emf.Equals(imageFormat))
						{
							imageFilename = imageFilename + ".emf";
						}
						else
						{
							if (System.Drawing.Imaging.ImageFormat.Bmp.Equals(imageFormat))
							{
								imageFilename = imageFilename + ".bmp";
							}
							else
							{
								if (System.Drawing.Imaging.ImageFormat.Gif.Equals(imageFormat))
								{
									imageFilename = imageFilename + ".gif";
								}
								else
								{
									if (System.Drawing.Imaging.ImageFormat.Jpeg.Equals(imageFormat))
									{
										imageFilename = imageFilename + ".jpg";
									}
									else
									{
										if (System.Drawing.Imaging.ImageFormat.Tiff.Equals(imageFormat))
										{
											imageFilename = imageFilename + ".tif";
										}
										else
										{
											if (System.Drawing.Imaging.ImageFormat.Wmf.Equals(imageFormat))
											{
												imageFilename = imageFilename + ".wmf";
											}
											else
											{
												// Any format not matched above, such as Icon or
												// Exif, gets a ".tmp" extension.
												imageFilename = imageFilename + ".tmp";
											}
										}
									}
								}
							}
						}
					}
				}
            } 
            catch(Exception)
            {
            }

			try
			{
				// if image is saved to localhost root in design time or inside WebApplication in runtime,
				// ensure the subdirectory exists which is the case for ASP.NET file system project
				if (inDesignTime)
				{
					System.IO.Directory.CreateDirectory(Path.GetDirectoryName(imageFilename));
				}
				// This check runs for runtime as well as design time, so the image subfolder is
				// created in file system projects before the image is saved.
				bool IsFileSystemProject = VS2005.IsASPNETFileSystemProject(Context);
				if (IsFileSystemProject == true)
				{
					string subDirectoryMinusSlash = runTimeImageDir;
					VS2005.CreateASPNETFileSystemProjectSubFolder(Context, subDirectoryMinusSlash);
				}
			}
			catch(Exception)
			{
			}
		}

		internal static Object GetRegValue(string valName)
		{
			try
			{
				Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.LocalMachine;
				Object result = null;

                key = key.OpenSubKey(GlobalConstants.RegistryHKLMProductName);
                if (key != null)
                   result = key.GetValue(valName);

				if (result == null)
				{
					key = Microsoft.Win32.Registry.LocalMachine;
					// The key with "1.0" appended is only read when the first key or its value is
					// absent.
					key = key.OpenSubKey(GlobalConstants.RegistryHKLMProductName + "1.0");
					if (key != null)
						result = key.GetValue(valName);
				}
				return result;
			}
			catch
			{
				// Any registry access failure is reported to callers as an absent value, and they
				// then fall back to their defaults.
				return null; // exception only happens on licensed version so user-defined directory property will fail
			}
		}

		// Get the target directory for runtime images
		internal static void GetRunTimeDirectory(ref string runTimeImageDir, string RunTimeDir, HttpContext context,
			RunTimeImagesFolderLocation runTimeImagesFolderLocation, string ImageHardDiskFolder,
			ref int activeFilesToDelete, int FilesToDelete, ref int activeMinutesOld, int MinutesOld)
		{
			// target directory already set so don't check any more parameters
			if (runTimeImageDir.Length > 0)
				return;
			
			try
			{
				switch (runTimeImagesFolderLocation)
				{
					case RunTimeImagesFolderLocation.UnderDefaultWebSite: // 0 ... IIS web site
					case RunTimeImagesFolderLocation.UnderWebApplication: // 1 ... IIS virtual directory
						RectifyRunTimeDir(context, ref runTimeImageDir, RunTimeDir);
						break;
					case RunTimeImagesFolderLocation.UserDefined: // 2 ... user-defined folder
						RectifyImageHardDiskFolder(ref runTimeImageDir, ImageHardDiskFolder);
						break;
				}

				// If the delete file count is not set, look for value specified in post-install
				if (FilesToDelete < 0)
				{
					Object delVal =  GetRegValue("FilesToDelete");
					if (delVal != null)
						activeFilesToDelete = (int)delVal;
					else 
						activeFilesToDelete = 20;
				}
				else
					activeFilesToDelete = FilesToDelete;

				// If the minutes old file properties is not set, look for value specified in post-install
				if (MinutesOld < 0)
				{
					Object oldVal =  GetRegValue("MinutesOld");
					if (oldVal != null)
					{
						activeMinutesOld = (int)oldVal;
						// A registry value of zero or less is raised to 1 minute, so the age
						// cutoff always lies in the past.
						if (activeMinutesOld < 1)
							activeMinutesOld = 1; // must be positive
					}
					else
						activeMinutesOld = 30; // if value not specified in install nor set in control use 30 minutes as default
				}
				else
					activeMinutesOld = MinutesOld;
			}
			catch(Exception)
			{
			}
		}		

		internal static void GetDesignTimeDirectory(ref string designTimeImageDir)
		{
			try
			{
				// If the directory is not set, look for value specified in post-install
				Object val = GetRegValue("DesignTimeDir");
				if (val == null)
					designTimeImageDir = GlobalConstants.DefaultDesignTimeWebDirectory;
				else
				{
					designTimeImageDir = val.ToString();
					if (designTimeImageDir.Length == 0)
						designTimeImageDir = GlobalConstants.DefaultDesignTimeWebDirectory;
				}

				string LastChrInDesignTimeImageDir = "";
				// Only the last character is examined. An empty directory string throws here and
				// is swallowed, leaving designTimeImageDir as it is.
				LastChrInDesignTimeImageDir = LastChrInDesignTimeImageDir + designTimeImageDir[designTimeImageDir.Length - 1];
				if (
					(LastChrInDesignTimeImageDir.CompareTo("\\") != 0)
					&&
					(LastChrInDesignTimeImageDir.CompareTo("/") != 0)
				   )
					designTimeImageDir = designTimeImageDir + "\\";
			}
			catch(Exception)
			{
			}
		}

		internal static void RectifyImageHardDiskFolder(ref string runTimeImageDir, string ImageHardDiskFolder)
		{
			runTimeImageDir = ImageHardDiskFolder;
			int LastIndex = runTimeImageDir.Length;
			// An empty ImageHardDiskFolder throws IndexOutOfRangeException. This method has no
			// catch of its own; GetRunTimeDirectory catches it, leaving runTimeImageDir empty.
			if (runTimeImageDir[LastIndex - 1] != '\\')
				runTimeImageDir = runTimeImageDir + '\\';
		}

		// Save the bitmap in its format, probably
		// used with imageFileMode = HardDisk.
		internal static void SaveBitmapToDisk(Bitmap objBitmap,
			HttpContext context, string imageFilename, System.Drawing.Imaging.ImageFormat imageFormat,
			RunTimeImagesFolderLocation runTimeImagesFolderLocation, string runTimeImageDir)
		{
			string PhysicalSaveTo = "";
			if (context != null)
				PhysicalSaveTo = GetFullPhysicalPath(runTimeImagesFolderLocation, context, runTimeImageDir) + imageFilename;
			else
				PhysicalSaveTo = imageFilename;

			try
			{	
				// Takes everything up to and including the last backslash, e.g. "C:\img\c1.png"
				// gives "C:\img\". With no backslash LastIndexOf returns -1, the result is empty
				// and nothing is saved.
				String strTester = PhysicalSaveTo.Substring(0, PhysicalSaveTo.LastIndexOf('\\') + 1);
				if (strTester != string.Empty)
				{
					System.IO.DirectoryInfo testerDir = new DirectoryInfo(strTester);
					// The folder is never created here; if it does not exist the image is silently
					// not written.
					if (testerDir.Exists) 
					{
						// Create a permission object to specify the required write access.
						PermissionSet ps = new PermissionSet(PermissionState.None);
						string filepath = Path.GetDirectoryName(PhysicalSaveTo);
						ps.AddPermission(new FileIOPermission(FileIOPermissionAccess.Write, filepath));
						// The write permission is asserted only for the target folder and only
						// around the Save call, then Deny is applied.
						ps.Assert();
						// saved through a managed stream, so that Mono maps the Windows path (MONO_IOMAP)
						using (FileStream file = File.Create(PhysicalSaveTo))
							objBitmap.Save(file, imageFormat);
						ps.Deny();						
					}
				}
			}
			catch(Exception)
			{
			}
		}

		// Create a full pathname
		internal static string CreateFullPathFileName(HttpContext context, string imageFilename,
			RunTimeImagesFolderLocation runTimeImagesFolderLocation, string runTimeImageDir)
		{
			string PhysicalSaveTo = "";

			if (context != null)
				PhysicalSaveTo = GetFullPhysicalPath(runTimeImagesFolderLocation, context, runTimeImageDir) + imageFilename;
			else
				PhysicalSaveTo = imageFilename;

			return PhysicalSaveTo;
		}

		// Determine ContentType specifier for send it to browser
		internal static string BitmapToStream_ContentType(System.Drawing.Imaging.ImageFormat imageFormat)
		{
			string s = "application/octet-stream";

			if (ImageFormat.Gif.Equals(imageFormat))
				s = "image/gif";
			else if (ImageFormat.Jpeg.Equals(imageFormat))
				s = "image/jpeg";
			else if (ImageFormat.Png.Equals(imageFormat))
				s = "image/png";
			else if (ImageFormat.Tiff.Equals(imageFormat))
				s = "image/tiff";

			return s;
		}
		internal static string BitmapToStream_AddHeader1()
		{
			return "Content-Disposition";
		}
		internal static string BitmapToStream_AddHeader2(System.Drawing.Imaging.ImageFormat imageFormat, string filename)
		{
			// ImageFormat.ToString gives the format name, so a Png image named "chart" produces
			// "inline; filename=chart.Png".
			return "inline; filename=" + filename + "." + imageFormat;
		}

		// Save the bitmap to a MemoryStream
		internal static MemoryStream BitmapToStream(Bitmap objBitmap, System.Drawing.Imaging.ImageFormat imageFormat)
		{
			MemoryStream ms = new MemoryStream();
			// After Save the stream position is at the end, so the caller must rewind it before
			// reading.
			objBitmap.Save(ms, imageFormat);

			return ms;
		}

		// Construct the folder for runtime images
		internal static void RectifyRunTimeDir(HttpContext context, ref string runTimeImageDir, string RunTimeDir)
		{
			if (context == null)
				return;

			// if no directory is set, look for value specified in post-install
			Object val;
			if ((RunTimeDir == null) || (RunTimeDir == "")) 
			{
				val = GetRegValue("RunTimeDir");
			} 
			else 
			{
				val = RunTimeDir;
			}

			string RunTimeDirVar = "";
			if (val == null)
				RunTimeDirVar = GlobalConstants.DefaultRunTimeWebDirectory;
			else
			{
				RunTimeDirVar = val.ToString();
				if (RunTimeDirVar.Length == 0)
					RunTimeDirVar = GlobalConstants.DefaultRunTimeWebDirectory;
			}
			// This appends to the incoming value, which is empty when reached through
			// GetRunTimeDirectory. A trailing backslash is always added, even if the setting
			// already ends with one.
			runTimeImageDir = runTimeImageDir + RunTimeDirVar;
			runTimeImageDir = runTimeImageDir + "\\";
		}

		internal static string GetRelativeFilePath(HttpContext context, RunTimeImagesFolderLocation runTimeImagesFolderLocation, string ImageVirtualDirectory)
		{
			string Prefix = "";
			string ContextFilePath = "";

			try
			{
				switch (runTimeImagesFolderLocation)
				{
					case RunTimeImagesFolderLocation.UnderWebApplication:
						// this is the first two segments of the webpage url
						ContextFilePath = context.Request.FilePath;                    // get the full path of web page url
						string ReqAppPath = context.Request.ApplicationPath;           // get the application path
						int idx = ContextFilePath.IndexOf(ReqAppPath);
						if (idx >= 0)
						{
							// Example: FilePath "/app/sub/page.aspx" and ApplicationPath "/app"
							// give idx 0 and "sub/page.aspx" (start 5, length 13). That has one
							// separator and yields one "..\" level.
							string strIncludeToTop = ContextFilePath.Substring(idx + ReqAppPath.Length + 1, ContextFilePath.Length - ReqAppPath.Length - 1);
							Prefix += AddRelativeFoldersAbove(context, strIncludeToTop);
						}
						break;
					case	RunTimeImagesFolderLocation.UnderDefaultWebSite:
						// this is the first segment of the webpage url
						ContextFilePath = context.Request.FilePath;
						Prefix += AddRelativeFoldersAbove(context, ContextFilePath);
						bool IsFileSystemProject = VS2005.IsASPNETFileSystemProject(context);
						if (IsFileSystemProject == true)
						{
							// A prefix shorter than six characters makes Substring throw. The
							// catch below then returns the prefix unchanged.
							string strTop = Prefix.Substring(0, "../../".Length);
							if (strTop == "../../" || strTop == "..\\..\\")
							{
								// In a file system project the site root is two levels lower, so
								// two leading "../" levels are removed.
								Prefix = Prefix.Substring("../../".Length);
							}
						}
						break;
					case RunTimeImagesFolderLocation.UserDefined:
						Prefix = ImageVirtualDirectory;
						int lastCharIdx = Prefix.Length;
						// An empty ImageVirtualDirectory throws here, and the empty prefix is
						// returned through the catch.
						if (Prefix[lastCharIdx - 1] != '/') 
							Prefix = Prefix + "/";
						break;
				}
			}
			catch(Exception)
			{
			}
			return Prefix;
		}

		internal static string AddRelativeFoldersAbove(HttpContext context, string path)
		{
			// find the fold component of a relative path name
			int folderCnt = 0;
			int i;
			// Every forward slash and backslash counts as one level, e.g. "/a/b.aspx" gives 2 and
			// "..\..\".
			for (i = 0; i < path.Length; i++)
			{
				if ((path[i] == '\\') || (path[i] == '/'))
					folderCnt++;
			}

			string strPrefix = "";

			for (i = 0; i < folderCnt; i++)
			{
				strPrefix += "..\\";
			}

			return strPrefix;
		}

		// Determine the full path name of the run time images directory
		internal static string GetFullPhysicalPath(RunTimeImagesFolderLocation runTimeImagesFolderLocation,
			HttpContext context, string runTimeImageDir)
		{
			string PhysicalSaveTo = "";

			switch (runTimeImagesFolderLocation)
			{
				case RunTimeImagesFolderLocation.UnderDefaultWebSite: // 0 ... IIS web site
					try
					{
						bool IsFileSystemProject = VS2005.IsASPNETFileSystemProject(context);
						if (IsFileSystemProject == false)
						{
							// Under IIS "/" maps to the web site root. The file system project
							// branch below uses "~\" because there the application folder is the
							// root.
							PhysicalSaveTo = context.Server.MapPath("/");
						}
						else
						{
							PhysicalSaveTo = context.Server.MapPath("~/");
						}
					}
					catch(Exception)
					{
					}
					break;
				case RunTimeImagesFolderLocation.UnderWebApplication: // 1 ... IIS virtual directory
					// For the virtual directory case the physical application path is the base;
					// runTimeImageDir is appended by callers.
					PhysicalSaveTo = context.Request.PhysicalApplicationPath;
					break;
				case RunTimeImagesFolderLocation.UserDefined: // 2 ... user-defined folder
					PhysicalSaveTo = runTimeImageDir;
					break;
			}

			return PhysicalSaveTo;
		}

		internal static void OnUnload(RunTimeImagesFolderLocation runTimeImagesFolderLocation,
			HttpContext context, string runTimeImageDir, string tempFilePrefix, bool propLogDeletedFiles, string deleteLogFileName,
			int activeMinutesOld, int activeFilesToDelete, bool inDesignTime, ImageFileMode imageFileMode,
			bool deleteASPNetTempFiles, DeleteASPNetTempFileMode deleteASPNetTempFileMode)
		{
			// if user does not want to delete either set of working files, get out right away
			if (activeFilesToDelete <= 0)
				return;			
			
			try
			{
				// if we are in buffered mode and not at design time, delete accumulated image and temp files
				if ((inDesignTime == false) && (imageFileMode == ImageFileMode.Buffer))
				{
					// always delete the browser image files
					DeleteIxsaVexImages(runTimeImagesFolderLocation, context, runTimeImageDir, tempFilePrefix,
						propLogDeletedFiles, deleteLogFileName, activeMinutesOld, activeFilesToDelete);
				
					// optionally delete ASP.NET run-time temporary files
					if (deleteASPNetTempFiles)
					{
						DeleteASPNetTemp(activeMinutesOld, activeFilesToDelete, deleteASPNetTempFileMode); 
					}
				}
			}
			catch(Exception)
			{
			}
		}

		private static void DeleteIxsaVexImages(RunTimeImagesFolderLocation runTimeImagesFolderLocation,
			HttpContext context, string runTimeImageDir, string tempFilePrefix, bool propLogDeletedFiles, string deleteLogFileName,
			int activeMinutesOld, int activeFilesToDelete)
		{
			string DeleteFilesInFolder = GetFullPhysicalPath(runTimeImagesFolderLocation, context, runTimeImageDir); // computed absolute path
			switch (runTimeImagesFolderLocation)
			{
				case RunTimeImagesFolderLocation.UnderDefaultWebSite: // 0 ... IIS web site
				case RunTimeImagesFolderLocation.UnderWebApplication: // 1 ... IIS virtual directory
					// Images live under the site or application root, so the relative image folder
					// is appended to it.
					DeleteFilesInFolder += runTimeImageDir;
					break;
				case RunTimeImagesFolderLocation.UserDefined: // 2 ... user-defined folder
					// nothing to do in this case, we already have the absolute folder name
                    break;
			}

			// delete browser image files that are more than a user-defined or default number of minutes old
			if (new DirectoryInfo(DeleteFilesInFolder).Exists) 
			{
				// only consider image files with solvotro.net naming convention
				string [] fileList = Directory.GetFiles(DeleteFilesInFolder, tempFilePrefix + "*");
				int itemsDeleted = 0;

				// make sure we can delete files in folder
				PermissionSet ps = new PermissionSet(PermissionState.None);
				ps.AddPermission(new FileIOPermission(FileIOPermissionAccess.AllAccess, DeleteFilesInFolder));
				ps.Assert();

				TextWriter deleteLogFile = null;
				if (propLogDeletedFiles)
					deleteLogFile = File.AppendText(DeleteFilesInFolder + deleteLogFileName);

				// look through image files in the web browser directory
				// and see if they need to be deleted
                foreach(string file in fileList)
                {
                    // delete all files before current date minus delta
                    DateTime fileCreated = File.GetCreationTime(file);
                    DateTime currTime = DateTime.Now;
					// With activeMinutesOld = 30, only files created more than 30 minutes before
					// now are deleted.
					DateTime daysAgo = currTime.AddMinutes(activeMinutesOld * -1);
                    if (fileCreated < daysAgo)
                    {
                        try
                        {
                            // A file that cannot be deleted, for example because it is locked, is
                            // skipped and does not count towards the limit.
                            File.Delete(file);
                            itemsDeleted++;
						    if (deleteLogFile != null)
							    deleteLogFile.WriteLine(DateTime.Now.ToString() + "   " + file);
                        }
                        catch(Exception)
                        {}
                    }					
                    // Only successful deletions count towards the limit, so at most
                    // activeFilesToDelete files are removed per unload.
                    if (itemsDeleted >= activeFilesToDelete)
                        break;
                }		
				if (deleteLogFile != null)
				{
					deleteLogFile.Close();
					deleteLogFile = null;
				}
				// Deny follows the Assert so the broad folder access does not extend past the
				// cleanup.
				ps.Deny();
			}
		}

		private static void DeleteASPNetTemp(int activeMinutesOld, int activeFilesToDelete, DeleteASPNetTempFileMode deleteMode)
		{
			// delete ASP.NET temporary files that are more than a user-defined or default number of minutes old
			// ASP.NET does not unload files even when page which uses them gets unloaded!
			File.Delete(Path.GetTempFileName());
			string sTempFolder = Path.GetTempPath();
			if (new DirectoryInfo(sTempFolder).Exists) 
			{
				string[] fileList = Directory.GetFiles(sTempFolder);
				int itemsDeleted = 0;

				// make sure we can delete files in folder
				PermissionSet ps = new PermissionSet(PermissionState.None);
				ps.AddPermission(new FileIOPermission(FileIOPermissionAccess.AllAccess, sTempFolder));
				ps.Assert();

				switch (deleteMode)
				{
					case DeleteASPNetTempFileMode.OnlyWebControlFiles:
						// only consider temporary files logged by the web control
						string TempFilePathName = sTempFolder + ASPNetTempLog;
						ArrayList loggedFiles = new ArrayList();
						if (new FileInfo(TempFilePathName).Exists)
						{
							StreamReader logReader = new StreamReader(File.OpenRead(TempFilePathName), Encoding.ASCII);
							logReader.BaseStream.Seek(0, SeekOrigin.Begin);
							while (logReader.Peek() > -1)
							{
								loggedFiles.Add(logReader.ReadLine());
							}
							logReader.Close();
						}

						foreach(string file in fileList)
						{
							// delete all files before current date minus delta
							DateTime fileCreated = File.GetCreationTime(file);
							DateTime currTime = DateTime.Now;
							DateTime daysAgo = currTime.AddMinutes(activeMinutesOld * -1);
							// Matching is by exact full path, since the log holds the paths from
							// GetTempFileName and GetFiles returns paths under the same temp
							// folder.
							if ((fileCreated < daysAgo) && loggedFiles.Contains(file))
							{
								try
								{
									File.Delete(file);
									itemsDeleted++;
									// Deleted files are dropped from the list so the rewritten log
									// keeps only names that are still pending.
									loggedFiles.Remove(file);
								}
								catch(Exception)
								{}
							}
							if (itemsDeleted >= activeFilesToDelete)
								break;
						}

						// rewrite the log with the files that are left
						if (new FileInfo(TempFilePathName).Exists)
						{
							// The log is overwritten, not appended, so it holds only the entries
							// that were not deleted in this pass.
							StreamWriter logWriter = new StreamWriter(TempFilePathName, false, Encoding.ASCII);
							for (int i = 0; i < loggedFiles.Count; i++)
							{
								logWriter.WriteLine(loggedFiles[i].ToString());
							}
							logWriter.Close();
						}
						break;
					case DeleteASPNetTempFileMode.AllTempFiles:
						// look through all files in the temp directory
						// and see if they need to be deleted
						foreach(string file in fileList)
						{
							// delete all files before current date minus delta
							DateTime fileCreated = File.GetCreationTime(file);
							DateTime currTime = DateTime.Now;
							DateTime daysAgo = currTime.AddMinutes(activeMinutesOld * -1);
							string fileNameOnly = string.Empty;
							if (file.LastIndexOf(@"\") >= 0)
								fileNameOnly = file.Substring(file.LastIndexOf(@"\") + 1);
							// The name log itself is never deleted; the comparison ignores case. A
							// path without a backslash gives an empty name and is not protected.
							if ((fileCreated < daysAgo) && (fileNameOnly.ToUpper() != ASPNetTempLog.ToUpper()))
							{
								try
								{
									File.Delete(file);
									itemsDeleted++;
								}
								catch(Exception)
								{}
							}
							// The same per-unload cap applies in this mode as well.
							if (itemsDeleted >= activeFilesToDelete)
								break;
						}		
						break;
					default:
						break;
				}

				ps.Deny();
			}
		}
	}
}

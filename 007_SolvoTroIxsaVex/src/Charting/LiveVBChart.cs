using System;
using System.Data;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Imaging;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.IO;
using System.Resources;
using System.Web;
using System.Web.UI;
using System.Web.UI.Design;
using System.Web.UI.WebControls;
using Microsoft.Win32;
using Dart.PowerWEB.LiveControls;
using SolvoTro.IxsaVex.Designer;
using SolvoTro.IxsaVex;

namespace SolvoTro.IxsaVex.Charting
{
	// ==================================================================
	//	ControlBuilder
	// ==================================================================
	public class WebChartControlBuilder : ControlBuilder
	{
		public WebChartControlBuilder()
		{
		}
	}


	// ==================================================================
	//	LiveVBChart
	// ==================================================================
	[
	DesignerSerializer(typeof(LiveWebChartSerializer), typeof(CodeDomSerializer)),
	LicenseProvider(typeof(GSTLicenseProvider)),
	ToolboxBitmap(typeof(VBChartWin), "LiveIxsaVexWebChart.bmp"),
	ToolboxDataAttribute("<{0}:LiveVBChart runat=server></{0}:LiveVBChart>")
	]
	[DefaultProperty("Text")]
	[Designer(typeof(LiveWebChartControlDesigner))]
	[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming","CA1721:PropertyNamesShouldNotMatchGetMethods")]
	public class LiveVBChart : LiveImage
	{
		//--------------------------------------------------------------
		//	Member variables
		//--------------------------------------------------------------
		private GSTLicense license = null;
		private string runTimeImageDir = "";
		private string designTimeImageDir = "";
		private string imageFilename = "";
		private string uniqueFilename = "";

		/// <summary>
		/// Design time always uses this one fixed file name, so each redraw overwrites the same
		/// preview image instead of adding temporary files.
		/// </summary>
		private string designTimeFileName = "dsgtime.img";

		private System.ComponentModel.Container components = null;
		internal System.Web.UI.Design.ControlDesigner controlDesigner = null;
		internal bool HasBeenInitialized = false;
		/// <summary>
		/// These are the active cleanup limits passed to OnUnload. ConstructImageFileName receives
		/// them by ref and may replace them with FilesToDelete and MinutesOld, whose default of -1
		/// leaves these values in effect.
		/// </summary>
		internal int activeFilesToDelete	= 20;
		internal int activeMinutesOld		= 30;
		internal bool allowAutoSizeToOccur	= true;

		private string tempFilePrefix		= "GSImg";
		private string deleteLogFileName	= "IxsaVexDeletedFiles.log";
		private bool firstTimeChartCreation = false;
		internal string liveChartStreamASPX = "LiveChartStream";

		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design","CA1051",Justification="Bleepin' FXCop")]
		internal bool		propAutoSizeChartObjects	= false;
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design","CA1051",Justification="Bleepin' FXCop")]
		internal ImageFormat propImageFormat			= ImageFormat.Png;
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design","CA1051",Justification="Bleepin' FXCop")]
		internal Chart		theChart					= new Chart();
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design","CA1051",Justification="Bleepin' FXCop")]
		internal bool		propLogDeletedFiles			= false;
		private	RunTimeImagesFolderLocation	propRunTimeImagesFolderLocation	= RunTimeImagesFolderLocation.UnderDefaultWebSite;
		private	string		propRunTimeDir				= "";
		private int			propFilesToDelete			= -1;
		private int			propMinutesOld				= -1;
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design","CA1051",Justification="Bleepin' FXCop")]
		internal bool		propDeleteASPNetTempFiles	= true;
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design","CA1051",Justification="Bleepin' FXCop")]
		internal DeleteASPNetTempFileMode propDeleteASPNetTempFileMode = DeleteASPNetTempFileMode.OnlyWebControlFiles;
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design","CA1051",Justification="Bleepin' FXCop")]
		internal bool		propInDesignTime			= false;
		private string		propRuntimeImageFileName	= "";
		private ImageFileMode propImageFileMode			= ImageFileMode.WriteToDisk;
		private string		propImageHardDiskFolder		= String.Empty;
		private string		propImageVirtualDirectory	= String.Empty;
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design","CA1051",Justification="Bleepin' FXCop")]
		internal string		propImageUrl				= String.Empty;


		//--------------------------------------------------------------
		//	Constructor
		//--------------------------------------------------------------

		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization","CA1303",Justification="Bleepin' FXCop")]
		public LiveVBChart()
			: base("4113-1-6-1-dlMKq4n5H0U")
		{
			//------------------------------------------------------
			//	Validate the license.
			//	(Validation is contained inside the static method
			//	GSTLicenseProvider.IsValid).
			//------------------------------------------------------
			try
			{
				// If license validation throws, theChart becomes null. Every later use checks for
				// null, and rendering then draws an unlicensed notice instead of the chart.
				license = (GSTLicense)LicenseManager.Validate(typeof(VBChartWeb),this);
			}
			catch
			{
				//--------------------------------------------------
				//	If the chart is not registered correctly,
				//	it has the sideeffect of nulling out
				//	the underlying chart.
				//--------------------------------------------------
				theChart = null;
			}

			//----------------------------------------------------------
			//	Disable chart annotation coupling,
			//	because it can cause a deadlock during
			//	the constructor and also it is not really
			//	necessary since we are relying on the
			//	PowerWEB callback mechanism to notify
			//	us when the image needs to be updated.
			//----------------------------------------------------------
			if (theChart != null)
			{
				// Coupling stays off at run time. The InDesignTime setter turns it back on only
				// for the designer.
				theChart.DisableAnnotationCoupling();
			}


			//----------------------------------------------------------
			//	Cache off the temporary design-time directory.
			//----------------------------------------------------------
			WebControlHelper.GetDesignTimeDirectory(ref designTimeImageDir);
		}
		override public Unit Width
		{
			get{ return base.Width; }
			set
			{
				// The old size is captured before base.Width changes, so that chart objects can be
				// scaled from the previous size to the new one.
				Size prevSize = new Size((int)(base.Width.Value),(int)(base.Height.Value));
				base.Width = value;

				//------------------------------------------------------
				//	If user requested auto-resizing...
				//------------------------------------------------------
				if (this.allowAutoSizeToOccur && this.HasBeenInitialized && this.AutoSizeChartObjects)
				{
					//--------------------------------------------------
					//	If width and height are both defined...
					//--------------------------------------------------
					if (this.Height.Value > 0)
					{
						Size newSize = new Size((int)(base.Width.Value),(int)(base.Height.Value));


						//----------------------------------------------------------
						//	Resize and reposition all chart objects...
						//----------------------------------------------------------
						if (theChart != null)
						{
							theChart.ResizeAndRepositionChartObjects(prevSize,newSize);
						}

						//------------------------------------------------------
						//	Set the isDirty property in order to reserialize.
						//------------------------------------------------------
						if (controlDesigner != null)
						{
							// Marking the designer dirty makes it reserialize the moved chart
							// objects into the page source.
							controlDesigner.IsDirty = true;
						}
					}
				}
					//------------------------------------------------------
					//	...otherwise assumed that user wants to
					//	passively size internal objects, not
					//	automatically autosize.
					//------------------------------------------------------
				else if (this.allowAutoSizeToOccur && this.HasBeenInitialized)
				{
					//--------------------------------------------------
					//	If width and height are both defined...
					//--------------------------------------------------
					if (this.Height.Value > 0 && theChart != null)
					{
						theChart.Size = new Size((int)(base.Width.Value),(int)(base.Height.Value));
					}
				}
			}
		}

		override public Unit Height
		{
			get{ return base.Height; }
			set
			{
				// The old size is captured before base.Height changes, for the same reason as in
				// the Width setter.
				Size prevSize = new Size((int)(base.Width.Value),(int)(base.Height.Value));
				base.Height = value;

				//------------------------------------------------------
				//	If user requested auto-resizing...
				//------------------------------------------------------
				if (this.allowAutoSizeToOccur && this.HasBeenInitialized && this.AutoSizeChartObjects)
				{
					//--------------------------------------------------
					//	If width and height are both defined...
					//--------------------------------------------------
					if (this.Width.Value > 0)
					{
						Size newSize = new Size((int)(base.Width.Value),(int)(base.Height.Value));


						//----------------------------------------------------------
						//	Resize and reposition all chart objects...
						//----------------------------------------------------------
						if (theChart != null)
						{
							theChart.ResizeAndRepositionChartObjects(prevSize,newSize);
						}
						
						//------------------------------------------------------
						//	Set the isDirty property in order to reserialize.
						//------------------------------------------------------
						if (controlDesigner != null)
						{
							controlDesigner.IsDirty = true;
						}

					}
				}
					
					//------------------------------------------------------
					//	...otherwise assumed that user wants to
					//	passively size internal objects, not
					//	automatically autosize.
					//------------------------------------------------------
				else if (this.allowAutoSizeToOccur && this.HasBeenInitialized)
				{
					//--------------------------------------------------
					//	If width and height are both defined...
					//--------------------------------------------------
					if (this.Width.Value > 0 && theChart != null)
					{
						theChart.Size = new Size((int)(base.Width.Value),(int)(base.Height.Value));
					}
				}
			}
		}
		//--------------------------------------------------------------
		//	Properties
		//--------------------------------------------------------------
		[
		Category("Chart"),
		Browsable(false),
		DefaultValue(false),
		Description("Set to false to turn off auto resizing of internal chart objects.")
		]
		public bool AutoSizeChartObjects
		{
			get
			{
				return propAutoSizeChartObjects;
			}
			set
			{
				propAutoSizeChartObjects = value;

				//------------------------------------------------------
				//	Initiate anchoring mechanism (or disable).
				//------------------------------------------------------
				if (theChart != null)
				{
					// The chart's own anchoring is turned off whenever auto-sizing is on, so the
					// two mechanisms never both move objects on one resize.
					theChart.disableAnchoring = value;
				}
			}
		}


		[
		Category("Image Files"),
		Browsable(true)
		]
		public ImageFormat ImageFormat
		{
			get
			{
				return propImageFormat;
			}
			set
			{
				propImageFormat = value;
			}
		}


		//----------------------------------------------------------
		//	Chart
		//----------------------------------------------------------
		[
		Category("Chart"),
		Browsable(true),
		Description("Expand to see all of the Graphic Server Chart options"),
		Editor(typeof(PropertyGridUITypeEditor),typeof(UITypeEditor)),
		TypeConverter(typeof(PropertyGridTypeConverter)),
		NotifyParentProperty(true),
		PersistenceMode(PersistenceMode.InnerProperty),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
		]
		public Chart Chart
		{
			get
			{
				//--------------------------------------------------
				//	Return an invalid chart until a viable license
				//	check is complete.
				//--------------------------------------------------
				Boolean IsValid = (theChart != null);

				if (IsValid)
				{
					return theChart;
				}
				else
				{
					return null;
				}
			}
		}


		//----------------------------------------------------------
		//	LogDeletedFiles
		//----------------------------------------------------------
		[
		Browsable(true),
		Category("Image Files"),
		DefaultValue(false),
		Description("Set to true to log the names of all deleted files.")
		]
		public bool LogDeletedFiles
		{
			get
			{
				return propLogDeletedFiles;
			}
			set
			{
				propLogDeletedFiles = value;
			}
		}


		[
		Category("Image Files"),
		DefaultValue(RunTimeImagesFolderLocation.UnderDefaultWebSite),
		Description("Defines where the RunTime Images Folder is located"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		Browsable(true)
		]
		public RunTimeImagesFolderLocation RunTimeImagesFolderLocation
		{
			get
			{
				return propRunTimeImagesFolderLocation;
			}
			set
			{
				propRunTimeImagesFolderLocation = value;
			}
		}

		[
		Browsable(true),
		Category("Image Files"),
		Description("Defines the name of the Run Time Directory"),
		DefaultValue("")
		]
		public string RunTimeDir
		{
			get
			{
				return propRunTimeDir;
			}
			set
			{
				propRunTimeDir = value;
			}
		}

		[
		Category("Image Files"),
		DefaultValue(-1),
		Description("Defines the number of run-time files to delete."),
		Browsable(true)
		]
		public int FilesToDelete
		{
			get
			{
				return propFilesToDelete;
			}
			set
			{
				propFilesToDelete = value;
			}
		}

		[
		Category("Image Files"),
		DefaultValue(-1),
		Description("Defines the amount of time to wait before deleting run-time files."),
		Browsable(true)
		]
		public int MinutesOld
		{
			get
			{
				return propMinutesOld;
			}
			set
			{
				propMinutesOld = value;
			}
		}

		[
		Browsable(true),
		Category("Image Files"),
		DefaultValue(true),
		Description("Set to true to delete files in the ASPNET Temporary Files folder.")
		]
		public bool DeleteASPNetTempFiles
		{
			get
			{
				return propDeleteASPNetTempFiles;
			}
			set
			{
				propDeleteASPNetTempFiles = value;
			}
		}

		[
		Browsable(true),
		Category("Image Files"),
		DefaultValue(DeleteASPNetTempFileMode.OnlyWebControlFiles),
		Description("Sets whether to delete all files or just the ones created by the web control.")
		]
		public DeleteASPNetTempFileMode DeleteASPNetTempFileMode
		{
			get
			{
				return propDeleteASPNetTempFileMode;
			}
			set
			{
				propDeleteASPNetTempFileMode = value;
			}
		}

		[
		Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public bool InDesignTime
		{
			get
			{
				return propInDesignTime;
			}
			set
			{
				propInDesignTime = value;

				if (this.Chart != null)
				{
					// Automatic invalidation follows the design-time flag, so only the designer
					// repaints on every change.
					this.Chart.AutoInvalidate = propInDesignTime;
				}

				//----------------------------------------------------------
				//	It is only necessary to couple the annotations
				//	in design time for the immediate mode effect
				//	which lets the developer see how grids, series,
				//	axes, etc interact with each other in realtime.
				//----------------------------------------------------------
				if (propInDesignTime && theChart != null)
				{
					// Coupling is only ever enabled here. Setting InDesignTime back to false does
					// not disable it again.
					theChart.EnableAnnotationCoupling();
				}
			}
		}

		[
		Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public string RuntimeImageFileName
		{
			get
			{
				return propRuntimeImageFileName;
			}
		}


		//--------------------------------------------------------------
		[
		Category("Image Files"),
		Browsable(true),
		DefaultValue(ImageFileMode.WriteToDisk),
		ReadOnly(true),
		Description("Determines how the image file will get created."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public ImageFileMode ImageFileMode
		{
			get
			{
				return propImageFileMode;
			}
		}


		[
		Browsable(true),
		Category("Image Files"),
		DefaultValue(""),
		Description("Sets physical image folder when RunTimeImagesFolderLocation is UserDefined"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public string ImageHardDiskFolder
		{
			get
			{
				return propImageHardDiskFolder;
			}
			set
			{
				propImageHardDiskFolder = value;
			}
		}

		[
		Browsable(true),
		Category("Image Files"),
		DefaultValue(""),
		Description("Sets virtual image folder when RunTimeImagesFolderLocation is UserDefined"),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public string ImageVirtualDirectory
		{
			get
			{
				return propImageVirtualDirectory;
			}
			set
			{
				propImageVirtualDirectory = value;
			}
		}


		//----------
		public override string ImageUrl
		{
			get
			{
				// Reading ImageUrl renders and writes the image every time, so each read costs a
				// full chart export.
				this.CreateImageFileOnDisk();
				return propRuntimeImageFileName;
			}
			set
			{
				this.CreateImageFileOnDisk();
				// The value passed in is ignored. The base URL is always set to the newly
				// generated file name.
				base.ImageUrl = propRuntimeImageFileName;
			}
		}


		//--------------------------------------------------------------
		//	HELPER FUNCTIONS
		//--------------------------------------------------------------
		private void CreateImageFileOnDisk()
		{
			try
			{
				string strFileExportName = String.Empty;
				// In ByteStream mode outside design time, no file name is built and
				// RuntimeImageFileName keeps its previous value.
				if (this.ImageFileMode == ImageFileMode.WriteToDisk || InDesignTime)
				{
					WebControlHelper.ConstructImageFileName(ref runTimeImageDir, RunTimeDir, Context,
						RunTimeImagesFolderLocation, ImageHardDiskFolder, ref activeFilesToDelete,
						FilesToDelete, ref activeMinutesOld, MinutesOld, ref imageFilename, ref uniqueFilename,
						ImageFormat, InDesignTime, designTimeImageDir, designTimeFileName, tempFilePrefix);

					// The file name must be constructed before ExportChart runs, because
					// ExportChart saves to imageFilename and runTimeImageDir.
					ExportChart((int)(this.Width.Value),(int)(this.Height.Value));

					// At run time the virtual folder is prefixed and backslashes become forward
					// slashes for use in a URL; for example, a\b.png becomes a/b.png. In design
					// time the bare file name is used.
					var relativeFilePath = InDesignTime ? imageFilename : $"{WebControlHelper.GetRelativeFilePath(Context, RunTimeImagesFolderLocation, ImageVirtualDirectory)}{imageFilename}".Replace(@"\", "/");

					propRuntimeImageFileName = relativeFilePath;
				}
			}
			catch (Exception)
			{
			}
		}

		override public void Dispose()
		{
			if(components != null)
			{
				components.Dispose();
			}
			if(license != null)
			{
				license.Dispose();
				license = null;
			}
			base.Dispose();
		}

		//---------------------
		// Helper functions
		// Export the chart to a file in a set format
		//---------------------
		private void ExportChart(int iWidth, int iHeight)
		{
			try
			{
				// With a zero or negative size nothing is rendered or saved.
				if (iWidth <= 0 || iHeight <= 0)
				{
					return;
				}

				//----------------------------------------------------------
				//	Create us a bitmap object in which to render the
				//	chart.
				//----------------------------------------------------------
				System.Drawing.Bitmap objBitmap;
				Graphics objGraphics;
				
				objBitmap	= new System.Drawing.Bitmap(iWidth,iHeight);
				objGraphics = System.Drawing.Graphics.FromImage(objBitmap);

				//-------------------------------------------------------
				//	Let the chart render itself into the bitmap...
				//-------------------------------------------------------
				if (theChart != null)
				{
					// The chart is given the bitmap's size before painting, so its layout matches
					// the output image.
					theChart.Size = new System.Drawing.Size(iWidth,iHeight);
					System.Windows.Forms.PaintEventArgs e = new System.Windows.Forms.PaintEventArgs(
						objGraphics,
						new Rectangle(0,0,iWidth,iHeight));
					theChart.Paint(e,true);
				}
				else
				{
					Font myFont = new Font("Ariel", 12);
					SolidBrush myBrush = new SolidBrush(Color.Red);
					PointF myPointF = new PointF(0, 0);
					System.Windows.Forms.PaintEventArgs e = new System.Windows.Forms.PaintEventArgs(objGraphics,
						new Rectangle(0,0,iWidth,iHeight));
					// Without a valid license this notice is rendered in place of the chart, with
					// the same size and format.
					e.Graphics.DrawString("Unlicensed copy of \nLiveVBChart!",myFont,myBrush,myPointF);
				}

				switch (this.ImageFileMode)
				{
						//----------------------------------------------
						//	Save image to a physical file...
						//----------------------------------------------
					case ImageFileMode.WriteToDisk:

						WebControlHelper.SaveBitmapToDisk(objBitmap, Context, imageFilename, ImageFormat, RunTimeImagesFolderLocation, runTimeImageDir);
						break;

						//----------------------------------------------
					case ImageFileMode.ByteStream:
					
						//----------------------------------------------
						//	If we are not in design time...
						//----------------------------------------------
					if (!InDesignTime)
						{
							//----------------------------------------------
							//	Execute the overloaded member that
							//	doesn't send anything back to the
							//	outputstream.
							//----------------------------------------------
							SaveBitmapToStream(objBitmap);
						}
					else
					{

						//----------------------------------------------
						//	Save image to a physical file...
						//----------------------------------------------

						WebControlHelper.SaveBitmapToDisk(objBitmap, Context, imageFilename, ImageFormat, RunTimeImagesFolderLocation, runTimeImageDir);
					}
						break;
				}

				//------------------------------------------------------
				//	Clean up GDI+ resources.
				//------------------------------------------------------
				objBitmap.Dispose();
				objGraphics.Dispose();
			}
			catch (Exception)
			{
			}
		}

		private void SaveBitmapToStream(Bitmap objBitmap)
		{
			//--------------------------------------------------------------
			//	Create a reference to the HttpResponse object
			//	and save off the ImageFormat.  These 2 vars
			//	together are what determines how the chart
			//	image will be transmitted over the wire.
			//--------------------------------------------------------------
			HttpResponse	Response = this.Page.Response;
			ImageFormat		ImageFormat = this.ImageFormat;

			//--------------------------------------------------------------
			//	Clears all content output from the buffer stream
			//	before sending chart image back to browser.
			//--------------------------------------------------------------
			Response.Clear();
			Response.ClearContent();
			Response.ClearHeaders();

			Response.ContentType = WebControlHelper.BitmapToStream_ContentType(ImageFormat);
			// The header name and value come from the helper. "GraphImage" is passed in together
			// with the format.
			Response.AddHeader(WebControlHelper.BitmapToStream_AddHeader1(), WebControlHelper.BitmapToStream_AddHeader2(ImageFormat, "GraphImage"));
			MemoryStream objMemoryStream = WebControlHelper.BitmapToStream(objBitmap, ImageFormat);

			//--------------------------------------------------------------
			//	Finally write chart stream back at previously
			//	specified page.
			//--------------------------------------------------------------
			objMemoryStream.WriteTo(Response.OutputStream);
			Response.Flush();
			// Response.End stops page processing here, so nothing renders after the image.
			Response.End();
		}

		protected override void OnInit(EventArgs e)
		{
			//----------------------------------------------------------
			//	The only validation check that we need to do here
			//	is in design-time.  Since this control is
			//	currently located on the web page, it needs
			//	to be removed from the HTML source in order
			//	to avoid errors related to the Control On Page
			//	Load functions.
			//----------------------------------------------------------
			if (InDesignTime)
			{
				try
				{
					bool foundVBAfile = SolvoTro.IxsaVex.DTEEnvironment.UsingVBNet();
					if (!foundVBAfile)
					{
						// Not a VB.NET project, so the chart is disabled.
						theChart = null;
						return;
					}
				}
				catch (Exception)
				{
				}
			}



			// All initialization, including base.OnInit, runs only while a chart exists.
			if (this.Chart != null)
			{
				// Auto-sizing is switched off while OnInit sets default Width and Height, so those
				// setter calls do not resize or reposition chart objects. It is switched back on
				// at the end of OnInit.
				allowAutoSizeToOccur = false;
				HasBeenInitialized = true;

				//----------------------------------------------------------
				//	Make sure the designer knows that the size may have
				//	changed.
				//
				//	If what we have determined is correct, then this 
				//	code is to handle being in design-time,
				//	after major changes have been made to the chart
				//	(like and/or BoundDataSource changes with new columns
				//	or different data types.)
				//----------------------------------------------------------
				bool reserialize = false;
				// If the page left Width unset but the chart already holds the 600 default, the
				// control takes that width too.
				if (0 == this.Width.Value)
				{
					if (600 == this.Chart.Size.Width)
					{
						this.Width = 600;
						reserialize = true;
					}
				}

				// The same applies to Height with the 400 default.
				if (0 == this.Height.Value)
				{
					if (400 == this.Chart.Size.Height)
					{
						this.Height = 400;
						reserialize = true;
					}
				}

				//----------------------------------------------------------
				//	If this was the first time inserting the chart
				//	onto the page, then we need to initialize
				//	the chart to some default values.
				//----------------------------------------------------------
				if (theChart != null)
				{
					// The flag prevents FirstTimeChartInit from running twice when both checks
					// below would match.
					bool defaultsApplied = false;
					// Width and Height both zero means the chart has just been dropped onto the
					// page.
					if (0 == this.Width.Value)
					{
						if (0 == this.Height.Value)
						{

							//----------
							//	Set the default size (600,400)
							//	for the live chart control...
							//----------
							this.Width	= 600;
							this.Height = 400;

							//----------
							//	And set our chart's internals in size...
							//----------
							theChart.BestFitControlsInChart(new Size((int)(this.Width.Value),(int)(this.Height.Value)));

							//----------
							//	And since width and height were both 0...
							//	This means that the chart itself
							//	needs to be updated.  Since we are
							//	inside the OnInit function, this
							//	is the only opportunity to perform
							//	the necessary updates and still
							//	update the designer realtime, the
							//	designer itself can only do it this
							//	way because it needs to generate
							//	that code beforehand during the
							//	page load.
							//----------
							FirstTimeChartInit();

							// Let the designer know that its properties have changed!
							if (controlDesigner != null)
							{
								controlDesigner.IsDirty = true;
							}
							defaultsApplied = true;
						}
					}
					// A size of -1 by -1 marks a chart whose inner size was never set, so it still
					// needs the defaults even when the control has a page size.
					if (!defaultsApplied && theChart.Size.Width == -1)
					{
						if (theChart.Size.Height == -1)
						{
							FirstTimeChartInit();
						}
					}
				}

				// base.OnInit runs after the size defaults, and custom series are loaded after it,
				// so the loaded data is reconciled against the final size.
				InitializeComponent();
				base.OnInit(e);
				LoadCustomDataSeries();
				allowAutoSizeToOccur = true;
			}
		}
		private void InitializeComponent()
		{
			//----------------------------------------------------------
			//	Normally, components are initialized at this point.
			//	But because we are extending a control, we are already
			//	actually initialized.  However at this time, the current
			//	width and height are not set for the chart and thus must
			//	be overriden in order to get the current visual settings
			//	on the web server control.
			//----------------------------------------------------------
		}

		//----------------------------------------------------------
		//	Check to see if this is the first time the user has inserted a
		//	chart object into a web page in design-time.
		//----------------------------------------------------------
		internal bool CheckForFirstTimeChartStartup()
		{
			bool chartDataChanged = false;
			if (this.propInDesignTime && this.firstTimeChartCreation)
			{
				// The flag is cleared before the wizard is shown, so the wizard appears at most
				// once per chart creation, even if it throws.
				this.firstTimeChartCreation = false;

				//----------------------------------------------------------
				//	Display the ChartWizard also known as
				//	the VB Chart Wizard application.
				//	This application is a launchpad for all of the
				//	charting design-time and runtime utilities and registration
				//	settings.
				//----------------------------------------------------------
				RegistryKey keyCU	= Registry.CurrentUser;
				// The wizard runs unless an AutoRun value under the user's ChartWizard key parses
				// as false. A missing key, a missing value or an unparsable value all leave it on.
				RegistryKey keySW	= null;
				bool		getLoadSetting	= true;
				try
				{
					keySW = keyCU.OpenSubKey(GlobalConstants.RegistryHKLMProductName +
						@"ChartWizard\");
					if (keySW != null)
					{
						getLoadSetting = bool.Parse(keySW.GetValue("AutoRun").ToString().ToLower());
					}
				}
					//--------------------------------------------------
				catch
				{
				}
					//--------------------------------------------------


				try
				{
					//--------------------------------------------------
					//	Get the registry setting that indicates what
					//	the ChartWizard should do on it's first run.
					//--------------------------------------------------
					if (getLoadSetting)
					{
						SolvoTro.IxsaVex.Designer.VBChartWizard oChartWizard
							= new SolvoTro.IxsaVex.Designer.VBChartWizard(
							this.Chart);
						// Only an OK result reports a change, which makes the designer raise a
						// component change.
						oChartWizard.DefaultLoad = true;
					
						//----------------------------------------------------------
						//	User clicked OK...
						//	...so, then update the chart to display new data and
						//	new properties resulting from using the ChartWizard.
						//----------------------------------------------------------
						if (System.Windows.Forms.DialogResult.OK == oChartWizard.ShowDialog())
						{
							chartDataChanged = true;
						}
					}

				}
				catch (FileNotFoundException ee)
				{
					if (ee.FileName.Substring(0,("IxsaVexWizard").Length).ToUpper() == ("IxsaVexWizard").ToUpper())
					{
						//----------------------------------------------------------
						//	Unable to locate "IxsaVexWizard.exe"...
						//----------------------------------------------------------
					}
					else if (ee.FileName.Substring(0,("VBChartWizard").Length)
						.ToUpper() == ("VBChartWizard").ToUpper())
					{
						//----------------------------------------------------------
						//	Unable to locate "VBChartWizard.dll"...
						//----------------------------------------------------------
					}
				}
				catch (Exception)
				{
					//----------------------------------------------------------
					//	ChartWizard.exe experienced some kind of exception.
					//	Typically, this tend to be environment-related.
					//----------------------------------------------------------
				}
			}
			return chartDataChanged;
		}
		//----------------------------------------------------------
		//	Run this code only for the first time...
		//	this code is to initialize a newly constructed
		//	chart object.
		//----------------------------------------------------------
		internal void FirstTimeChartInit()
		{
			// An unlicensed or disabled chart is left untouched and is not flagged as newly
			// created.
			if (theChart == null)
			{
				return;
			}

			//----------------------------------------------------------
			//	Add some series data.
			//----------------------------------------------------------
			if (theChart.CustomDataList.Count <= 0)
			{
				theChart.AddSeries();
				theChart.AddSeries();
				theChart.GetSeriesDrawing(0).SeriesName = "Series 1";
				theChart.GetSeriesDrawing(1).SeriesName = "Series 2";
			}

			//----------------------------------------------------------
			//	Enable the legend box border to highlight the legend.
			//----------------------------------------------------------
			theChart.Legend.Border.BorderType = BorderType.Simple;

			//----------------------------------------------------------
			//	Set the legends on the grid to convert the chart
			//	into having an XY axes.
			//----------------------------------------------------------
			theChart.Grid.Anchor = GSAnchorStyles.BottomLeftTopRight;
			theChart.Legend.Anchor = GSAnchorStyles.BottomTopRight;
			theChart.ChartTitle.Anchor = GSAnchorStyles.LeftTopRight;

			//----------------------------------------------------------
			//	Set the title in the middle of the chart...
			//----------------------------------------------------------
			theChart.ChartTitle.TextFormat.HorizontalAlignment = StringAlignment.Center;
			theChart.ChartTitle.TextFormat.VerticalAlignment = StringAlignment.Center;

			//----------------------------------------------------------
			//	Set the tick interval on the axes...
			//----------------------------------------------------------
			theChart.Grid.AxisY.MajorTickCount = 5;
			theChart.Grid.AxisY.LabelFormatMask = "#0.";


			//----------------------------------------------------------
			//	Set the axes tick interval in two dimensions.
			//----------------------------------------------------------
			theChart.Grid.AxisX.majorTickInterval = 1;
			theChart.Grid.Axis3DX.majorTickInterval = 1;

			theChart.Grid.Axis3DY.MajorTickCount = 5;
			theChart.Grid.Axis3DY.LabelFormatMask = "#0.";

			//----------------------------------------------------------
			//	Set the cage outline to be lighter...
			//----------------------------------------------------------
			theChart.Grid.Cage.Outline.Color = Color.FromArgb(228,228,228);


			//----------------------------------------------------------
			//	Change the color and transparency of the faces
			//	of the 3D grid...
			//----------------------------------------------------------
			theChart.Grid.Cage.WallBottom.InteriorBackground.Color = Color.White;
			theChart.Grid.Cage.WallBottom.InteriorBackground.Transparency = 0;
			theChart.Grid.Cage.WallBottom.ExteriorBackground.Color = Color.LightGray;
			theChart.Grid.Cage.WallBottom.ExteriorBackground.Transparency = 65;
 
			theChart.Grid.Cage.WallBack.InteriorBackground.Color = Color.White;
			theChart.Grid.Cage.WallBack.InteriorBackground.Transparency = 0;
			theChart.Grid.Cage.WallBack.ExteriorBackground.Color = Color.LightGray;
			theChart.Grid.Cage.WallBack.ExteriorBackground.Transparency = 65;

			theChart.Grid.Cage.WallRight.InteriorBackground.Color = Color.White;
			theChart.Grid.Cage.WallRight.InteriorBackground.Transparency = 0;
			theChart.Grid.Cage.WallRight.ExteriorBackground.Color = Color.LightGray;
			theChart.Grid.Cage.WallRight.ExteriorBackground.Transparency = 65;

			theChart.Grid.Cage.WallFront.InteriorBackground.Color = Color.White;
			theChart.Grid.Cage.WallFront.InteriorBackground.Transparency = 0;
			theChart.Grid.Cage.WallFront.ExteriorBackground.Color = Color.LightGray;
			theChart.Grid.Cage.WallFront.ExteriorBackground.Transparency = 65;

			theChart.Grid.Cage.WallLeft.InteriorBackground.Color = Color.White;
			theChart.Grid.Cage.WallLeft.InteriorBackground.Transparency = 0;
			theChart.Grid.Cage.WallLeft.ExteriorBackground.Color = Color.LightGray;
			theChart.Grid.Cage.WallLeft.ExteriorBackground.Transparency = 65;

			theChart.Grid.Cage.WallTop.InteriorBackground.Color = Color.White;
			theChart.Grid.Cage.WallTop.InteriorBackground.Transparency = 0;
			theChart.Grid.Cage.WallTop.ExteriorBackground.Color = Color.LightGray;
			theChart.Grid.Cage.WallTop.ExteriorBackground.Transparency = 65;

			// The chart is recalculated once after all defaults are set, so it draws with the new
			// axes and series.
			theChart.ReconcileDataAndRecalc();

			//----------------------------------------------------------
			//	Annotate the fact that we have created this chart
			//	for the very first time.  This property will be
			//	used shortly after this function is called in
			//	order to determine whether to automatically
			//	display the ChartWizard for the web user.
			//----------------------------------------------------------
			this.firstTimeChartCreation = true;
		}

		public void RegenDesignTimeHtml()
		{
			// This only has an effect after the designer's Initialize has linked itself to the
			// control.
			if (InDesignTime && controlDesigner != null)
			{
				controlDesigner.UpdateDesignTimeHtml();
			}
		}

		protected override void OnUnload(EventArgs e)
		{
			//----------------------------------------------------------
			//	Delete files if necessary...
			//----------------------------------------------------------
			WebControlHelper.OnUnload(RunTimeImagesFolderLocation, Context, runTimeImageDir, tempFilePrefix,
				propLogDeletedFiles, deleteLogFileName, activeMinutesOld, activeFilesToDelete, InDesignTime,
				ImageFileMode, propDeleteASPNetTempFiles, propDeleteASPNetTempFileMode);

			base.OnUnload (e);
		}

		private void LoadCustomDataSeries()
		{
			//----------------------------------------------------------
			//	Load in the series data.
			//----------------------------------------------------------
			if (theChart.CustomDataList.Count > 0)
			{
				for (int i=0;i<theChart.CustomDataList.Count;i++)
				{
					CustomData cd = (CustomData)theChart.CustomDataList[i];
					SolvoTro.IxsaVex.SeriesData.Series series =
						new SolvoTro.IxsaVex.SeriesData.Series();

					// Values are stored as Y components at indexes 0 to Count-1, in stored order.
					for (int ii=0;ii<cd.Count;ii++)
					{
						series.SetValue(SolvoTro.IxsaVex.SeriesData.SeriesComponent.Y,
							ii,cd.GetCustomData(ii));
					}

					// Series drawings are added as needed, so the ReplaceSeries index always
					// exists. Drawings beyond the custom list are kept.
					if (i >= theChart.SeriesDrawingList.Count)
					{
						theChart.AddSeries();
					}

					theChart.ReplaceSeries(i,series);
				}
			}

			//------------------------------------------------------
			//	Load in label data if there are custom labels
			//	defined...
			//------------------------------------------------------
			if (theChart.CustomXLabelList.Count > 0)
			{
				// One label series is shared by the X, 3D X, radar, funnel and pie axes, so every
				// chart type shows the same labels.
				SolvoTro.IxsaVex.SeriesData.Series series =
					new SolvoTro.IxsaVex.SeriesData.Series();
				for (int i=0;i<theChart.CustomXLabelList.Count;i++)
				{
					series.SetValue(SolvoTro.IxsaVex.SeriesData.SeriesComponent.Label,
						i,theChart.CustomXLabelList.GetCustomData(i));
				}
				theChart.Grid.AxisX.LabelSeries		= series;
				theChart.Grid.Axis3DX.LabelSeries	= series;
				theChart.Grid.AxisRadar.LabelSeries	= series;
				theChart.Grid.AxisFunnel.LabelSeries	= series;
				theChart.Grid.AxisPie.LabelSeries		= series;
			}

			//------------------------------------------------------
			//	Recalculate everything to be consistent.
			//------------------------------------------------------
			theChart.ReconcileDataAndRecalc();
		}
	}


	// ==================================================================
	//	LiveWebChartControlDesigner
	// ==================================================================
	public class LiveWebChartControlDesigner : ControlDesigner
	{
		public LiveWebChartControlDesigner()
			: base()
		{
			//----------------------------------------------------------
			// Empty constructor
			//----------------------------------------------------------
		}

		override public void Initialize(IComponent component)
		{
			base.Initialize (component);

			LiveVBChart csm = (LiveVBChart)component;
			// Setting InDesignTime here enables annotation coupling and auto-invalidate for the
			// designer surface.
			csm.InDesignTime = true;
			// The control keeps this reference so size changes can mark the designer dirty and
			// request new design-time HTML.
			csm.controlDesigner = this;
		}

		override protected void PostFilterProperties(IDictionary properties)
		{
			base.PostFilterProperties(properties);

			//----------------------------------------------------------
			//	In design time, if the user is brand new and has no charts
			//	on their web form, then automatically display the
			//	ChartWizard.
			//----------------------------------------------------------
			LiveVBChart LiveVBChart = (LiveVBChart)Component;
			// Properties are filtered each time the property grid refreshes. The wizard check
			// still runs only once, because the flag is cleared on first use.
			if (LiveVBChart.CheckForFirstTimeChartStartup())
			{
				// A component-change notice makes the designer persist what the wizard changed.
				this.RaiseComponentChanged(null,null,null);
			}
		}

		//--------------------------------------------------------------
		//	GetDesignTimeHtml
		//
		//	Send this code to the server in order to have our
		//	live control display in design time.
		//
		//	Control has been licensed properly!
		//--------------------------------------------------------------
		override public string GetDesignTimeHtml()
		{
			//----------------------------------------------------------
			//	There is no licensure information for this component
			//	LiveVBChart.
			//----------------------------------------------------------
			LiveVBChart control = (LiveVBChart)Component;
			// With no chart, plain notice text is returned instead of a rendered image.
			if (control.theChart != null)
			{
				//----------------------------------------------------------
				//	...finally get the html.
				//----------------------------------------------------------
				return base.GetDesignTimeHtml();
			}
			else
			{
				return "Unlicensed copy of LiveVBChart!";
			}
		}
	}
}

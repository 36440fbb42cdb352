using System;
using System.ComponentModel;
using System.Xml.Serialization;
using System.ComponentModel.Design; 
using System.ComponentModel.Design.Serialization;
using System.Web.UI;
using System.Web.UI.WebControls;

using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Design;
using System.Windows.Forms;


using Microsoft.Win32;
using EnvDTE;


using System.IO;
using System.Data;
using System.Text;
using System.Web;

using SolvoTro.IxsaVex;
using SolvoTro.IxsaVex.SeriesData;
using SolvoTro.IxsaVex.Designer;

namespace SolvoTro.IxsaVex.Charting
{
#region VBChartWeb Core

	/// <summary>
	/// Class containing core functionality for web charts.
	/// </summary>
	[
	DefaultProperty("Text"), 
	DesignerAttribute(typeof(WebChartControlDesigner)),
	ToolboxDataAttribute("<{0}:VBChartWeb runat=server></{0}:VBChartWeb>"),
	ToolboxBitmapAttribute(typeof(VBChartWin), "IxsaVexWebChart.bmp"), 
	LicenseProvider(typeof(GSTLicenseProvider)), 
	ControlBuilderAttribute(typeof(WebChartControlBuilder)),
	DesignerSerializer (typeof(WebChartSerializer), typeof(CodeDomSerializer))
	]
	public class VBChartWeb : WebControl
	{

		//--------------------------------------------------------	
		// The following are properties overridden to make them 
		// browsable.  Methods have also been added to assist 
		// the serializer
		//--------------------------------------------------------	
		/// <summary>
		///	<para>
		///	Gets or sets the background color of this WebControl.
		///	</para>
		/// </summary>
		/// <returns>
		///	<para> A <see cref=' System.Drawing.Color'/>
		///	Value that represents the background color of the control.</para>
		/// </returns>
		[
		Category("Appearance"),
		Browsable(false)
		]
		public override Color BackColor
		{ get { return base.BackColor; } }

		/// <summary>
		///	<para>
		///	Gets or sets the border color of a chart.
		///	</para>
		/// </summary>
		/// <returns> 
		///	<para> A <see cref=' System.Drawing.Color'/>Value that represents 
		///	the border color of the control.</para>
		/// </returns>
		[
		Category("Appearance"), 
		Browsable(false)
		]
		public override Color BorderColor
		{ get { return base.BorderColor; } }

		/// <summary>
		///	<para>
		///	Gets or sets the border width of a <see cref=' VBChartWeb'/>.
		///	</para>
		/// </summary>
		/// <returns> 
		///	<para> A <see cref=' System.Web.UI.WebControls.Unit'/>Value that represents the border
		///width of the control.</para>
		/// </returns>
		[
		Category("Appearance"), 
		Browsable(false)
		]
		public override Unit BorderWidth
		{
			get { return base.BorderWidth;	}
		}
		
		/// <summary>
		///	<para>
		///	Gets font information for a <see cref=' VBChartWeb'/>.
		///	</para>
		/// </summary>
		/// <returns> 
		///	<para>An <see cref=' System.Web.UI.WebControls.FontInfo'/> containing informatio
		///n about the font of the control. </para>
		/// </returns>
		[
		Category("Appearance"), 
		Browsable(false)
		]
		public override FontInfo Font
		{ get { return base.Font; } }

		/// <summary>
		///	<para>
		///	Gets or sets the CSS class associated with a 
		///<see cref=' VBChartWeb'/>.
		///	</para>
		/// </summary>
		/// <returns> 
		///	<para>A <see langword='string'/> that represents the CSS da
		///ta class attribute of the control. </para>
		/// </returns>
		[
		Category("Appearance"), 
		Browsable(false)
		]
		public override String CssClass
		{ get { return base.CssClass; } }
		
		/// <summary>
		///	<para>
		///	Gets or sets the foreground color (typically the color of the
		///	text) of a control.
		///	</para>
		/// </summary>
		/// <returns> 
		///	<para> A <see cref=' System.Drawing.Color'/> that 
		///	represents the foreground color of the control. </para>
		/// </returns>
		[
		Browsable(false),
		Category("Appearance")
		]		
		public override Color ForeColor
		{ get { return base.ForeColor; } }

		/// <summary>
		///	<para>
		///	Gets or sets the width property for the <see cref=' VBChartWeb'/> control.
		///	</para>
		/// </summary>
		/// <returns>
		///	<para> A <see cref=' System.Web.UI.WebControls.Unit'/> that represents value of the Width property of th
		///e control.</para>
		/// </returns>
		public override Unit Width
		{
			get
			{ 
				return base.Width;				
			}
			set
			{
				// The size is captured before base.Width changes, so the chart objects can be
				// scaled from the previous size to the new one.
				Size oldSize = new Size((int)base.Width.Value, (int)base.Height.Value);

				base.Width = value; 
				Size newSize;

				// allowAutoSizeToOccur is false while OnInit applies default sizes, so those
				// defaults never rescale chart objects. HasBeenInitialized stays false until
				// OnInit has run.
				if ((allowAutoSizeToOccur) && (HasBeenInitialized) &&  (AutoSizeChartObjects == true))
					{
					// A Height of 0 means the other dimension is not known yet. Resizing waits
					// until both are positive.
					if (Height.Value > 0)
						{
						newSize = new Size((int)base.Width.Value, (int)base.Height.Value);

						if (theChart != null)
						{
						theChart.ResizeAndRepositionChartObjects(oldSize, newSize) ;							
						}

						// Marks the designer dirty so the rescaled chart objects get persisted.
						if (controlDesigner != null)
						{
						this.controlDesigner.IsDirty = true;
						}

						}
					}
				else if ((allowAutoSizeToOccur) && (HasBeenInitialized))
					{						
					// Without AutoSizeChartObjects, only the chart's overall size follows the
					// control; the objects inside keep their positions.
					if ((Height.Value > 0) && (theChart != null))
						theChart.Size = new System.Drawing.Size((int)base.Width.Value, (int)base.Height.Value);

					}
				
				}// set

		}
		
		/// <summary>
		///	<para>
		///	Gets or sets the height property for the <see cref=' VBChartWeb'/> control.
		///	</para>
		/// </summary>
		/// <returns>
		///	<para> A <see cref=' System.Web.UI.WebControls.Unit'/> that represents value of the Height property of th
		///e control.</para>
		/// </returns>
		public override Unit Height
		{
			get{ return base.Height; }
			set
			{ 
				// The size is captured before base.Height changes, so the chart objects can be
				// scaled from the previous size to the new one.
				Size oldSize = new Size((int)base.Width.Value, (int)base.Height.Value);

				base.Height = value; 
				Size newSize;

				if ((allowAutoSizeToOccur) && (HasBeenInitialized) &&  (AutoSizeChartObjects == true))
				{
					// A Width of 0 means the other dimension is not known yet. Resizing waits
					// until both are positive.
					if (Width.Value > 0)
					{
						newSize = new Size((int)base.Width.Value, (int)base.Height.Value);

						if (theChart != null)
						{
							theChart.ResizeAndRepositionChartObjects(oldSize, newSize) ;							
						}

						if (controlDesigner != null)
						{
							this.controlDesigner.IsDirty = true;
						}
					}
				}
				else if ((allowAutoSizeToOccur) && (HasBeenInitialized))
				{						
					// Without AutoSizeChartObjects, only the chart's overall size follows the
					// control.
					if ((Width.Value > 0) && (theChart != null))
						theChart.Size = new System.Drawing.Size((int)base.Width.Value, (int)base.Height.Value);

				}
				
				
			}

		}

		//--------------------------------------------------------	
		// End of browsable overrides
		//--------------------------------------------------------	

		//--------------------------------------------------------	
		// Overridden Shadow properties
		//
		// The following are properties from the VBChart 
		// class that have to be shadowed in order to set 
		// properties
		//--------------------------------------------------------	
		internal bool propAutoSizeChartObjects = false;

        /// <summary>
		///	<para>
		///	Gets or sets whether to disable automatic anchoring.
		///	</para>
		/// </summary>	
		[Description("Set to false to turn off auto resizing of internal chart objects."), 
		Category("Chart"),
		DefaultValue(false),
		Browsable(false)]
		public bool AutoSizeChartObjects
		{ 		
			get{	return propAutoSizeChartObjects; }
			set{ 
				// The same flag is copied into the chart's disableAnchoring, so the two always
				// hold the same value.
				propAutoSizeChartObjects = value; 
				if (theChart != null)
					theChart.disableAnchoring = value; 
			}
		}

        internal ImageFormat propImageFormat = ImageFormat.Png;

        /// <summary>
        ///	<para>
        ///	Gets or sets the image format for the image to be generated via this class.
        ///	</para>
        /// </summary>	
        [Category("Image Files"),
        Browsable(true)]
        public ImageFormat ImageFormat
        {
            get { return propImageFormat; }
            set { propImageFormat = value; }
        }

            //--------------------------------------------------
    // CHART PROPERTY                                    
    //--------------------------------------------------

    internal Chart theChart = new Chart();                  
                                                          
    /// <summary>
		///	<para>
    ///	Gets or sets various chart properties.
    ///	</para>
		/// </summary>	
    [Category("Chart"), 
    Description("Expand to see all of the Graphic Server Chart options"), 
    DesignerSerializationVisibility(DesignerSerializationVisibility.Content), 
    Editor(typeof(PropertyGridUITypeEditor), typeof(System.Drawing.Design.UITypeEditor)), 
    NotifyParentProperty(true),
    PersistenceMode(PersistenceMode.InnerProperty),
    TypeConverter(typeof(PropertyGridTypeConverter)),
    Browsable(true)
    ]
    public Chart Chart
    {
        get
        {
            return theChart;
        }
    }
    
        internal bool propLogDeletedFiles = false;
/// <summary>
		///	<para>
/// Gets or sets whether to log the names of deleted files.
        ///	</para>
		/// </summary>
[Category("Image Files"), Description("Set to true to log the names of all deleted files."), 
DefaultValue(false), 
Browsable(true)]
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
            private RunTimeImagesFolderLocation propRunTimeImagesFolderLocation = SolvoTro.IxsaVex.Charting.RunTimeImagesFolderLocation.UnderDefaultWebSite; 
/// <summary>
		///	<para>
/// Gets or sets the location of the directory where the image files will be created at run-time.
            ///	</para>
		/// </summary>
[
Category("Image Files"), 
Description("Defines where the RunTime Images Folder is located"), 
DefaultValue(RunTimeImagesFolderLocation.UnderDefaultWebSite), 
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
            private string propRunTimeDir = ""; 
/// <summary>
		///	<para>
/// Gets or sets the run-time directory offset.  Only valid when the RunTimeImagesFolderLocation is not UserDefined.
            ///	</para>
		/// </summary>
[
Category("Image Files"), 
Description("Defines the name of the Run Time Directory when RunTimeImagesFolderLocation is UnderDefaultWebSite or UnderWebApplication"), 
DefaultValue(""), 
Browsable(true)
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
            /// <summary>
            /// These are the values actually used for clean-up. They start at 20 files and 30
            /// minutes and are passed by reference to ConstructImageFileName along with the -1
            /// defaults of FilesToDelete and MinutesOld. OnUnload reads these active values, not
            /// the public properties.
            /// </summary>
            internal int activeFilesToDelete = 20; 
            private int propFilesToDelete = -1;
            
    /// <summary>
		///	<para>
	/// Gets or sets the maximum number of run-time image files to delete on clean-up when the control unloads.
	///	</para>
		/// </summary>
	[Description("Defines the number of run-time files to delete."), Category("Image Files"), DefaultValue(-1), Browsable(true)]
	public int FilesToDelete
	{
		get {return propFilesToDelete;}
		set {propFilesToDelete = value;}
	}

internal int activeMinutesOld = 30; 
            private int propMinutesOld = -1;
            
    /// <summary>
		///	<para>
	/// Gets or sets the minimum number of minutes the old file must sit before deleting.  This is another consideration of VBChartWeb run-time code.  The MinutesOld property will make sure the files are only deleted if they sit around for at least this length of time.
	///	</para>
		/// </summary>
	[Description("Defines the amount of time to wait before deleting run-time files."), Category("Image Files"), DefaultValue(-1), Browsable(true)]
		public int MinutesOld
	{
		get { return propMinutesOld;  }
		set { propMinutesOld = value;	}
	}

        internal bool propDeleteASPNetTempFiles = true; 
/// <summary>
		///	<para>
        ///	Gets or sets whether to delete files in the ASP NET temporary files folder.
        ///	</para>
		/// </summary>
[Description("Set to true to delete files in the ASPNET Temporary Files folder."), Category("Image Files"), DefaultValue(true), Browsable(true)]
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
            internal DeleteASPNetTempFileMode propDeleteASPNetTempFileMode = SolvoTro.IxsaVex.Charting.DeleteASPNetTempFileMode.OnlyWebControlFiles; 
            
    /// <summary>
		///	<para>
        ///	Gets or sets whether to delete all temporary ASP NET files, or just files created by the web control.
        ///	</para>
		/// </summary>
	[Category("Image Files"), 
	Browsable(true),
	DefaultValue(DeleteASPNetTempFileMode.OnlyWebControlFiles),
	Description("Sets whether to delete all files or just the ones created by the web control.")]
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
            internal bool propInDesignTime = false; 
            
    /// <summary>
		///	<para>
        ///	<b>Internal use only</b>
        ///	</para>
		/// </summary>
	[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
public bool InDesignTime
{
    get
    {
        return propInDesignTime;
    }
    set
    {
        propInDesignTime = value;
        // Auto-invalidation follows design-time mode. Annotation coupling is enabled here, and the
        // constructor switches it off otherwise.
        if (theChart != null)
                this.Chart.AutoInvalidate = propInDesignTime;

        if ((propInDesignTime == true) && (theChart != null))
                this.theChart.EnableAnnotationCoupling();
    }
}

	/// <summary>
	///	<para>
        ///	The filename that will be used on the img tag to view this image.
        ///	</para>
	/// </summary>
	[Browsable(false),	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    public string RuntimeImageFileName
    {
        get
        {
            return propRuntimeImageFileName;
        }
    }

	private string runTimeImageDir = "";
	private string designTimeImageDir = "";
            private string propRuntimeImageFileName = ""; 
            private string imageFilename = ""; 
            private string uniqueFilename = ""; 
            private ImageFileMode propImageFileMode = SolvoTro.IxsaVex.Charting.ImageFileMode.WriteToDisk;
            
    /// <summary>
		///	<para>
        ///	Gets or sets the method to use when creating the image file.
        ///	</para>
	///<para>This property is one of the most important properties for this
        ///	control.  It defines how you would like the image to be generated.  This
        /// control will create either Gif files, Jpg files, or Png files.</para>
        ///	<para><see cref="SolvoTro.IxsaVex.Charting.ImageFileMode">WriteToDisk</see> 
        ///	will create the file on disk where the web server resides.  The
        ///	location of the image file is defined by <see cref='RunTimeImagesFolderLocation'/>.
	/// </para>
		/// </summary>
	[DefaultValue(ImageFileMode.WriteToDisk), 
	Category("Image Files"), 
	Description("Determines how the image file will get created."), 
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), 
	Browsable(true)]
	public ImageFileMode ImageFileMode
	{
		get { return propImageFileMode; }
		set { propImageFileMode = value;	}
	}
		
            private string propImageHardDiskFolder = string.Empty; 
		
            /// <summary>
		///	<para>
            ///	Gets or sets a explicit hard disk image folder for image files.
            ///	</para>
	///<para>
            ///	This should only be used if you are setting the RunTimeImagesFolderLocation property to UserDefined.
            /// </para>
		/// </summary>
	[DefaultValue(""), 
	Category("Image Files"), 
	Description("Sets physical image folder when RunTimeImagesFolderLocation is UserDefined"), 
	DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), 
	Browsable(true)]
	public string ImageHardDiskFolder
	{
		get { return propImageHardDiskFolder; }
		set { propImageHardDiskFolder = value; }
	}

	/// <summary>
	///	<para>
        ///	Gets the unique name generated for the image file at render time.
        ///	</para>
	/// </summary>
	[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
	public string UniqueFilename
	{
		get { return uniqueFilename; }
	}

	private string designTimeFileName = "dsgtime.img";

	[DefaultValue(false), 
	Browsable(true),
	Category("Chart"), 
	Description("Set to true to use AnimatedGif as image displayed in web browser.")
	]
	public bool AnimatedGifEnabled
	{
		get { return propAnimatedGifEnabled; }
		set { propAnimatedGifEnabled = value; }
	}
		
    /// <summary>
		///	<para>
	/// <b>Internal use only</b>
	///	</para>
		/// </summary>
[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
public string ImageFilename
{
    get
    {
        return imageFilename;
    }
}
        
        private string propImageVirtualDirectory = string.Empty;

    /// <summary>
		///	<para>
        ///	Gets or sets a explicit virtual offset for image files.
        ///	</para>
	///<para>This should only be used if you are setting the RunTimeImagesFolderLocation property to UserDefined.  This property can be used to 'fake out' a different state of the control and then go get the file name through the <see cref='RuntimeImageFileName'/> property</para>
		/// </summary>
[DefaultValue(""), 
Category("Image Files"), 
Browsable(true), 
DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), 
Description("Sets virtual image folder when RunTimeImagesFolderLocation is UserDefined")]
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

            internal bool propAnimatedGifEnabled = false; 
		
		
		//--------------------------------------------------------	
		// End of Overridden Shadow properties
		//--------------------------------------------------------	
		
		private GSTLicense license = null;
		private IContainer components = null;
		internal System.Web.UI.Design.ControlDesigner controlDesigner = null;
		internal Boolean HasBeenInitialized = false;
		internal Boolean allowAutoSizeToOccur = true;
		private string tempFilePrefix = "GSImg"; 
		private string deleteLogFileName = "IxsaVexDeletedFiles.log"; 
		private Boolean firstTimeChartCreation = false;  // used to  launch wizard

		public VBChartWeb() : base(HtmlTextWriterTag.Img)
		{
			try
			{
				// If licence validation throws, theChart is set to null. Every later use checks
				// for null, and ExportChart then draws a notice instead of the chart.
				license = (GSTLicense)System.ComponentModel.LicenseManager.Validate(typeof(VBChartWeb), this); 

			}
			catch
			{
				theChart = null;
			}
			

			// annotation coupling makes every annotation invalidate
			// the chart; it is only turned on at design time
			// (see InDesignTime).
			if (theChart != null)
				theChart.DisableAnnotationCoupling();

			// The design-time image folder is resolved once, when the control is constructed.
			WebControlHelper.GetDesignTimeDirectory(ref designTimeImageDir);
		} // constructor

		public override void Dispose()
		{
			if (components != null)
				components.Dispose();

			if (license != null)
			{
				license.Dispose();
				license = null;
			}

			base.Dispose();
		}

		private void ExportChart(Int32 iWidth, Int32 iHeight)
		{
			Bitmap bFile = null;
			Graphics myGraphics = null;
			try
			{
				// A Bitmap cannot be created with a zero or negative size, so an unsized control
				// produces no image at all.
				if ((iWidth <= 0) || (iHeight <= 0))
					return;

				bFile = new Bitmap(iWidth, iHeight); 
				myGraphics = Graphics.FromImage(bFile);

				if (theChart != null)
				{
					theChart.Size = new Size(iWidth, iHeight);
					PaintEventArgs pe = new PaintEventArgs(myGraphics, new Rectangle(0, 0, iWidth, iHeight));
					theChart.Paint(pe, true);
				}
				else
				{
					Font fNull = new Font("Ariel", 12);
					SolidBrush brNull = new SolidBrush(Color.Red);
					PointF pNull = new PointF(0,0);

					PaintEventArgs pe = new PaintEventArgs(myGraphics, new Rectangle(0, 0, iWidth, iHeight));
					pe.Graphics.DrawString("Unlicensed copy of \nIxsaVexWebChart!", fNull, brNull, pNull);

				}
				
				// In ByteStream mode at design time there is no page response to stream into, so
				// the image is written to disk as in WriteToDisk mode.
				switch (ImageFileMode)
				{

					case (ImageFileMode.WriteToDisk):
						WebControlHelper.SaveBitmapToDisk(bFile, this.Context, imageFilename, ImageFormat, RunTimeImagesFolderLocation, runTimeImageDir);
						break;

					case (ImageFileMode.ByteStream):
						if (InDesignTime == true)
						{
						WebControlHelper.SaveBitmapToDisk(bFile, this.Context, imageFilename, ImageFormat, RunTimeImagesFolderLocation, runTimeImageDir);
						}
						else
						{
							// SaveBitmapToStream ends the response, so nothing after this call
							// runs for this request.
							SaveBitmapToStream(bFile);
						} //if
						break;				
				}		
		
			}
			catch(System.Exception)
			{
				// errors, including the thread abort raised by Response.End, are ignored
			}
			finally
			{
				if (myGraphics != null)
					myGraphics.Dispose();
				if (bFile != null)
					bFile.Dispose();
			}
		}

		private void SaveBitmapToStream(Bitmap objBitmap)
		{
			// The response is cleared so that no page markup is mixed into the image bytes. The
			// content type and header are chosen from the image format. Response.End stops the
			// rest of the page, and the exception it raises is swallowed by ExportChart.
			HttpResponse r = Page.Response;
			ImageFormat imgFormat = ImageFormat;
			r.Clear();
			r.ClearContent();
			r.ClearHeaders();
			r.ContentType = WebControlHelper.BitmapToStream_ContentType(imgFormat);
			r.AddHeader (WebControlHelper.BitmapToStream_AddHeader1(), WebControlHelper.BitmapToStream_AddHeader2(imgFormat, "GraphImage"));
			WebControlHelper.BitmapToStream(objBitmap, imgFormat).WriteTo(r.OutputStream);															
			r.Flush ();
			r.End();
		}

        /// <summary>
		///	<para>
        ///	<b>Internal use only</b>
        ///	</para>
		/// </summary>
protected override void AddAttributesToRender(HtmlTextWriter output)
{
    try
    {
        // Animated GIF output is always written in GIF format, whatever ImageFormat is set to, and
        // it skips ExportChart and the image map.
        if ((AnimatedGifEnabled == true) && (InDesignTime == false))
        {

            WebControlHelper.ConstructImageFileName(ref runTimeImageDir, RunTimeDir, this.Context, RunTimeImagesFolderLocation, ImageHardDiskFolder, ref activeFilesToDelete, FilesToDelete, ref activeMinutesOld, MinutesOld, ref imageFilename, ref uniqueFilename, ImageFormat.Gif, InDesignTime, designTimeImageDir, designTimeFileName, tempFilePrefix);
            string strImageFile = WebControlHelper.CreateFullPathFileName(this.Context, imageFilename, RunTimeImagesFolderLocation, runTimeImageDir);
            this.Chart.AnimatedGif.ExportAnimatedGif(strImageFile);

            string fileToUse = WebControlHelper.GetRelativeFilePath(this.Context, RunTimeImagesFolderLocation, ImageVirtualDirectory);
            fileToUse += imageFilename;
            // Backslashes from the path are turned into forward slashes so the value works as a
            // URL in the src attribute.
            fileToUse = fileToUse.Replace("\\", "/");

            this.propRuntimeImageFileName = fileToUse;
            output.AddAttribute(HtmlTextWriterAttribute.Src, fileToUse, false);
        }
        else
        {
            String mapName = ""; 
            

            // At design time the image is always written to disk, even in ByteStream mode, so the
            // designer has a file to show.
            if ((ImageFileMode == ImageFileMode.WriteToDisk) || (InDesignTime == true))
            {

                WebControlHelper.ConstructImageFileName(ref runTimeImageDir, RunTimeDir, this.Context, RunTimeImagesFolderLocation, ImageHardDiskFolder, ref activeFilesToDelete, FilesToDelete, ref activeMinutesOld, MinutesOld, ref imageFilename, ref uniqueFilename, ImageFormat, InDesignTime, designTimeImageDir, designTimeFileName, tempFilePrefix);

                this.ExportChart((int)(Width.Value), (int)(Height.Value));

                string fileToUse = "";
                // At design time the src is the file name as constructed, without the virtual
                // folder that is added at run time.
                if (InDesignTime == true)
                {
                    fileToUse = imageFilename;
                }
                else
                {
                    fileToUse = WebControlHelper.GetRelativeFilePath(this.Context, RunTimeImagesFolderLocation, ImageVirtualDirectory);
                    fileToUse += imageFilename;

                    fileToUse = fileToUse.Replace("\\", "/");
                }
                this.propRuntimeImageFileName = fileToUse;
                
                output.AddAttribute(HtmlTextWriterAttribute.Src, fileToUse, false);

						// Each chart gets a map name based on its unique file name, so several
						// charts on one page don't share an image map.
						if (uniqueFilename == null)
							mapName = "chartmap";
						else
							mapName = uniqueFilename + "_map";

            }
            else
            {
                // In ByteStream mode the src points back to this same page, with the control's ID
                // added to the query string. On that second request ByteStream_PreRender streams
                // the image. For example, a URL ending "p.aspx" becomes
                // "p.aspx?IxsaVexWebChartID=Chart1", and one ending "p.aspx?a=1" becomes
                // "p.aspx?a=1&IxsaVexWebChartID=Chart1".
                string strNewUrl = Page.Request.Url.AbsoluteUri + (Page.Request.Url.AbsoluteUri.IndexOf("?") > -1 ? "&" : "?") + "IxsaVexWebChartID=" + this.ID;

                output.AddAttribute(HtmlTextWriterAttribute.Src, strNewUrl, false);
                mapName = strNewUrl + "_map";

            } // if

            output.AddAttribute("BORDER", "0", false);
            output.AddAttribute("USEMAP", "#" + mapName, false);

            // we simply detect whether theChart is initialized.  If it is not initialized
            // we won't write the HTML for the chart image.
            if ((theChart != null) && (InDesignTime == false))
            {
                theChart.RenderImageMap(output, mapName);                
                
            }
            
        }
    }
    catch(System.Exception)
    {
    }

    // This runs even if building the image failed, so the base control's own attributes are still
    // written.
    base.AddAttributesToRender(output);
} // AddAttributesToRender


        /// <summary>
		///	<para>
        ///	<b>Internal use only</b>
        ///	</para>
		/// </summary>
protected override void Render(HtmlTextWriter output)
{
    base.Render (output);
} // Render


        /// <summary>
		///	<para>
        ///	<b>Internal use only</b>
        ///	</para>
		/// </summary>
protected override void OnInit(EventArgs e)
{

    // At design time the chart is kept only when the environment reports a VB.NET project.
    // Otherwise it is dropped and initialisation stops here.
    if (InDesignTime == true)
    {
        try
        {
            Boolean usingVB = DTEEnvironment.UsingVBNet();
            if (usingVB == false)
            {
                this.theChart = null;
                return;
            }
        }
        catch(System.Exception)
        {
        }
    } // if


    if (this.Chart != null)
    {
        // Auto-sizing is suspended while the default sizes below are applied, and it is turned
        // back on at the end of OnInit.
        allowAutoSizeToOccur = false;

   HasBeenInitialized = true;


        // An unset control size takes the chart's 600 x 400 default size, one dimension at a time.
        if (Width.Value == 0)
            if (this.Chart.Size.Width == 600)
            {
                this.Width = new Unit(600);
            }    
    
        if (Height.Value == 0)
            if (this.Chart.Size.Height == 400)
            {
                this.Height = new Unit(400);
            }

        if (theChart != null)
        {
            // When both dimensions are unset, this is a new control. It is given 600 x 400, its
            // chart objects are fitted to that size and the starter chart is built. The designer
            // is then marked dirty so this setup is saved.
            if ((Width.Value == 0) && (Height.Value == 0))
                {
                    this.Width = new Unit(600);
                    this.Height = new Unit(400);
                    this.theChart.BestFitControlsInChart(new Size((int)this.Width.Value, (int)this.Height.Value));
                    this.FirstTimeChartInit();

                    if (this.controlDesigner != null)
                        this.controlDesigner.IsDirty = true;
                }
            else if (theChart.Size.Width == -1)
            {
                if (theChart.Size.Height == -1)
                    this.FirstTimeChartInit();
            }
        }

        // The PreRender handler is attached here, before base.OnInit, so ByteStream requests get
        // served.
        this.InitializeComponent();    

        base.OnInit(e);

        // Custom data is loaded after base.OnInit and overrides the series data set up above.
        this.LoadCustomDataSeries();

        allowAutoSizeToOccur = true;
    }

} // OnInit

#endregion

	private void InitializeComponent()
	{
		this.PreRender += new EventHandler(this.ByteStream_PreRender);
	}

#region FirstTimeInit methods

	// If the chart is brand-new, always launch the wizard. unless they have unchecked this option
	internal Boolean CheckForFirstTimeChartStartup()
	{
		Boolean UserDidFirstTimeWizard = false;

		// firstTimeChartCreation is cleared at once, so the wizard can launch at most once for
		// each call to FirstTimeChartInit.
		if ((propInDesignTime == true) && (firstTimeChartCreation == true))
			{
			firstTimeChartCreation = false;

			// The AutoRun setting is read from the current user's registry hive. If the key is
			// missing or its value cannot be parsed, autoRun stays true and the wizard launches.
			RegistryKey hklm = Registry.CurrentUser;
			RegistryKey wizKey;
			Boolean autoRun = true;
			try
			{
			wizKey = hklm.OpenSubKey(GlobalConstants.RegistryHKLMProductName + "ChartWizard\\");
			if(wizKey != null)
				autoRun = bool.Parse(wizKey.GetValue("AutoRun").ToString().ToLower());
			}
			catch
			{
			// intentionally left blank
			}

			try
			{
				if (autoRun == true)
				{
				SolvoTro.IxsaVex.Designer.VBChartWizard myWizard = new SolvoTro.IxsaVex.Designer.VBChartWizard(this.Chart);
				myWizard.DefaultLoad = true;
				// This returns true only when the user confirms the wizard with OK.
				if (DialogResult.OK == myWizard.ShowDialog())
					UserDidFirstTimeWizard = true;
				}
			}
			catch (FileNotFoundException)
			{
				// a wizard assembly could not be loaded (version mismatch)
			}
			catch (Exception)
			{
			// intentionally left blank
			}
			} 

		return UserDidFirstTimeWizard;
	}

	internal void FirstTimeChartInit()
	{
		if (theChart == null)
			return;// exit sub

		// The two starter series are added only when there is no custom data, because
		// LoadCustomDataSeries fills the series from that data instead.
		if (theChart.CustomDataList.Count <= 0)
			{
			theChart.AddSeries();
			theChart.AddSeries();

			theChart.GetSeriesDrawing(0).SeriesName = "Series 1";
			theChart.GetSeriesDrawing(1).SeriesName = "Series 2";
			}
		
		// legend
		theChart.Legend.Border.BorderType = BorderType.Simple;
		theChart.Grid.Anchor = GSAnchorStyles.BottomLeftTopRight;			
		theChart.Legend.Anchor = GSAnchorStyles.BottomTopRight;
		theChart.ChartTitle.Anchor = GSAnchorStyles.LeftTopRight;
		theChart.ChartTitle.TextFormat.HorizontalAlignment = StringAlignment.Center;
		theChart.ChartTitle.TextFormat.VerticalAlignment = StringAlignment.Center;
		
		// axes
		theChart.Grid.AxisY.MajorTickCount = 5;
		theChart.Grid.AxisY.LabelFormatMask = "#0.";
		theChart.Grid.AxisX.majorTickInterval = 1;
		theChart.Grid.Axis3DX.majorTickInterval = 1;
		theChart.Grid.Axis3DY.MajorTickCount = 5;
		theChart.Grid.Axis3DY.LabelFormatMask = "#0.";
		
		// 3d cage options
		theChart.Grid.Cage.Outline.Color = Color.FromArgb(0xE4, 0xE4, 0xE4);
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

		// The chart is recalculated after all the defaults are set. The flag set next lets
		// CheckForFirstTimeChartStartup launch the wizard.
		theChart.ReconcileDataAndRecalc();
		firstTimeChartCreation = true;
	
	} // FirstTimeChartInit
#endregion

	
	private void ByteStream_PreRender(object sender, System.EventArgs e)
	{
		if ((this.ImageFileMode == ImageFileMode.ByteStream) && 
            (Page.Request.QueryString["IxsaVexWebChartID"] != null))
		{
			string strChartID = Page.Request.QueryString["IxsaVexWebChartID"];
			// With several charts on one page, only the control whose ID matches the query string
			// streams its image.
			if (strChartID != this.ID)
				return;

			this.ExportChart((int)(Width.Value), (int)(Height.Value));
		}
	}


/// <summary>
		///	<para>
/// <b>Internal use only</b>
        ///	</para>
		/// </summary>
protected override void RenderContents(HtmlTextWriter output)
{
    base.RenderContents(output);        
}

        /// <summary>
		///	<para>
///	Forces the destination HTML to be reconstructed with current
/// chart contents.
        ///	</para>
		/// </summary>
public void RegenDesignTimeHtml()
{
    if ((InDesignTime == true) && (this.controlDesigner != null))
        this.controlDesigner.UpdateDesignTimeHtml();
}

        /// <summary>
		///	<para>
///	<b>Internal use only</b>
        ///	</para>
		/// </summary>
protected override void OnUnload(EventArgs e)
{
    // The clean-up uses the active file-count and age values worked out while the file name was
    // constructed.
    WebControlHelper.OnUnload(RunTimeImagesFolderLocation, this.Context, runTimeImageDir, tempFilePrefix, 
     propLogDeletedFiles, deleteLogFileName, activeMinutesOld, activeFilesToDelete, InDesignTime, 
                                        ImageFileMode, propDeleteASPNetTempFiles, propDeleteASPNetTempFileMode);

    base.OnUnload(e);
}

        /// <summary>
		///	<para>
///	Saves chart properties into View State using the named
/// state without ignore flags.
        ///	</para>
		/// </summary>
public void SaveToViewState(String name, TemplateFlags flags)
{
    if (theChart != null)
    {
        MemoryStream ms = new MemoryStream();
        theChart.WriteChartProperties(ms, flags);

        // The chart properties are stored in view state as Base64 text, which keeps every byte
        // written and no more, and LoadFromViewState reverses this.
        byte[] buffer;
        buffer = ms.ToArray();
        String output = Convert.ToBase64String(buffer);
        ViewState[name] = output; 
    }
}
        /// <summary>
		///	<para>
///	Saves chart properties into View State  using the named
/// state.  Takes into account all chart properties.
        ///	</para>
		/// </summary>
public void SaveToViewState(String name)
{
    // With no ignore flags set, every chart property is saved.
    TemplateFlags flags = new TemplateFlags();
    flags.SetAllIgnoreFlags(false);
    this.SaveToViewState(name, flags);
} // SaveToViewState

        /// <summary>
		///	<para>
///	Loads chart properties from View State using the named
/// state or template and ignoring certain values.
        ///	</para>
		/// </summary>
public void LoadFromViewState(String name, TemplateFlags flags)
{
    if (theChart != null)
    {
        String str = (String)ViewState[name];
        if ((str != null) && (str.Length > 0))
        {
            byte[] buffer;
            buffer = Convert.FromBase64String(str);
            
            MemoryStream ms = new MemoryStream();
            ms.Write(buffer, 0, buffer.Length);

            theChart.ReadChartProperties(ms, flags);

        } // if
    } // if        
} // LoadFromViewState


        /// <summary>
		///	<para>
///	Loads chart properties from View State using the named
/// state or template.
        ///	</para>
		/// </summary>
public void LoadFromViewState(String name)
{
    // With no ignore flags set, every chart property is loaded.
    TemplateFlags flags = new TemplateFlags();
    flags.SetAllIgnoreFlags(false);
    this.LoadFromViewState(name, flags);
}


		/// <summary>
		///	<para> Adds the chart's custom data lists as series and
		/// as X axis labels.
		///	</para>
		/// </summary>
		private void LoadCustomDataSeries()
		{
			if (theChart.CustomDataList.Count > 0)
			{			
				// Custom data list i replaces series i. Each entry j becomes the Y value at index
				// j.
				for (int i = 0; i < theChart.CustomDataList.Count; i++)
				{
					CustomData myData = (CustomData)theChart.CustomDataList[i];
					SolvoTro.IxsaVex.SeriesData.Series mySeries = new SolvoTro.IxsaVex.SeriesData.Series();

					for (int j = 0; j < myData.Count; j++)
					{
						mySeries.SetValue(SeriesComponent.Y, j, myData.GetCustomData(j));
					} // for j

					// The series list is extended one entry at a time, so index i exists before
					// ReplaceSeries is called.
					if (i >= theChart.SeriesDrawingList.Count)
						theChart.AddSeries();

					theChart.ReplaceSeries(i, mySeries);				
				} // for i

			}            
			
			if (theChart.CustomXLabelList.Count > 0)
			{
				SolvoTro.IxsaVex.SeriesData.Series tempXSeries = new SolvoTro.IxsaVex.SeriesData.Series();

				for (int i = 0; i < theChart.CustomXLabelList.Count; i++)
				{
					tempXSeries.SetValue(SeriesComponent.Label, i, theChart.CustomXLabelList.GetCustomData(i));
				} // for

				// One label series is shared by the X, 3D X, radar, funnel and pie axes, so they
				// all show the same labels.
				theChart.Grid.AxisX.LabelSeries = tempXSeries;
				theChart.Grid.Axis3DX.LabelSeries = tempXSeries;
				theChart.Grid.AxisRadar.LabelSeries = tempXSeries;
				theChart.Grid.AxisFunnel.LabelSeries = tempXSeries;
				theChart.Grid.AxisPie.LabelSeries = tempXSeries;

			}

			// The chart is recalculated even when there is no custom data.
			theChart.ReconcileDataAndRecalc();

		}// LoadCustomDataSeries	




	} // VBChartWeb

} // namespace SolvoTro.IxsaVex.Charting

using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web;
using System.Drawing.Imaging;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.Widgets;
using System.IO;
using System.Windows.Forms;
using System.Drawing;
using System.Collections;
using System.Reflection;
using System.ComponentModel.Design.Serialization;
using System.Globalization;
using System.Drawing.Design;

#pragma warning disable CS1591

namespace SolvoTro.IxsaVex.Widgets
{
    /// <summary>
    /// Summary description for LiveWebWidget
    /// </summary>
    [ToolboxData("<{0}:LiveVBWidget runat=server></{0}:LiveVBWidget>"),
     ToolboxBitmap(typeof(VBChartWin),"LiveIxsaVexWebWidget.bmp")]
    [LicenseProvider(typeof(GSTLicenseProvider))]
    [DefaultProperty("Text")]
    [Designer(typeof(SolvoTro.IxsaVex.Widgets.LiveWebWidgetControlDesigner))]
    [ControlBuilder(typeof(LiveWebWidgetControlBuilder))]  
    public class LiveVBWidget: Dart.PowerWEB.LiveControls.LiveImage
    {
        private string tempFilePrefix = "GSImg"; 
        private string deleteLogFileName = "IxsaVexDeletedFiles.log";
        
        internal System.Drawing.Imaging.ImageFormat propImageFormat = System.Drawing.Imaging.ImageFormat.Png;

        internal Widget theWidget = new Widget();
        internal bool propLogDeletedFiles = false;
        private RunTimeImagesFolderLocation propRunTimeImagesFolderLocation = RunTimeImagesFolderLocation.UnderDefaultWebSite;
        private string propRunTimeDir = "";
        private int propFilesToDelete = -1;
        private int propMinutesOld = -1;
        internal bool propDeleteASPNetTempFiles = true;
        internal DeleteASPNetTempFileMode propDeleteASPNetTempFileMode = DeleteASPNetTempFileMode.OnlyWebControlFiles;
        internal bool propInDesignTime = false;
        private string propRuntimeImageFileName = "";
        private ImageFileMode propImageFileMode =  ImageFileMode.WriteToDisk;
        private string propImageHardDiskFolder = String.Empty;
        private string propImageVirtualDirectory = String.Empty;
        internal string propImageUrl = String.Empty;

        internal GSTLicense license = null;
        private string runTimeImageDir = "";
        private string designTimeImageDir = "";
        private string imageFilename = "";
        private string uniqueFilename = "";
        private string designTimeFileName = "dsgtimeWidget.img";
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        internal System.Web.UI.Design.ControlDesigner controlDesigner = null;
        internal bool HasBeenInitialized = false;
        internal int activeFilesToDelete = 20;
        internal int activeMinutesOld = 30;
        internal bool allowAutoSizeToOccur = true;

        /// <summary>
        /// Default Constructor
        /// </summary>
        public LiveVBWidget():base("YOUR-LIVECONTROLS-LICENSE-KEY")
        {
            try
            {
                license = (GSTLicense)System.ComponentModel.LicenseManager.Validate(typeof(VBWidgetWeb), this);
            }
            catch
            {
                this.theWidget = null;
            }
             WebControlHelper.GetDesignTimeDirectory(ref this.designTimeImageDir);            
        }

        /// <summary>
        /// Destructor
        /// </summary>
        ~LiveVBWidget()
        {
            if(InDesignTime)
            {
                string[] myDir = System.IO.Directory.GetFiles(designTimeImageDir);
                foreach( string aFile in myDir )
                {
                    try
                    {
                        File.Delete(aFile);
                    }
                    catch(Exception)
                    {
                    }
                }
            }
        }

        /// <summary>
        /// Dispose - Clean up any resources being used.
        /// </summary>
        public override void Dispose()
        {
            if (components != null)
            {
                components.Dispose();
            }
            if (license!=null)
            {
                license.Dispose();
                license = null;
            }
			
            base.Dispose();
        }


        public override Unit Width
        {
            get 
            {
                return base.Width; 
            }
            set 
            { 
                base.Width = value; 
                
                if( allowAutoSizeToOccur && HasBeenInitialized )
                {
                    if( Height.Value > 0 )
                    {
                        if( controlDesigner != null )
                        {
                            controlDesigner.IsDirty = true;
                        }
                    }
                }
            }
        }


        public override Unit Height
        {
            get 
            {
                return base.Height; 
            }
            set 
            { 
                base.Height = value; 
                
                if( allowAutoSizeToOccur && HasBeenInitialized )
                {
                    if( Width.Value > 0 )
                    {
                        if( controlDesigner != null )
                        {
                            controlDesigner.IsDirty = true;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Sets the output graphics file format.  Defaults to PNG format.
        /// </summary>
        [Browsable(true),
        Category("Image Files")]
        public ImageFormat ImageFormat
        {
            get
            {
                return this.propImageFormat;
            }
            set
            {
                this.propImageFormat = value;
            }
        }


        /// <summary>
        /// Property for a Widget object.
        /// </summary>
        [Browsable(true),
        Category("Widget"),
        Description("Expand to see all of the Chartwell Widget options"),
        Editor(typeof(PropertyGridUITypeEditor), typeof(UITypeEditor)),
        TypeConverter(typeof(PropertyGridTypeConverter)),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
        NotifyParentProperty(true)]
        [PersistenceMode(PersistenceMode.InnerProperty)]
        public Widget Widget
        {
            get
            {
                return theWidget;
            }
        } 

        /// <summary>
        /// Set this to true to log the name and datetime of all deleted files. If this 
        /// is false, no log file will be written. The log file is written
        /// when the IxsaVexDLL2 Diagnostics instance is closed - normally when
        /// your application is shut down. <BR>
        /// The log file will be created in the directory returned by this Property
        /// Diagnostics.LogFileDir. <BR> (The DotNet runtime will be allowed access to this directory.)
        /// @field
        /// </summary>
        [Browsable(true),
        Category("Image Files"),	
        DefaultValue(false),
        Description("Set to true to log the names of all deleted files.")]
        public bool LogDeletedFiles
        {
            get
            {
                return this.propLogDeletedFiles;
            }
            set
            {
                this.propLogDeletedFiles = value;
            }
        }

        /// <summary>
        /// 
        /// Enum RunTimeImagesFolderLocation <BR>
        /// { <BR> 
        /// &nbsp;&nbsp;&nbsp;&nbsp; RightUnderWebSite, <BR> 
        /// &nbsp;&nbsp;&nbsp;&nbsp; BelowRightUnderWebSite, <BR> 
        /// &nbsp;&nbsp;&nbsp;&nbsp; UnderDefaultWebSite, <BR> 
        /// &nbsp;&nbsp;&nbsp;&nbsp; BelowUnderDefaultWebSite, <BR>  
        /// &nbsp;&nbsp;&nbsp;&nbsp; UnderTempDir, <BR> 
        /// &nbsp;&nbsp;&nbsp;&nbsp; BelowTempDir <BR> 
        /// &nbsp;&nbsp;&nbsp;&nbsp; UserDefined <BR> 
        /// } <BR>
        /// 
        /// Identifies location of VBChartGif's RUNTIME image folder. This is
        /// folder where .NET puts the temporary image files it creates to
        /// show the Chart and Map on the Web Page.<BR></P>
        ///  
        /// When VBChartGif requests a temporary file name, the .NET runtime will
        /// return the fully qualified name by using the .TEMP directory.  <BR> <BR>
        /// 
        /// The choices are as follows:<BR>
        ///<OL> <LI> RightUnderWebSite: Create RUNTIME folder in the web site directory.</LI>
        ///      <LI>BelowRightUnderWebSite: Create RUNTIME folder below the web site directory.</LI>
        ///      <LI>UnderDefaultWebSite: Create RUNTIME folder in the default web site directory.</LI>
        ///      <LI>BelowUnderDefaultWebSite: Create RUNTIME folder below the default web site directory.</LI>
        ///      <LI>UnderTempDir: Create RUNTIME folder in the temp directory.</LI>
        ///      <LI>BelowTempDir: Create RUNTIME folder below the temp directory</LI>
        ///      <LI>UserDefined: Create RUNTIME folder the user specified directory</LI>
        ///      <LI>Current: Don't change anything.</LI>
        ///.</OL>
        ///
        /// This defaults to UnderDefaultWebSite.
        /// @field
        /// </summary>
        [Browsable(true),
        Category("Image Files"),	
        DefaultValue(RunTimeImagesFolderLocation.UnderDefaultWebSite),
        Description("Defines where the RunTime Images Folder is located")]		
        public RunTimeImagesFolderLocation RunTimeImagesFolderLocation
        {
            get
            {
                return this.propRunTimeImagesFolderLocation;
            }
            set
            {
                propRunTimeImagesFolderLocation = value;                
            }
        }

        
        /// <summary>
        /// When you set the RunTimeImagesFolderLocation to UnderDefaultWebSite, BelowUnderDefaultWebSite,
        /// UnderTempDir, or BelowTempDir then it is allowable for you to put the Image files in a specific
        /// directory (ie "weatherImages").
        /// 
        /// @field
        /// </summary>
        [Browsable(true),
        Category("Image Files"),	
        DefaultValue(""),
        Description("Defines the name of the Run Time Directory")]		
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
        /// FilesToDelete defines the number of Run-Time files to delete.  This is the number
        /// of newly created Run Time Images to delete in one pass.  By default 
        /// FilesToDelete is equal to 20.  This means that every 20th time this of
        /// web control is constructed then old Run Time Images will get deleted.  Please 
        /// notice that this number must be equal to MinutesOld otherwise
        /// run time images to old to delete will not get deleted.  
        /// @field
        /// </summary>
        [Browsable(true),
        Category("Image Files"),	
        DefaultValue(-1),
        Description("Defines the number of run-time files to delete.")]        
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

        /// <summary>
        /// MinutesOld defines the number of minutes to wait before deleting old Run-Time files.  By default 
        /// MinutesOld is equal to 30.  This means that....every 30th time this of
        /// web control is constructed then Run Time Images 30 minutes old will 
        /// get deleted.  Please 
        /// notice that this number must be equal to FilesToDelete otherwise
        /// run time images 30 minutes or older will not get deleted unless other
        /// individuals/proccess call the web control exactly 30 times within 30 
        /// minutes.
        /// @field
        /// </summary>
        [Browsable(true),
        Category("Image Files"),	
        DefaultValue(-1),
        Description("Defines the amount of time to wait before deleting run-time files.")]
        public int MinutesOld
        {
            get
            {
                return this.propMinutesOld;
            }
            set
            {
                propMinutesOld = value;
            }
        }

        /// <summary>
        /// Set this to true to delete files in the ASPNET Temporary Files folder.  If you set 
        /// this to true then all files in the ASPNET Temporary Files folder that were created 
        /// prior to the date the server was started will be deleted.  
        /// @field
        /// </summary>
        [Browsable(true),
        Category("Image Files"),	
        DefaultValue(true),
        Description("Set to true to delete files in the ASPNET Temporary Files folder.")]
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

        /// <summary>
        /// Sets whether to delete all files or just the ones created by the web control. 
        /// @field
        /// </summary>
        [Browsable(true),
        Category("Image Files"),	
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

        [Browsable(false),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool InDesignTime
        {
            get
            {
                return propInDesignTime;
            }
            set
            {
                propInDesignTime = value;
                if( theWidget != null )
                    Widget.AutoInvalidate = propInDesignTime;
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public string RuntimeImageFileName
        {
            get
            {
                return this.propRuntimeImageFileName;
            }
        }


        /// <summary>
        /// Determines how the image file will get created. 
        /// @field
        /// </summary>
        [Browsable(true),Category("Image Files"),	
        DefaultValue(ImageFileMode.WriteToDisk),
        Description("Determines how the image file will get created."),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        ReadOnly(true)]
        public ImageFileMode ImageFileMode
        {
            get
            {
                return this.propImageFileMode;
            }
        }

        /// <summary>
        /// Sets the Hard Disk location for where to write image files.  This is just
        /// the path.  Do not include a trailing "\" and do not include the 
        /// web site root folder name.  This property is only used if the 
        /// RunTimeImagesFolderLocation is set to UserDefined.
        /// Is also serializable.
        /// </summary>
        [Browsable(true)]
        [Category("Image Files")]
        [DefaultValue("")]
        [Description("Sets physical image folder when RunTimeImagesFolderLocation is UserDefined")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string ImageHardDiskFolder
        {
            get
            {
                return this.propImageHardDiskFolder;
            }
            set
            {
                propImageHardDiskFolder = value;                
            }
        }

        /// <summary>
        /// Sets the virtual directory that maps to the physical folder specified in
        /// ImageHardDiskFolder when the RunTimeImagesFolderLocation is set to UserDefined.
        /// This value should not contain a trailing &quot;/&quot; and should not 
        /// include the web site name.
        /// Is also serializable.
        /// </summary>
        [Browsable(true)]
        [Category("Image Files")]
        [DefaultValue("")]
        [Description("Sets virtual image folder when RunTimeImagesFolderLocation is UserDefined")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string ImageVirtualDirectory
        {
            get
            {
                return this.propImageVirtualDirectory;
            }
            set
            {
                propImageVirtualDirectory = value;                
            }
        }
        
        /// <summary>
        /// Simple type safe Property wrapper around base.ImageURL.
        /// </summary>
        public override string ImageUrl
        {
            get
            {
                // Create image file on disk always
                this.CreateImageFileOnDisk();

                return propRuntimeImageFileName;
            }
            set
            {
                this.CreateImageFileOnDisk();

                // Do not allow the user to set this - this is not good
                base.ImageUrl = propRuntimeImageFileName;
            }
        }


        private void CreateImageFileOnDisk()
        {
            try
            {
                if (this.ImageFileMode == ImageFileMode.WriteToDisk || this.InDesignTime)
                {
                    WebControlHelper.ConstructImageFileName(ref runTimeImageDir,
                        RunTimeDir, Context, RunTimeImagesFolderLocation,
                        ImageHardDiskFolder,
                        ref activeFilesToDelete, FilesToDelete, ref activeMinutesOld,
                        MinutesOld, ref imageFilename, ref uniqueFilename,
                        ImageFormat, InDesignTime,
                        designTimeImageDir, designTimeFileName, tempFilePrefix);
                    ExportWidget((int)this.Width.Value,(int)this.Height.Value);                    
                    string fileUrl = "";
                    if (this.InDesignTime)
                    {
                        fileUrl = imageFilename;                        
                    }
                    else
                    {
                        // Get the virtual directory path to the file
                        fileUrl = WebControlHelper.GetRelativeFilePath(this.Context,
                            RunTimeImagesFolderLocation, ImageVirtualDirectory);

                        // Append the file name
                        fileUrl += imageFilename;

                        // Fix slashes
                        fileUrl = fileUrl.Replace("\\", "/");
                    }
                    propRuntimeImageFileName = fileUrl;                    
                }
            }
            catch (Exception)
            {                
            }
        }

        /// <summary>
        /// Required method for Designer support (saves the control).
        /// </summary>
        private void ExportWidget(int iWidth, int iHeight)
        {
            try
            {
                if (iWidth <= 0 || iHeight <= 0)
                {
                    return;
                }
                System.Drawing.Bitmap objBitmap = new Bitmap(iWidth, iHeight);
                System.Drawing.Graphics objGraphics = System.Drawing.Graphics.FromImage(objBitmap);
                if (this.theWidget != null)
                {
                    theWidget.Size = new Size(iWidth, iHeight);
                    System.Windows.Forms.PaintEventArgs evtArgs = new System.Windows.Forms.PaintEventArgs(objGraphics, new System.Drawing.Rectangle(0, 0, iWidth, iHeight));
                    theWidget.Paint(evtArgs, true);
                }
                else
                {
                    Font objFont = new Font("Ariel", 12);
                    SolidBrush objBrush = new SolidBrush(Color.Red);
                    PointF objPoint = new PointF(0, 0);
                    System.Windows.Forms.PaintEventArgs objEvtArgs = new PaintEventArgs(objGraphics, new System.Drawing.Rectangle(0, 0, iWidth, iHeight));
                    objEvtArgs.Graphics.DrawString("Unlicensed copy of \nLiveVBWidget!", objFont, objBrush, objPoint);
                }
                switch(this.ImageFileMode)
                {
					case ImageFileMode.WriteToDisk:
                        WebControlHelper.SaveBitmapToDisk(objBitmap, Context,
                            imageFilename, ImageFormat, RunTimeImagesFolderLocation,
                            runTimeImageDir);
                        break;
                    case ImageFileMode.ByteStream:
                        if (InDesignTime)
                        {
                            WebControlHelper.SaveBitmapToDisk(objBitmap, Context,
                                imageFilename, ImageFormat, RunTimeImagesFolderLocation,
                                runTimeImageDir);
                        }
                        else
						{
                            this.SaveBitmapToStream(objBitmap);
                        }
                        break;
                }	   
                objBitmap.Dispose();
                objGraphics.Dispose();
            }
            catch (System.Exception)
            {
            }
        }

        void SaveBitmapToStream(System.Drawing.Bitmap objBitmap)
        {            
            // Manipulate session to return bitmap
            HttpResponse s = Page.Response; 
            ImageFormat imgFormat = this.ImageFormat;
            s.Clear();
            s.ClearContent();
            s.ClearHeaders();
            s.ContentType = WebControlHelper.BitmapToStream_ContentType(imgFormat); 
            s.AddHeader(SolvoTro.IxsaVex.Charting.WebControlHelper.BitmapToStream_AddHeader1(),
                WebControlHelper.BitmapToStream_AddHeader2(imgFormat, "WidgetImage"));   
			
			 
            WebControlHelper.BitmapToStream(objBitmap, imgFormat).WriteTo(s.OutputStream);			
            s.Flush();
            s.End();
        }

        /// <summary>
        /// Overrided OnInit
        /// </summary>
        /// <param name="e"></param>
        protected override void OnInit(EventArgs e)
        {
            if (this.InDesignTime)
            {
                try
                {
                    if (!DTEEnvironment.UsingVBNet())
                    {
                        this.theWidget = null;
                        return;
                    }
                }
                catch (Exception)
                {
                }
            }
            if (this.Widget != null)
            {
                allowAutoSizeToOccur = false;
                this.HasBeenInitialized = true;
                if ( 0.0 == Width.Value && 600 == Widget.Size.Width )
                {
                    Width = 600;
                }
                if ( 0.0 == Height.Value && 400 == Widget.Size.Height )
                {
                    Height = 400;
                }
                if ( 0.0 == Width.Value && 0.0 == Height.Value )
                {                    
                    Width = 600;
                    Height = 400;                    
                    FirstTimeWidgetInit((int)Width.Value, (int)Height.Value);                                        
                    if (this.controlDesigner != null)
                    {
                        this.controlDesigner.IsDirty = true;
                    }                    
                }
                if (-1 == theWidget.Size.Width && -1 == theWidget.Size.Height)
                {
                    FirstTimeWidgetInit((int)Width.Value, (int)Height.Value);
                    
                }
                this.InitializeComponent();
                base.OnInit(e);
                allowAutoSizeToOccur = true;
            }
        }

        /// <summary>
        /// This method was included for backwards compatibility
        /// It doesn't do anything anymore.
        /// </summary>
        void InitializeComponent()
        {            
        }

        /// <summary>
        /// This method should only be called the first time we initialize
        /// the widget.  
        /// @field
        /// </summary>
        internal void FirstTimeWidgetInit(int width, int height)
        {
            if (this.theWidget != null)
            {
                this.theWidget.Size = new System.Drawing.Size(width, height);
                if (this.InDesignTime)
                {
                    // Show Device Selector
                    SolvoTro.IxsaVex.Designer.DeviceSelector objDeviceSelector = 
                        new SolvoTro.IxsaVex.Designer.DeviceSelector(this.Widget);                                
                    objDeviceSelector.ShowDialog();                    
                }
            }
        }

        /// <summary>
        /// A method to refresh the design time html code.
        /// </summary>
        public void RegenDesignTimeHtml()
        {
            if (this.InDesignTime && this.controlDesigner != null)
            {
                controlDesigner.UpdateDesignTimeHtml();
            }
        }        
 
        /// <summary>
        /// Overided OnUnLoad
        /// </summary>
        /// <param name="e"></param>
        protected override void OnUnload(EventArgs e)
        {
            WebControlHelper.OnUnload(RunTimeImagesFolderLocation, Context, runTimeImageDir,
                tempFilePrefix, propLogDeletedFiles, deleteLogFileName,
                activeMinutesOld, activeFilesToDelete,
                InDesignTime, ImageFileMode, propDeleteASPNetTempFiles,
                propDeleteASPNetTempFileMode);
            base.OnUnload(e);
        }
    }
    
    /// <summary>
    /// The Control Builder is used to determine the tag name for a specified control. 
    /// </summary>		
    public class LiveWebWidgetControlBuilder: System.Web.UI.ControlBuilder
    {
        //Default Constructor
        public LiveWebWidgetControlBuilder()
        {
        }
    }

    public class LiveWebWidgetControlDesigner : System.Web.UI.Design.ControlDesigner
    {    
        //Default Constructor
        public LiveWebWidgetControlDesigner()
        {
        }
        
        //UI enhancements 
        public override DesignerVerbCollection Verbs
        {
            get
            {
                DesignerVerb[] designerVerbs = new DesignerVerb[]
                    {
                        new DesignerVerb("Device Selector", new EventHandler(this.OnDeviceSelector)),
                        new DesignerVerb("Layout Designer", new EventHandler(this.OnLayoutDesigner))
                    };
                return new DesignerVerbCollection(designerVerbs);
            }
        }
        
        //This function allows the designer to be updated after the user
        //selects the device in the Device Selector
        private void OnDeviceSelector(object sender, System.EventArgs e)
        {   
            LiveVBWidget theWidget = (LiveVBWidget) this.Component;
            
            SolvoTro.IxsaVex.Designer.DeviceSelector objDeviceSelector = 
                new SolvoTro.IxsaVex.Designer.DeviceSelector(theWidget.Widget);            
            if (DialogResult.OK == objDeviceSelector.ShowDialog())
                this.RaiseComponentChanged(null, null, null);
        }

        
        //This function allows the designer to be updated after the user
        //selects ok in the Layout Designer
        private void OnLayoutDesigner(object sender, System.EventArgs e)
        {            
            LiveVBWidget theWidget = (LiveVBWidget) this.Component;
            
            SolvoTro.IxsaVex.Designer.WidgetLayoutDesigner objLayoutDesigner = 
                new SolvoTro.IxsaVex.Designer.WidgetLayoutDesigner(theWidget.Widget);            
            if (DialogResult.OK == objLayoutDesigner.ShowDialog())
                this.RaiseComponentChanged(null, null, null);        
        }
        
        public override void OnSetComponentDefaults()
        {
        }
        
        //This function sets the Designer Component to be the LiveVBWidget
        //When we know we have the Component we set the InDesignTime property
        //on the Component to true so we can do design time drawing.
        public override void Initialize(System.ComponentModel.IComponent component)
        {
            base.Initialize(component);
            LiveVBWidget theWidget = (LiveVBWidget) this.Component;
            theWidget.InDesignTime = true;
            theWidget.controlDesigner = this;
        }

        /// <summary>
        /// Filters the Property Grid Properties.
        /// </summary>
        protected override void PostFilterProperties(System.Collections.IDictionary properties)
        {
            base.PostFilterProperties(properties);
        }
        
        //Returns the HTML string that gets displayed within the frame
        //Returns a string indicating what to display if licensing key is not available.
        public override string GetDesignTimeHtml()
        {
            LiveVBWidget theWidget = (LiveVBWidget) this.Component;
            if (theWidget.theWidget != null)
                return base.GetDesignTimeHtml();
            else
                return "Unlicensed copy of LiveVBWidget!";
        }
    }

    public class WebWidgetControlDesigner : System.Web.UI.Design.ControlDesigner
    {    
        //Default Constructor
        public WebWidgetControlDesigner()
        {
        }
        
        //UI enhancements 
        public override DesignerVerbCollection Verbs
        {
            get
            {
                DesignerVerb[] designerVerbs = new DesignerVerb[]
                    {
                        new DesignerVerb("Device Selector", new EventHandler(this.OnDeviceSelector)),
                        new DesignerVerb("Layout Designer", new EventHandler(this.OnLayoutDesigner))
                    };
                return new DesignerVerbCollection(designerVerbs);
            }
        }
        
        //This function allows the designer to be updated after the user
        //selects the device in the Device Selector
        private void OnDeviceSelector(object sender, System.EventArgs e)
        {   
            VBWidgetWeb theWidget = (VBWidgetWeb) this.Component;
            
            SolvoTro.IxsaVex.Designer.DeviceSelector objDeviceSelector = 
                new SolvoTro.IxsaVex.Designer.DeviceSelector(theWidget.Widget);            
            if (DialogResult.OK == objDeviceSelector.ShowDialog())
                this.RaiseComponentChanged(null, null, null);
        }

        
        //This function allows the designer to be updated after the user
        //selects ok in the Layout Designer
        private void OnLayoutDesigner(object sender, System.EventArgs e)
        {            
            VBWidgetWeb theWidget = (VBWidgetWeb) this.Component;
            
            SolvoTro.IxsaVex.Designer.WidgetLayoutDesigner objLayoutDesigner = 
                new SolvoTro.IxsaVex.Designer.WidgetLayoutDesigner(theWidget.Widget);            
            if (DialogResult.OK == objLayoutDesigner.ShowDialog())
                this.RaiseComponentChanged(null, null, null);        
        }
        
        public override void OnSetComponentDefaults()
        {
        }
        
        //This function sets the Designer Component to be the VBWidgetWeb
        //When we know we have the Component we set the InDesignTime property
        //on the Component to true so we can do design time drawing.
        public override void Initialize(System.ComponentModel.IComponent component)
        {
            base.Initialize(component);
            VBWidgetWeb theWidget = (VBWidgetWeb) this.Component;
            theWidget.InDesignTime = true;
            theWidget.controlDesigner = this;
        }

        /// <summary>
        /// Filters the Property Grid Properties.
        /// </summary>
        protected override void PostFilterProperties(System.Collections.IDictionary properties)
        {
            properties.Remove("BackColor");
            properties.Remove("BorderColor");
            properties.Remove("BorderStyle");
            properties.Remove("BorderWidth");
            properties.Remove("Font");
            properties.Remove("CssClass");
            properties.Remove("ForeColor");
            base.PostFilterProperties(properties);
        }
        
        //Returns the HTML string that gets displayed within the frame
        //Returns a string indicating what to display if licensing key is not available.
        public override string GetDesignTimeHtml()
        {
            VBWidgetWeb theWidget = (VBWidgetWeb) this.Component;
            if (theWidget.theWidget != null)
                return base.GetDesignTimeHtml();
            else
                return "Unlicensed copy of VBWidgetWeb!";
        }
    }

    [Browsable(true),   
    TypeConverter(typeof(WidgetAnnotationConverter)),
    CLSCompliant(true),
    Description("Expand to see the Annotation Options")]
    public class WidgetAnnotation : Annotation
    {
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
        Browsable(false)]
        public override CoupleToObject CoupleToObject
        {
            set { }
            get { return base.CoupleToObject; }
        }

        /// <summary>
        /// Hides the Couple to Edge Property 
        /// </summary>    
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
        Browsable(false)]
        public override CoupleToEdge CoupleToEdge
        {
            set { }
            get { return base.CoupleToEdge; }
        }
    }

    public class WidgetAnnotationConverter : ExpandableObjectConverter
    {
        public override bool CanConvertTo(System.ComponentModel.ITypeDescriptorContext context, 
            Type destinationType)
        {
            if (destinationType == typeof(WidgetAnnotation))
                return true;
            if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
                return true;
            return base.CanConvertTo(context, destinationType);
        }
    

        public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, 
            Type sourceType)
        {
            if (sourceType == typeof(string))
                return true;

            return base.CanConvertFrom(context, sourceType);                    
        }

        public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, 
            CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) &&
                value is WidgetAnnotation)
            {                
                WidgetAnnotation anno = (WidgetAnnotation) value;
                return anno.Text;
            }
            // If we are being asked for an InstanceDescriptor, give it to them
            if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor) &&
                value is WidgetAnnotation)
            {
                ConstructorInfo constructor = null;
                
                constructor = typeof(WidgetAnnotation).GetConstructor(Type.EmptyTypes);
                return new System.ComponentModel.Design.Serialization.InstanceDescriptor(constructor, new object[] {}, false);
            }          
            return base.ConvertTo(context, culture, value, destinationType);
            
        }
        
        public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, 
            CultureInfo culture, object value)
        {            
            return base.ConvertFrom(context, culture, value);            
        }
    }

    [CLSCompliant(true)]
    public class WidgetAnnotationCollection : AnnotationCollection
    {    
        public WidgetAnnotationCollection()
        {            
        }

        public WidgetAnnotationCollection(ICollection c)
            : base(c)
        {            
        }

        protected override Annotation CreateNewAnnotation()
        {
            return new WidgetAnnotation();
        }

       
    }
    
    public class WidgetAnnotationListEditor : System.ComponentModel.Design.CollectionEditor
    {
        public WidgetAnnotationListEditor(Type pType) : base(pType)
        {
        }

        protected override Type CreateCollectionItemType()
        {
            return typeof(WidgetAnnotation);
        }

        protected override object CreateInstance(Type itemType)
        {
            if(itemType == typeof(WidgetAnnotation))
            {
                WidgetAnnotation anno = new WidgetAnnotation();
                anno.AutoSizeFontBasedOnBoundingRect();
                return anno;
            }
            return null;
        }
        
        protected override bool CanRemoveInstance(object value)
        {
            return true;
        }

        protected override bool CanSelectMultipleInstances()
        {
            return false;
        }

        protected override object SetItems(object editValue, object[] value)
        {
            WidgetAnnotationCollection annoCollection;
            WidgetAnnotation anno;            
            int i;
            annoCollection = (WidgetAnnotationCollection)  editValue;                       
            annoCollection.RemoveRange(0, annoCollection.Count);
            for (i=0; i < value.Length; i++)
            {
                anno = (WidgetAnnotation) value[i];                
                annoCollection.Add(anno);
            }
            PropertyEventArgs evt = new PropertyEventArgs();            
            annoCollection.consumer.PropertyChangedHandler(null, evt);
            Context.OnComponentChanged();
            return editValue;

        }

        protected override object[] GetItems(object editValue)
        {
            ArrayList arl;
            arl = (ArrayList) editValue;
            return arl.ToArray();
        }
    }


    [ TypeConverter(typeof(WidgetBorderLabelConverter)),    
    CLSCompliant(true),
    Browsable(true),
    Description("Expand to see the BorderLabel Options")]
    public class WidgetBorderLabel: BorderLabel
    {
        public WidgetBorderLabel()
            : base()
        {
        }

        public WidgetBorderLabel(string labelName)
            : base(labelName)
        {
        }
    }

}
#pragma warning restore CS1591

/*
 * Renders a Widget as an HTML img element in an ASP.NET page, with design-time support. The
 * constructor checks the license, and a failed check nulls the widget so that only an unlicensed
 * notice is drawn. OnInit settles a default 600x400 size and hooks PreRender. During attribute
 * rendering the widget is painted into a bitmap, and its src is set in one of two ways. Either the
 * bitmap is saved to an image folder and src names that file, or src points back to the page with
 * a VBWidgetWebID query, and the PreRender handler then streams the image bytes on that second
 * request. OnUnload passes the image folder settings to a helper for deleting old files, and the
 * view-state methods persist widget properties as Base64 text.
 */
using System;

namespace SolvoTro.IxsaVex.Widgets
{
using System.IO;
using System.Text;  
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Data;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;

using System.Windows.Forms;

using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.Design;

using SolvoTro.IxsaVex.Designer;



    /// <summary>
    /// Declares the web control that hosts the widget. The attributes attach the design-time
    /// designer and the markup builder, and they set the toolbox template so a dropped control
    /// becomes a server-side VBWidgetWeb tag. LicenseProvider makes LicenseManager.Validate in the
    /// constructor consult GSTLicenseProvider.
    /// </summary>
    [


    Designer(typeof(WebWidgetControlDesigner)),
    DefaultProperty("Text"),    
    ControlBuilder(typeof(WebWidgetControlBuilder)),     
    ToolboxBitmap(typeof(SolvoTro.IxsaVex.Charting.VBChartWin), "IxsaVexWebWidget.bmp"),
    LicenseProvider(typeof(SolvoTro.IxsaVex.Charting.GSTLicenseProvider)),
    ToolboxData("<{0}:VBWidgetWeb runat=server></{0}:VBWidgetWeb>")]
    
    
    public class VBWidgetWeb: System.Web.UI.WebControls.WebControl    
    {
        /// <summary>
        /// This override and the ones below replace only the getter, which returns the base value.
        /// The inherited setter still works. Their purpose is Browsable(false), which hides these
        /// style properties from the property grid.
        /// </summary>
        [Browsable(false)]
        [Category("Appearance")]
        public override Color BackColor 
        { 
            get{return base.BackColor;}            
        }

        [Browsable(false)]
        [Category("Appearance")]
        public override Color BorderColor 
        {
            get{return base.BorderColor;}
            

        }

        [Browsable(false)]
        [Category("Appearance")]
        public override Unit BorderWidth 
        {
            get{return base.BorderWidth;}                        
        }

        [Browsable(false)]
        [Category("Appearance")]
        public override FontInfo Font 
        {
            get{return base.Font;}            
        }


        [Browsable(false)]
        [Category("Appearance")]
        public override string CssClass 
        {            
            get{return base.CssClass;}            
        }



        [Browsable(false)]
        [Category("Appearance")]
        public override Color ForeColor 
        {    
            get{return base.ForeColor;}            
        }
                
        
        /// <summary>
        /// Setting Width while auto-size is on resizes the widget and marks the designer dirty
        /// when a height exists.
        /// </summary>
        public override Unit Width 
        {
            get{return base.Width;}
            // The new width is stored first, so the size built below uses it. Resizing happens
            // only after OnInit has set HasBeenInitialized and while allowAutoSizeToOccur is true.
            // For example, setting Width to 800 while Height is 400 sizes the widget to 800x400
            // and marks the designer dirty. If Height is 0, the widget is left unchanged.
            set
            {
                Size newSize = new Size((int) base.Width.Value , (int)base.Height.Value);
                
                base.Width = value;
        
                if (this.allowAutoSizeToOccur && this.HasBeenInitialized)
                {
                    if (this.Height.Value > 0)
                    {
                        // Casting Unit.Value to int drops any fraction, so a width of 120.7
                        // becomes 120 pixels.
                        newSize = new Size((int) base.Width.Value , (int)base.Height.Value);                        
                        if (this.theWidget != null) this.theWidget.Size = newSize;
                        if (this.controlDesigner != null) this.controlDesigner.IsDirty = true;
                    }
                    else
                    {
                        if (this.allowAutoSizeToOccur && this.HasBeenInitialized)
                        {
                            if (this.Height.Value > 0 && this.theWidget != null)
                            {
                                this.theWidget.Size = new Size((int) base.Width.Value , (int)base.Height.Value);
                            }
                        }
                    }
                }

            }
        }

        public override Unit Height 
        {
            
            get{return base.Height;}
            // This mirrors the Width setter with the roles swapped: the widget is resized only
            // when a positive width already exists, and only after initialization.
            set 
            {
                Size newSize = new Size((int) base.Width.Value , (int)base.Height.Value);
                base.Height = value;
                
                
                if (this.allowAutoSizeToOccur && this.HasBeenInitialized)
                {
                    if (this.Width.Value > 0)
                    {
                        newSize = new Size((int) base.Width.Value , (int)base.Height.Value);                        
                        if (this.theWidget != null) this.theWidget.Size = newSize;
                        if (this.controlDesigner != null) this.controlDesigner.IsDirty = true;
                    }
                    else
                    {
                        if (this.allowAutoSizeToOccur && this.HasBeenInitialized)
                        {
                            if (this.Width.Value > 0 && this.theWidget != null)
                            {
                                this.theWidget.Size = new Size((int) base.Width.Value , (int)base.Height.Value);
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// This format is used for the saved file and for the content type of the streamed
        /// response. The animated GIF path ignores it and always uses GIF.
        /// </summary>
        internal System.Drawing.Imaging.ImageFormat propImageFormat = ImageFormat.Png;

        [Category("Image Files")]
        [Browsable(true)]
        public System.Drawing.Imaging.ImageFormat ImageFormat
        {
            get{return this.propImageFormat;}
            set{this.propImageFormat = value;}
        }




        /// <summary>
        /// The widget is created eagerly. It is set to null when license validation fails, or at
        /// design time when the host is not using VB.NET. Most of the code below checks for null
        /// before using it.
        /// </summary>
        internal Widget theWidget = new Widget();

           

        [
        PersistenceMode(PersistenceMode.InnerProperty),
        NotifyParentProperty(true),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Content), 
        TypeConverter(typeof(SolvoTro.IxsaVex.Charting.PropertyGridTypeConverter)), 
        Editor(typeof(SolvoTro.IxsaVex.Charting.PropertyGridUITypeEditor), 
        typeof(System.Drawing.Design.UITypeEditor)),
        Category("Widget"),
        Description("Expand to see all of the Plotline Widget options"),
        Browsable(true)
        ]
        public Widget Widget
        {
            // Returns the live instance, so property-grid edits apply directly. Content
            // serialization writes its inner properties into the markup.
            get{Widget w = this.theWidget; return this.theWidget;}
        }

        internal bool propLogDeletedFiles= false;
        
        [
        Category("Image Files"), 
        Description("Set to true to log the names of all deleted files."),
        Browsable(true),
        DefaultValue(false)]
        public bool LogDeletedFiles
        {
            get{return this.propLogDeletedFiles;}
            set{this.propLogDeletedFiles=value;}
        }


        /// <summary>
        /// Chooses which base folder the helper uses for saving, locating and cleaning up run-time
        /// images.
        /// </summary>
        private SolvoTro.IxsaVex.Charting.RunTimeImagesFolderLocation propRunTimeImagesFolderLocation = SolvoTro.IxsaVex.Charting.RunTimeImagesFolderLocation.UnderDefaultWebSite;
        
        [
        Category("Image Files"), 
        Description("Defines where the RunTime Images Folder is located"), 
        Browsable(true),
        DefaultValue(SolvoTro.IxsaVex.Charting.RunTimeImagesFolderLocation.UnderDefaultWebSite)]
        public SolvoTro.IxsaVex.Charting.RunTimeImagesFolderLocation RunTimeImagesFolderLocation
        {
            get{return this.propRunTimeImagesFolderLocation;}
            set{this.propRunTimeImagesFolderLocation=value;}
        }


        
        /// <summary>
        /// Passed to ConstructImageFileName as the run-time directory name.
        /// </summary>
        private string propRunTimeDir="";
        
        [Category("Image Files")]
        [Description("Defines the name of the Run Time Directory")]
        [Browsable(true)]
        [DefaultValue("")]
        public string RunTimeDir
        {
            get{return this.propRunTimeDir;}
            set{this.propRunTimeDir=value;}
        }
    
        /// <summary>
        /// The default of -1 is passed to ConstructImageFileName along with activeFilesToDelete,
        /// which the helper can update by reference. OnUnload then works from the active value.
        /// </summary>
        private int propFilesToDelete = -1;
        
        [
        Category("Image Files"), 
        Description("Defines the number of run-time files to delete."), 
        Browsable(true),
        DefaultValue(-1)]
        public int FilesToDelete
        {
            get{return this.propFilesToDelete;}
            set{this.propFilesToDelete=value;}
        }

        /// <summary>
        /// Paired with activeMinutesOld in the same way that FilesToDelete is paired with
        /// activeFilesToDelete.
        /// </summary>
        private int propMinutesOld=-1;
        
        [
        Category("Image Files"), 
        Description("Defines the amount of time to wait before deleting run-time files."), 
        Browsable(true),
        DefaultValue(-1)]
        public int MinutesOld
        {
            get{return this.propMinutesOld;}
            set{this.propMinutesOld=value;}
        }

        /// <summary>
        /// Passed through to WebControlHelper.OnUnload together with DeleteASPNetTempFileMode.
        /// </summary>
        internal bool propDeleteASPNetTempFiles = true;
        
        [
        Category("Image Files"), 
        Description("Set to true to delete files in the ASPNET Temporary Files folder."), 
        Browsable(true),
        DefaultValue(true)]
        public bool DeleteASPNetTempFiles
        {
            get{return this.propDeleteASPNetTempFiles;}
            set{this.propDeleteASPNetTempFiles=value;}
        }


        internal SolvoTro.IxsaVex.Charting.DeleteASPNetTempFileMode propDeleteASPNetTempFileMode = SolvoTro.IxsaVex.Charting.DeleteASPNetTempFileMode.OnlyWebControlFiles;
        
        [
        Category("Image Files"), 
        Description("Sets whether to delete all files or just the ones created by the web control."), 
        Browsable(true),
        DefaultValue(SolvoTro.IxsaVex.Charting.DeleteASPNetTempFileMode.OnlyWebControlFiles)]
        public SolvoTro.IxsaVex.Charting.DeleteASPNetTempFileMode DeleteASPNetTempFileMode
        {
            get{return this.propDeleteASPNetTempFileMode;}
            set{this.propDeleteASPNetTempFileMode=value;}
        }



        /// <summary>
        /// This flag also drives the finalizer, the design-time branches of rendering and OnInit's
        /// VB.NET host check.
        /// </summary>
        internal bool propInDesignTime = false;
        
        [
        Browsable(false),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
        ]
        public bool InDesignTime
        {
            get{return this.propInDesignTime;}
            set
            {
                // Keeps the widget's AutoInvalidate equal to the design-time flag, so invalidation
                // is active only in the designer.
                this.propInDesignTime = value;
                if (this.theWidget != null) this.Widget.AutoInvalidate = this.propInDesignTime;
            }
        }

        
        /// <summary>
        /// Empty until AddAttributesToRender runs. Only the file-based and animated GIF paths
        /// assign it; the streamed path leaves it unchanged.
        /// </summary>
        private string propRuntimeImageFileName="";
        
        [
        Browsable(false),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
        ]
        public string RuntimeImageFileName
        {
            get{return this.propRuntimeImageFileName;}
        }

        /// <summary>
        /// WriteToDisk saves a file and points src at it. ByteStream serves the image from a second
        /// request to the same page, except at design time, where it also writes to disk.
        /// </summary>
        private SolvoTro.IxsaVex.Charting.ImageFileMode propImageFileMode = SolvoTro.IxsaVex.Charting.ImageFileMode.WriteToDisk;

        [
        Category("Image Files"), 
        Description("Determines how the image file will get created."), 
        Browsable(true),
        DefaultValue(SolvoTro.IxsaVex.Charting.ImageFileMode.WriteToDisk),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
        ]
        public SolvoTro.IxsaVex.Charting.ImageFileMode ImageFileMode
        {
            get{return this.propImageFileMode;}
            set{this.propImageFileMode=value;}
        }

        /// <summary>
        /// Used as the physical folder when RunTimeImagesFolderLocation is UserDefined.
        /// </summary>
        private string propImageHardDiskFolder=string.Empty;
        
        [
        Category("Image Files"), 
        Description("Sets physical image folder when RunTimeImagesFolderLocation is UserDefined"), 
        Browsable(true),
        DefaultValue(""),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
        ]
        public string ImageHardDiskFolder
        {
            get{return this.propImageHardDiskFolder;}
            set{this.propImageHardDiskFolder = value;}
        }

        /// <summary>
        /// Used by GetRelativeFilePath to build the browser-visible path to the image.
        /// </summary>
        private string propImageVirtualDirectory=string.Empty;
        
        [
        Category("Image Files"), 
        Description("Sets virtual image folder when RunTimeImagesFolderLocation is UserDefined"), 
        Browsable(true),
        DefaultValue(""),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
        ]
        public string ImageVirtualDirectory
        {
            get{return this.propImageVirtualDirectory;}
            set{this.propImageVirtualDirectory = value;}
        }



        /// <summary>
        /// When true at run time, AddAttributesToRender exports an animated GIF instead of taking
        /// the regular bitmap path, and writes no image map.
        /// </summary>
        internal bool propAnimatedGifEnabled = false;

 
        [Category("Widget")]
        [Description("Set to true to use AnimatedGif as image displayed in web browser.")]
        [Browsable(true)]
        [DefaultValue(false)]
        public bool AnimatedGifEnabled
        {
            get{return this.propAnimatedGifEnabled;}
            set{this.propAnimatedGifEnabled = value;}
        }

        /// <summary>
        /// Kept only so Dispose can release it.
        /// </summary>
        internal SolvoTro.IxsaVex.Charting.GSTLicense license = null;

        /// <summary>
        /// Filled by reference from ConstructImageFileName, then reused for saving, full-path
        /// building and cleanup in OnUnload.
        /// </summary>
        private string runTimeImageDir="";
        private string designTimeImageDir="";
        
        /// <summary>
        /// The file name produced for the current render and appended to the relative path for src.
        /// </summary>
        private string imageFilename="";
        /// <summary>
        /// When null, the image map name falls back to "widgetmap".
        /// </summary>
        private string uniqueFilename="";
        private string designTimeFileName = "dsgtimeWidget.img";
        
        private System.ComponentModel.Container components = null;
        internal ControlDesigner controlDesigner = null;
        
        
        /// <summary>
        /// Set in OnInit. Until then, Width and Height assignments leave the widget's size alone.
        /// </summary>
        internal bool HasBeenInitialized = false;
        
        /// <summary>
        /// The active delete count and minimum age used by OnUnload. ConstructImageFileName can
        /// replace both by reference.
        /// </summary>
        internal int activeFilesToDelete = 20;
        
        internal int activeMinutesOld = 30;
        
        /// <summary>
        /// OnInit clears this flag while it assigns default sizes, so those assignments don't
        /// resize the widget or mark the designer dirty.
        /// </summary>
        internal bool allowAutoSizeToOccur = true;
        
        /// <summary>
        /// The same prefix goes to both naming and cleanup, so OnUnload can recognize files this
        /// control created.
        /// </summary>
        private string tempFilePrefix = "GSImg";
        private string deleteLogFileName="IxsaVexDeletedFiles.log";

        /// <summary>
        /// Passing Img to the base constructor makes the control render as an img tag, and
        /// AddAttributesToRender supplies its attributes. LicenseManager.Validate throws when no
        /// valid license is granted. The catch then nulls the widget so that ExportWidget draws the
        /// unlicensed text.
        /// </summary>
        public VBWidgetWeb() : base(HtmlTextWriterTag.Img)
        {
            try
            {
                this.license = (SolvoTro.IxsaVex.Charting.GSTLicense) System.ComponentModel.LicenseManager.Validate(typeof(VBWidgetWeb), this);
            }
            catch
            {
                this.theWidget = null; 
            }

            SolvoTro.IxsaVex.Charting.WebControlHelper.GetDesignTimeDirectory(ref this.designTimeImageDir);
        }

        /// <summary>
        /// At design time, the finalizer removes every file in the design-time image folder. A file
        /// that can't be deleted is skipped.
        /// </summary>
        ~VBWidgetWeb()
        {
            if (this.InDesignTime)
            {
                string[] array = Directory.GetFiles(this.designTimeImageDir);
                foreach(string file in array)
                {
                    try
                    {
                        File.Delete(file);    
                    }
                    catch (Exception)
                    {}
                }
                
            }
        }

        /// <summary>
        /// Releases the container and the license, clearing the license reference so it is disposed
        /// only once, then defers to the base.
        /// </summary>
        public override void Dispose()
        {
            // Clean up any resources being used.
            if( this.components != null ) 
            {
                this.components.Dispose();
            }

            if (this.license != null)
            {
                this.license.Dispose();
                this.license = null;
            }
            
            base.Dispose();
        }

        



        /// <summary>
        /// Paints the widget into a bitmap of exactly the control's pixel size and delivers it
        /// according to ImageFileMode. A zero or negative dimension produces nothing. In ByteStream
        /// mode at design time the bitmap still goes to disk, because the designer cannot make the
        /// second request. Exceptions are caught here, so a failed export leaves the page
        /// rendering.
        /// </summary>
        private void ExportWidget(int iWidth, int iHeight)
        {
            try
            {
                if (iWidth <=0 || iHeight <=0) return;

                Bitmap b = new Bitmap(iWidth,iHeight);                
                Graphics outGraphics = Graphics.FromImage(b);
    
                if (this.theWidget != null)
                {
                    // The widget is sized to the bitmap before painting, so a 600x400 control
                    // paints a 600x400 image.
                    this.theWidget.Size = new Size(iWidth, iHeight);
                    PaintEventArgs p = new PaintEventArgs(outGraphics, new Rectangle(0,0,iWidth, iHeight));
                    this.theWidget.Paint(p, true);
                }
                else
                {
                    Font f = new Font("Ariel", 12);
                    SolidBrush redBrush = new SolidBrush(Color.Red);
                    PointF pf = new PointF(0,0);
                    PaintEventArgs p = new PaintEventArgs(outGraphics, new Rectangle(0,0,iWidth, iHeight));
                    p.Graphics.DrawString("Unlicensed copy of \nVBWidgetWeb!", f, redBrush, pf);
                }
                
                switch (this.ImageFileMode)
                {
                    case SolvoTro.IxsaVex.Charting.ImageFileMode.WriteToDisk:
                        SolvoTro.IxsaVex.Charting.WebControlHelper.SaveBitmapToDisk(b, this.Context, this.imageFilename, this.ImageFormat, this.RunTimeImagesFolderLocation, this.runTimeImageDir);
                        break;
                    case SolvoTro.IxsaVex.Charting.ImageFileMode.ByteStream:
                        if (this.InDesignTime)
                        {
                            SolvoTro.IxsaVex.Charting.WebControlHelper.SaveBitmapToDisk(b, this.Context, this.imageFilename, this.ImageFormat, this.RunTimeImagesFolderLocation, this.runTimeImageDir);
                        }
                        else
                        {
                            SaveBitmapToStream(b);
                        }
                        break;
                    default:
                        break;
                }
                                
                b.Dispose();
                outGraphics.Dispose();
                
            }
            catch (Exception error)
            {
                // SaveBitmapToStream ends the response with HttpResponse.End, which aborts the
                // request thread, so that abort also reaches this handler.
                error.Message.ToUpper().IndexOf("THREAD WAS BEING ABORTED");                
            }

        }





        /// <summary>
        /// Replaces the whole response with the encoded image. Clearing the buffered content and
        /// headers first keeps page markup from mixing with the image bytes. The content type and
        /// the extra header come from the helper for the chosen format. End stops the rest of the
        /// page from being processed, so this is meant only for the image request filtered by
        /// ByteStream_PreRender.
        /// </summary>
        private void SaveBitmapToStream(Bitmap objBitmap)
        {
            System.Web.HttpResponse a = this.Page.Response;
            ImageFormat b = this.ImageFormat;

            a.Clear();
            a.ClearContent();
            a.ClearHeaders();
            a.ContentType = SolvoTro.IxsaVex.Charting.WebControlHelper.BitmapToStream_ContentType(b);
            a.AddHeader(SolvoTro.IxsaVex.Charting.WebControlHelper.BitmapToStream_AddHeader1(),
                SolvoTro.IxsaVex.Charting.WebControlHelper.BitmapToStream_AddHeader2(b, "WidgetImage"));

            MemoryStream memoryStream = SolvoTro.IxsaVex.Charting.WebControlHelper.BitmapToStream(objBitmap, b);
            memoryStream.WriteTo(a.OutputStream);
            a.Flush();
			a.End();
        }

        /// <summary>
        /// Builds the img attributes along one of three paths. The animated GIF path runs only
        /// outside design time. The file path runs for WriteToDisk or at design time, and paints
        /// and saves the image during this call. Otherwise, src points back to this page for
        /// streaming. Exceptions are swallowed, so base.AddAttributesToRender always runs.
        /// </summary>
        protected override void AddAttributesToRender(HtmlTextWriter output)
        {
            
            try
            {
                if (AnimatedGifEnabled  && !InDesignTime)
                {
                    // Builds the GIF file name and image folder into the ref fields. Design-time
                    // values are passed but unused here, because this branch runs only outside
                    // design time.
                    SolvoTro.IxsaVex.Charting.WebControlHelper.ConstructImageFileName(ref this.runTimeImageDir, 
                        this.RunTimeDir, 
                        this.Context, 
                        this.RunTimeImagesFolderLocation, 
                        this.ImageHardDiskFolder, 
                        ref this.activeFilesToDelete, 
                        this.FilesToDelete, 
                        ref this.activeMinutesOld, 
                        this.MinutesOld, 
                        ref this.imageFilename, 
                        ref this.uniqueFilename, 
                        ImageFormat.Gif, 
                        this.InDesignTime, 
                        this.designTimeImageDir, 
                        this.designTimeFileName, 
                        this.tempFilePrefix);

                    // The physical path the GIF is written to, while src below uses the virtual
                    // path.
                    string wholeFile = SolvoTro.IxsaVex.Charting.WebControlHelper.CreateFullPathFileName(
                        this.Context, 
                        this.imageFilename, 
                        this.RunTimeImagesFolderLocation, 
                        runTimeImageDir);

                    this.Widget.AnimatedGif.ExportAnimatedGif(wholeFile);

                    string imageFile =SolvoTro.IxsaVex.Charting.WebControlHelper.GetRelativeFilePath(
                        this.Context,
                        this.RunTimeImagesFolderLocation,
                        this.ImageVirtualDirectory);

                    imageFile += this.imageFilename;
                    // Windows separators are turned into URL slashes, so "img\GSImg1.gif" becomes
                    // "img/GSImg1.gif".
                    imageFile = imageFile.Replace("\\", "/");
                    this.propRuntimeImageFileName = imageFile;
                    output.AddAttribute(HtmlTextWriterAttribute.Src,imageFile, false);                    
                }
                else
                {
                    
                    String mapName = string.Empty;
                    
                    
                    
                    // The file name must be built before ExportWidget, which saves to
                    // this.imageFilename and this.runTimeImageDir. As the comment below notes, the
                    // helper also removes old temporary files.
                    if ((this.ImageFileMode == SolvoTro.IxsaVex.Charting.ImageFileMode.WriteToDisk) || this.InDesignTime)
                    {
                        // The code inside here builds the filename and deletes old files from the temporary directory
                        SolvoTro.IxsaVex.Charting.WebControlHelper.ConstructImageFileName(ref this.runTimeImageDir, 
                            this.RunTimeDir, 
                            this.Context, 
                            this.RunTimeImagesFolderLocation, 
                            this.ImageHardDiskFolder, 
                            ref this.activeFilesToDelete, 
                            this.FilesToDelete, 
                            ref this.activeMinutesOld, 
                            this.MinutesOld, 
                            ref this.imageFilename, 
                            ref this.uniqueFilename, 
                            this.ImageFormat, 
                            this.InDesignTime, 
                            this.designTimeImageDir, 
                            this.designTimeFileName, 
                            this.tempFilePrefix);

			            this.ExportWidget((int)this.Width.Value, (int)this.Height.Value);
                            
                        string imageFile="";

                        if (this.InDesignTime)
                        {
                            // At design time the bare file name goes into src, with no virtual
                            // path prefix.
                            imageFile = this.imageFilename;
                        }
                        else
                        {
                            imageFile =SolvoTro.IxsaVex.Charting.WebControlHelper.GetRelativeFilePath(
                                this.Context,
                                this.RunTimeImagesFolderLocation,
                                this.ImageVirtualDirectory);

                            imageFile += this.imageFilename;
                        }
                        
                        imageFile = imageFile.Replace("\\", "/");                        
                        this.propRuntimeImageFileName = imageFile;
                        output.AddAttribute(HtmlTextWriterAttribute.Src,imageFile, false);

                        // The map name is derived from the unique file name, so each rendered
                        // image gets its own map.
                        if (this.uniqueFilename == null) mapName = "widgetmap";
                        else mapName = this.uniqueFilename +"_map";
                    }
                    else
                    {
                        // Appends the control ID as a query value, using "&" when the URL already
                        // has a query. For example, /Page.aspx?x=1 with ID Chart1 becomes
                        // /Page.aspx?x=1&VBWidgetWebID=Chart1.
                        string pageURL = this.Page.Request.Url.AbsoluteUri + 
                            (this.Page.Request.Url.AbsoluteUri.IndexOf("?") > -1 ? "&" : "?") +
                            "VBWidgetWebID=" + this.ID;
                                                    
                        output.AddAttribute(HtmlTextWriterAttribute.Src, pageURL, true);
                    
                        // In streamed mode the map name is built from the full request URL.
                        mapName = pageURL + "_map";
                    }                        


                    output.AddAttribute("BORDER", "0", false);
                    // The "#" prefix makes USEMAP refer to a map by name within the same page.
                    output.AddAttribute("USEMAP", "#" + mapName, true);
                    
                    // The image map is written only at run time, and only when a licensed widget
                    // exists.
                    if (this.theWidget != null && !InDesignTime)
                        this.theWidget.RenderImageMap(output, mapName);
                        
                }
            }
            catch (System.Exception)
            {}

            base.AddAttributesToRender(output);
        }


        protected override void Render(HtmlTextWriter output)
        {            
            base.Render(output);
        }


        /// <summary>
        /// At design time a non-VB.NET host nulls the widget and returns at once. Whenever the
        /// widget is null, the size setup, PreRender hook and base.OnInit are skipped. Otherwise a
        /// control with no size set in markup receives 600x400. The widget is initialized for the
        /// first time when both dimensions are unset, or when the widget's size is still -1x-1.
        /// </summary>
        protected override void OnInit(EventArgs e)
        {

            if (this.InDesignTime)
            {
                try
                {
                    bool isVBNet = DTEEnvironment.UsingVBNet();
                    if (!isVBNet)
                    {
                        this.theWidget = null;
                        return;
                    }
                }
                catch (System.Exception)
                {}
            }

            if (this.theWidget!=null)
            {
                // Marks initialization done but pauses auto-sizing, so the size assignments below
                // update only the control's own Width and Height.
                this.allowAutoSizeToOccur = false;
                this.HasBeenInitialized = true;

                bool allowDefaultInit = false;
                
                // if widget dimensions have been set, then don't set widget dimensions in "FirstTimeWidgetInit()".                
                if (0 == this.Width.Value)
                {
                    // A widget that already reports a 600-pixel width copies it into an unset
                    // control width, so the both-zero case below does not also fire.
                    if ( 600 == this.Widget.Size.Width) 
                    {
                        this.Width = 600;
                        allowDefaultInit = true;
                    }
                }
                
                if (0 == this.Height.Value)
                {
                    if ( 400 == this.Widget.Size.Height)
                    {
                        this.Height = 400;
                        allowDefaultInit = true;
                    }
                }

                // Only a control with neither dimension set reaches this branch. It gets 600x400,
                // then a first-time widget initialization, and the designer is marked dirty so the
                // new size persists.
                if (0 == this.Width.Value && 0 == this.Height.Value)
                {
                    this.Width = 600;
                    this.Height = 400;
                    this.FirstTimeWidgetInit((int)this.Width.Value, (int)this.Height.Value);
                    if (this.controlDesigner != null) this.controlDesigner.IsDirty = true;
                }
                else
                {
                    // If the markup set a size but the widget still reports -1x-1, the widget
                    // takes the control's size. For example, Width=300 and Height=200 produce a
                    // 300x200 widget.
                    if (-1 == this.theWidget.Size.Width)
                    {
                        if (-1 == this.theWidget.Size.Height)
                        {
                            this.FirstTimeWidgetInit((int)this.Width.Value, (int)this.Height.Value);
                        }                
                    }
                }
                
                                

                this.InitializeComponent();
                base.OnInit(e);
                // Auto-sizing is turned back on after base.OnInit, so later Width and Height
                // changes resize the widget.
                this.allowAutoSizeToOccur = true;
            }
        }

        /// <summary>
        /// Registers the streaming handler. OnInit calls this only when a widget exists.
        /// </summary>
        private void InitializeComponent()
        {    
            this.PreRender += new EventHandler(this.ByteStream_PreRender);
        }


        /// <summary>
        /// Sizes the widget. At design time it also opens the DeviceSelector dialog modally, which
        /// blocks until the dialog closes.
        /// </summary>
        internal void FirstTimeWidgetInit(int width, int height)
        {
            if (this.theWidget == null) return;
            this.theWidget.Size = new System.Drawing.Size(width, height);
            
            if (this.InDesignTime)
            {
                DeviceSelector d = new DeviceSelector(this.Widget);
                int result = (int) d.ShowDialog();
            }
        }


        protected override void RenderContents(HtmlTextWriter output)
        {
            base.RenderContents(output);
        }

        




        /// <summary>
        /// Handles the second request made by an img whose src came from the ByteStream branch of
        /// AddAttributesToRender. Only the control whose ID matches VBWidgetWebID exports, so other
        /// instances on the same page ignore the request. ExportWidget then streams the image and
        /// ends the response, so the page's HTML is never sent for that request.
        /// </summary>
        private void ByteStream_PreRender(object sender, EventArgs e)
        {
            
            if (this.ImageFileMode == SolvoTro.IxsaVex.Charting.ImageFileMode.ByteStream)
            {
                if(this.Page.Request.QueryString["VBWidgetWebID"] != null)
                {
                    string id = this.Page.Request.QueryString["VBWidgetWebID"];
				    
                    // check whether this control is active
                    if (id != this.ID) return;

                    this.ExportWidget((int)this.Width.Value, (int)this.Height.Value);
                }
            }

        }
            
        
        /// <summary>
        /// Refreshes the designer's HTML. It does nothing outside design time or without an
        /// attached designer.
        /// </summary>
        public void RegenDesignTimeHtml()
        {
            if (this.InDesignTime)
                if (this.controlDesigner != null)
                    this.controlDesigner.UpdateDesignTimeHtml();
        }


        /// <summary>
        /// Cleanup uses the active delete count and minimum age, possibly updated during rendering,
        /// together with the folder and prefix used to name the files.
        /// </summary>
        protected override void OnUnload(EventArgs e)
        {
            SolvoTro.IxsaVex.Charting.WebControlHelper.OnUnload (this.RunTimeImagesFolderLocation, this.Context, this.runTimeImageDir, this.tempFilePrefix, this.propLogDeletedFiles, this.deleteLogFileName, this.activeMinutesOld, this.activeFilesToDelete, this.InDesignTime, this.ImageFileMode, this.propDeleteASPNetTempFiles, this.propDeleteASPNetTempFileMode);
            
            base.OnUnload (e);
        }

        
        /// <summary>
        /// Serializes the widget's properties into view state under the given key. The bytes are
        /// encoded as Base64 text to make a string.
        /// </summary>
        public void SaveToViewState(string name, TemplateWidgetFlags flags)
        {
            if (this.theWidget != null)
            {
                MemoryStream stream = new MemoryStream();
		        this.theWidget.WriteWidgetProperties(stream,flags);
                // ToArray returns only the bytes written, and Base64 keeps any byte value intact.
                byte[] byteArray = stream.ToArray();
                string sSubState = Convert.ToBase64String(byteArray);

                // Saving again under the same name overwrites the earlier value.
                this.ViewState[name] = sSubState;
            }
        }
    
        /// <summary>
        /// Saves with every ignore flag cleared.
        /// </summary>
        public void SaveToViewState(string name)
        {
            TemplateWidgetFlags x = new TemplateWidgetFlags();
            x.SetAllIgnoreFlags(false);
            this.SaveToViewState(name, x);
        }
    

        /// <summary>
        /// Restores properties saved by SaveToViewState under the same name. A missing or empty
        /// entry leaves the widget unchanged. The flags should match the ones used when saving.
        /// </summary>
        public void LoadFromViewState(string name, TemplateWidgetFlags flags)
        {
            if (this.theWidget != null)
            {
                string sSubState = "";
                sSubState = (string)this.ViewState[name];
                if (sSubState != null && sSubState.Length > 0)
                {
                    byte[] byteArray = Convert.FromBase64String(sSubState);
                    MemoryStream stream = new MemoryStream();
                    stream.Write(byteArray, 0, byteArray.Length);
                    this.theWidget.ReadWidgetProperties(stream, flags);
                }
            }
        }
        
        /// <summary>
        /// Loads with every ignore flag cleared, to match the one-argument SaveToViewState.
        /// </summary>
        public void LoadFromViewState(string name)
        {
            TemplateWidgetFlags fl = new TemplateWidgetFlags();
            fl.SetAllIgnoreFlags(false);
            this.LoadFromViewState(name, fl);
        }

    
        
    }
}

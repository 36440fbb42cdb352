/*
 * Bundles six CageWall objects, a Rotation and an outline Line into one chart property object, and
 * passes their changes upward. The constructor creates each child and subscribes
 * PropertyChangedHandler to it, so a change inside a wall, the rotation or the outline is raised
 * again as this object's own PropertyChangedEvent; the finalizer detaches those handlers.
 * WallThickness is the only value held directly, and setting it requests a layout recalculation.
 * State is saved and restored in two ways: in sequence through XmlTextWriter/XmlTextReader in a
 * fixed element order, and through XmlNode trees, where each element is optional and
 * flags.IgnoreCage skips the whole cage.
 */
using System;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Design;
using System.Xml;
using System.Security.Cryptography;
using System.Web.UI;

using SolvoTro.IxsaVex.Engine3D;
namespace SolvoTro.IxsaVex.Charting
{
	[TypeConverter(typeof(CageConverter))]
	[Description("Expand to see 3D properties")]
	[Browsable(true)]
	public class Cage : PropertyObject
	{
		#region Properties
		/// <summary>
		/// Each wall property is get-only and marked for content serialization, so designers and
		/// page persistence save the wall's inner properties rather than replacing the CageWall
		/// instance itself.
		/// </summary>
		[
			ReadOnly(true),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
			Browsable(true),
			NotifyParentProperty(true),
			Description("Expand to see properties for bottom wall of cage."),
			PersistenceMode(PersistenceMode.InnerDefaultProperty)
		]
		public CageWall WallBottom { get { return propWallBottom;				} }
		[
			ReadOnly(true),
			Browsable(true),
			PersistenceMode(PersistenceMode.InnerDefaultProperty),
			NotifyParentProperty(true),
			Description("Expand to see properties for back wall of cage."),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
		]
		public CageWall WallBack { get { return propWallBack;					} }
		[
			Browsable(true),
			NotifyParentProperty(true),
			ReadOnly(true),
			Description("Expand to see properties for right wall of cage."),
			PersistenceMode(PersistenceMode.InnerDefaultProperty),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
		]
		public CageWall WallRight { get { return propWallRight;				} }
		[
			NotifyParentProperty(true),
			Browsable(true),
			PersistenceMode(PersistenceMode.InnerDefaultProperty),
			ReadOnly(true),
			Description("Expand to see properties for front wall of cage."),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
		]
		public CageWall WallFront { get { return propWallFront;				} }
		[
			NotifyParentProperty(true),
			Description("Expand to see properties for left wall of cage."),
			PersistenceMode(PersistenceMode.InnerDefaultProperty),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
			Browsable(true),
			ReadOnly(true)
		]
		public CageWall WallLeft { get { return propWallLeft;					} }
		[
			Description("Expand to see properties for top wall of cage."),
			NotifyParentProperty(true),
			PersistenceMode(PersistenceMode.InnerDefaultProperty),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
			Browsable(true),
			ReadOnly(true)
		]
		public CageWall WallTop { get { return propWallTop;						} }
		/// <summary>
		/// Rotation offers a pop-up RotationEditor as well as expandable sub-properties; the
		/// Rotation instance stays fixed and only its contents change.
		/// </summary>
		[
			ReadOnly(true),
			Browsable(true),
			Description("Expand to see the rotation properties or click button to pop up rotation editor."),
			PersistenceMode(PersistenceMode.InnerDefaultProperty),
			Editor( typeof(RotationEditor),typeof(UITypeEditor)),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
			Category("Rotation"),
			NotifyParentProperty(true)
		]
		public Rotation Rotation  { get { return propRotation; }}
		[
			NotifyParentProperty(true),
			Browsable(true),
			DefaultValue(8f),
			Description("Thickness to apply to all cage walls (device units, values 0 thru n).")
		]
		public int WallThickness
		{
			get{return propWallThickness;}
			// Stores the value as given and calls FireRecalcLayoutEvent on every assignment,
			// including one that repeats the current value.
			set
			{
				propWallThickness = value;
				FireRecalcLayoutEvent();
			}
		}

		[
			Description("Expand to see line properties for edges of the cage."),
			ReadOnly(true),
			PersistenceMode(PersistenceMode.InnerDefaultProperty),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
			Browsable(true),
			NotifyParentProperty(true)
		] 
		public Line Outline{ get { return propOutline; }}
		#endregion

		#region data members
		/// <summary>
		/// The six walls and the outline stay null until the constructor runs; propRotation is
		/// created here at declaration but is wired to PropertyChangedHandler in the constructor
		/// like the others.
		/// </summary>
		CageWall propWallBottom		= null;
		CageWall propWallBack		= null;
		CageWall propWallRight		= null;
		CageWall propWallFront		= null;
		CageWall propWallLeft		= null;
		CageWall propWallTop		= null;
		internal Rotation propRotation		= new Rotation();
		internal int propWallThickness	= 8;
		internal Line propOutline		= null;
		#endregion

		#region Constructor
		public Cage()
		{
			// Bottom, back and left walls start visible, while right, front and top start hidden;
			// the flag goes straight to the CageWall field, so no layout event is raised during
			// construction.
			propWallBottom	= new CageWall(true);
			propWallBack	= new CageWall(true);
			propWallRight	= new CageWall(false);
			propWallFront	= new CageWall(false);
			propWallLeft	= new CageWall(true);
			propWallTop		= new CageWall(false);
			propOutline		= new Line();

			// With all eight children subscribed, an edit to any nested property travels up a
			// chain: for example, a change to a wall's InteriorBackground passes through
			// CageWall.PropertyChangedHandler and then through this handler.
			propWallBottom.PropertyChangedEvent	+= new PropertyChangedEventHandler(PropertyChangedHandler);
			propWallBack.PropertyChangedEvent	+= new PropertyChangedEventHandler(PropertyChangedHandler);
			propWallRight.PropertyChangedEvent	+= new PropertyChangedEventHandler(PropertyChangedHandler);
			propWallFront.PropertyChangedEvent	+= new PropertyChangedEventHandler(PropertyChangedHandler);
			propWallLeft.PropertyChangedEvent	+= new PropertyChangedEventHandler(PropertyChangedHandler);
			propWallTop.PropertyChangedEvent	+= new PropertyChangedEventHandler(PropertyChangedHandler);
			propRotation.PropertyChangedEvent	+= new PropertyChangedEventHandler(PropertyChangedHandler);
			propOutline.PropertyChangedEvent	+= new PropertyChangedEventHandler(PropertyChangedHandler);
		}
		/// <summary>
		/// Removing a newly built delegate works because delegates compare equal when they target
		/// the same method on the same instance.
		/// </summary>
		~Cage()
		{
			propWallBottom.PropertyChangedEvent	-= new PropertyChangedEventHandler(PropertyChangedHandler);
			propWallBack.PropertyChangedEvent	-= new PropertyChangedEventHandler(PropertyChangedHandler);
			propWallRight.PropertyChangedEvent	-= new PropertyChangedEventHandler(PropertyChangedHandler);
			propWallFront.PropertyChangedEvent	-= new PropertyChangedEventHandler(PropertyChangedHandler);
			propWallLeft.PropertyChangedEvent	-= new PropertyChangedEventHandler(PropertyChangedHandler);
			propWallTop.PropertyChangedEvent	-= new PropertyChangedEventHandler(PropertyChangedHandler);
			propRotation.PropertyChangedEvent	-= new PropertyChangedEventHandler(PropertyChangedHandler);
			propOutline.PropertyChangedEvent	-= new PropertyChangedEventHandler(PropertyChangedHandler);
		}
		#endregion Constructor
		
		#region Methods
		/// <summary>
		/// Returns the cage wall of the specified surface
		/// </summary>
		/// <param name="surface">The cage surface to get</param>
		/// <returns>The cage surface</returns>
		public CageWall GetCageWall( SolvoTro.IxsaVex.Engine3D.Surface surface )
		{
			CageWall result = null;
			// Top and any value not listed fall through to the default branch, so every input
			// yields a wall; for example, (Surface)99 returns WallTop.
			switch( surface )
			{
				case SolvoTro.IxsaVex.Engine3D.Surface.Bottom:
					result = WallBottom;
					break;
				case SolvoTro.IxsaVex.Engine3D.Surface.Back:
					result = WallBack;
					break;
				case SolvoTro.IxsaVex.Engine3D.Surface.Right:
					result = WallRight;
					break;
				case SolvoTro.IxsaVex.Engine3D.Surface.Front:
					result = WallFront;
					break;
				case SolvoTro.IxsaVex.Engine3D.Surface.Left:
					result = WallLeft;
					break;
				case SolvoTro.IxsaVex.Engine3D.Surface.Top:
				default:
					result = WallTop;
					break;
			}

			return result;
		}

		/// <summary>
		/// Passes the child's PropertyEventArgs on unchanged, so listeners on the cage receive the
		/// same arguments that the wall, rotation or outline raised.
		/// </summary>
		protected void PropertyChangedHandler(object sender, PropertyEventArgs e)
		{
			FirePropertyChangedEvent(e);
		}
		#endregion Methods

		#region Serialization		
		/// <summary>
		/// Writes wallThickness first, then the walls in the order bottom, back, front, left,
		/// right, top, then rotation and outline. SerializeFromElement reads in exactly this order,
		/// so the two methods must change together.
		/// </summary>
		protected override void SerializeToElement( System.Xml.XmlTextWriter writer, TemplateFlags flags )
		{
			// Any exception stops writing at that point and is discarded, so the writer holds only
			// the elements written before the failure.
			try
			{
				writer.WriteElementString( "wallThickness", WallThickness.ToString() );
				WallBottom.SerializeToTemplate( writer, flags, "wallBottom" );
				WallBack.SerializeToTemplate( writer, flags, "wallBack" );
				WallFront.SerializeToTemplate( writer, flags, "wallFront" );
				WallLeft.SerializeToTemplate( writer, flags, "wallLeft" );
				WallRight.SerializeToTemplate( writer, flags, "wallRight" );
				WallTop.SerializeToTemplate( writer, flags, "wallTop" );
				this.Rotation.SerializeToTemplate( writer, flags, "rotation" );
				this.Outline.SerializeToTemplate( writer, flags, "outline" );
			}
			catch( Exception )
			{
			}
		}

		/// <summary>
		/// Reads in sequence with ReadElementString, which expects the named element to come next
		/// in the stream. An element that is missing or out of order throws; the exception is
		/// caught, and every part after it keeps its previous values.
		/// </summary>
		protected override void SerializeFromElement( System.Xml.XmlTextReader reader, TemplateFlags flags )
		{
			try
			{
				// The value passes through the WallThickness setter, which raises a layout
				// recalculation. Text that Convert.ToInt32 cannot parse throws, which ends the
				// whole read.
				WallThickness = Convert.ToInt32( reader.ReadElementString( "wallThickness" ) );
				WallBottom.SerializeFromTemplate( reader, flags, "wallBottom" );
				WallBack.SerializeFromTemplate( reader, flags, "wallBack" );
				WallFront.SerializeFromTemplate( reader, flags, "wallFront" );
				WallLeft.SerializeFromTemplate( reader, flags, "wallLeft" );
				WallRight.SerializeFromTemplate( reader, flags, "wallRight" );
				WallTop.SerializeFromTemplate( reader, flags, "wallTop" );
				this.Rotation.SerializeFromTemplate( reader, flags, "rotation" );
				this.Outline.SerializeFromTemplate( reader, flags, "outline" );
			}
			catch( Exception )
			{
			}
		}

		protected override void WriteToXmlNode( XmlDocument doc, TemplateFlags flags, XmlElement element )
		{
			try
			{
				// When IgnoreCage is set, nothing is appended and the element stays as the caller
				// passed it.
				if ( flags.IgnoreCage ) return;
				
				// wallThickness is left out whenever XmlHelper.IgnoreDefaultValue returns true for
				// this property.
				if ( !XmlHelper.IgnoreDefaultValue( flags, this, "WallThickness" ) )
					XmlHelper.WriteElementString( doc, element, "wallThickness", WallThickness.ToString() );

				// Each child builds its own node under the given tag name. A null return appends
				// nothing, which ReadFromXmlNode accepts because it checks that each element
				// exists before reading it.
				XmlNode node = null;
				node = WallBottom.WriteProperties( doc, flags, "wallBottom" );
				if ( node != null )
					element.AppendChild( node );
				node = WallBack.WriteProperties( doc, flags, "wallBack" );
				if ( node != null )
					element.AppendChild( node );
				node = WallFront.WriteProperties( doc, flags, "wallFront" );
				if ( node != null )
					element.AppendChild( node );
				node = WallLeft.WriteProperties( doc, flags, "wallLeft" );
				if ( node != null )
					element.AppendChild( node );
				node = WallRight.WriteProperties( doc, flags, "wallRight" );
				if ( node != null )
					element.AppendChild( node );
				node = WallTop.WriteProperties( doc, flags, "wallTop" );
				if ( node != null )
					element.AppendChild( node );
				node = this.Rotation.WriteProperties( doc, flags, "rotation" );
				if ( node != null )
					element.AppendChild( node );
				node = Outline.WriteProperties( doc, flags, "outline" );
				if ( node != null )
					element.AppendChild( node );
			}
			catch( Exception )
			{
			}
		}

		/// <summary>
		/// Unlike SerializeFromElement, each lookup here is by name, so element order does not
		/// matter and an absent element leaves that part's current value in place.
		/// </summary>
		protected override void ReadFromXmlNode( XmlNode node, TemplateFlags flags )
		{
			try
			{
				if ( flags.IgnoreCage ) return;
				
				// The value read goes through the WallThickness setter and so triggers a layout
				// recalculation.
				if ( XmlHelper.DoesElementExist( node, "wallThickness" ) )
					WallThickness = XmlHelper.ReadElementInt( node, "wallThickness" );

				if ( XmlHelper.DoesElementExist( node, "wallBottom" ) )
					WallBottom.ReadProperties( XmlHelper.GetChildNode( node, "wallBottom" ), flags );
				if ( XmlHelper.DoesElementExist( node, "wallBack" ) )
					WallBack.ReadProperties( XmlHelper.GetChildNode( node, "wallBack" ), flags );
				if ( XmlHelper.DoesElementExist( node, "wallFront" ) )
					WallFront.ReadProperties( XmlHelper.GetChildNode( node, "wallFront" ), flags );
				if ( XmlHelper.DoesElementExist( node, "wallLeft" ) )
					WallLeft.ReadProperties( XmlHelper.GetChildNode( node, "wallLeft" ), flags );
				if ( XmlHelper.DoesElementExist( node, "wallRight" ) )
					WallRight.ReadProperties( XmlHelper.GetChildNode( node, "wallRight" ), flags );
				if ( XmlHelper.DoesElementExist( node, "wallTop" ) )
					WallTop.ReadProperties( XmlHelper.GetChildNode( node, "wallTop" ), flags );
				if ( XmlHelper.DoesElementExist( node, "rotation" ) )
					this.Rotation.ReadProperties( XmlHelper.GetChildNode( node, "rotation" ), flags );
				if ( XmlHelper.DoesElementExist( node, "outline" ) )
					Outline.ReadProperties( XmlHelper.GetChildNode( node, "outline" ), flags );

			}
			catch( Exception )
			{
			}
		}

		#endregion Serialization
	}
}

/*
 * Describes one wall of the 3D cage: whether it is shown, plus separate backgrounds for its
 * interior and exterior faces. Changes inside either Background are passed on through
 * PropertyChangedHandler as this wall's own PropertyChangedEvent, which Cage then passes upward in
 * turn; the finalizer detaches those handlers. Like Cage, it persists itself either as a fixed
 * sequence of elements through XmlTextWriter/XmlTextReader or as optional named child nodes of an
 * XmlNode.
 */
using System;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Xml;
using System.Security.Cryptography;
using System.Web.UI;

namespace SolvoTro.IxsaVex.Charting
{
	[TypeConverter(typeof(CageWallConverter))]
	[Description("Expand to see 3D properties")]
	[Browsable(true)]
	public class CageWall : PropertyObject
	{
		#region Properties
		[
			DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
			Browsable(true),
			ReadOnly(true),
			Description("Expand to see properties for interior side of cage wall."),
			PersistenceMode(PersistenceMode.InnerDefaultProperty),
			NotifyParentProperty(true)
		]
		public Background InteriorBackground { get { return propInteriorBackground;	} }
		[
			ReadOnly(true),
			Description("Expand to see properties for exterior side of cage wall."),
			PersistenceMode(PersistenceMode.InnerDefaultProperty),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
			Browsable(true),
			NotifyParentProperty(true)
		]
		public Background ExteriorBackground { get { return propExteriorBackground; } }
		/// <summary>
		/// IsVisible is serialized as a plain value, while the two backgrounds are serialized by
		/// content.
		/// </summary>
		[ 
			NotifyParentProperty(true),
			Description("Set to true to turn wall on and false to hide the wall."),
			Browsable(true),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public bool IsVisible
		{
			get{ return propIsVisible; }
			// Every assignment calls FireRecalcLayoutEvent, even one that repeats the current
			// value; the constructor sets the field directly, so creating a wall raises no event.
			set
			{
				propIsVisible = value;
				FireRecalcLayoutEvent();
			}
		}

		#endregion
		#region data members
		private bool propIsVisible;
		Background propInteriorBackground	= null;
		Background propExteriorBackground	= null;
		#endregion
		#region Constructor
		/// <summary>
		/// bIsVisible sets the starting visibility; Cage passes true for the bottom, back and left
		/// walls and false for the rest.
		/// </summary>
		public CageWall( bool bIsVisible )
		{
			propInteriorBackground				= new Background();
			propInteriorBackground.PropertyChangedEvent	+= new PropertyChangedEventHandler(PropertyChangedHandler);
			propExteriorBackground				= new Background();
			propExteriorBackground.PropertyChangedEvent	+= new PropertyChangedEventHandler(PropertyChangedHandler);
			this.propIsVisible					= bIsVisible;
		}
		/// <summary>
		/// Detaching with new delegate instances works because a delegate with the same target and
		/// method compares equal to the one added.
		/// </summary>
		~CageWall()
		{
			propInteriorBackground.PropertyChangedEvent	-= new PropertyChangedEventHandler(PropertyChangedHandler);
			propExteriorBackground.PropertyChangedEvent	-= new PropertyChangedEventHandler(PropertyChangedHandler);
		}
		#endregion Constructor

		#region Methods
		protected void PropertyChangedHandler(object sender, PropertyEventArgs e)
		{
			FirePropertyChangedEvent(e);
		}
		#endregion Methods

		#region Serialization		
		/// <summary>
		/// Writes isVisible, interiorBackground and exteriorBackground in that order;
		/// SerializeFromElement must read them in the same order.
		/// </summary>
		protected override void SerializeToElement( System.Xml.XmlTextWriter writer, TemplateFlags flags )
		{
			try
			{
				writer.WriteElementString( "isVisible", IsVisible.ToString() );
				this.InteriorBackground.SerializeToTemplate( writer, flags, "interiorBackground" );
				this.ExteriorBackground.SerializeToTemplate( writer, flags, "exteriorBackground" );
			}
			catch( Exception )
			{
			}
		}

		protected override void SerializeFromElement( System.Xml.XmlTextReader reader, TemplateFlags flags )
		{
			try
			{
				// Convert.ToBoolean accepts the "True"/"False" text that bool.ToString writes,
				// ignoring case. Any other text throws; the exception is caught, and both
				// backgrounds are left unread.
				IsVisible = Convert.ToBoolean( reader.ReadElementString( "isVisible" ) );
				this.InteriorBackground.SerializeFromTemplate( reader, flags, "interiorBackground" );
				this.ExteriorBackground.SerializeFromTemplate( reader, flags, "exteriorBackground" );
			}
			catch( Exception )
			{
			}
		}

		/// <summary>
		/// There is no IgnoreCage check here; when Cage is written with that flag, it returns
		/// before it reaches its walls.
		/// </summary>
		protected override void WriteToXmlNode( XmlDocument doc, TemplateFlags flags, XmlElement element )
		{
			try
			{
				if ( !XmlHelper.IgnoreDefaultValue( flags, this, "IsVisible" ) )
					XmlHelper.WriteElementString( doc, element, "isVisible", IsVisible.ToString() );

				XmlNode node = null;
				node = InteriorBackground.WriteProperties( doc, flags, "interiorBackground" );
				if ( node != null )
					element.AppendChild( node );
				node = ExteriorBackground.WriteProperties( doc, flags, "exteriorBackground" );
				if ( node != null )
					element.AppendChild( node );
			}
			catch( Exception )
			{
			}
		}

		/// <summary>
		/// Each element is looked up by name and is optional. A missing isVisible keeps the current
		/// visibility, while a present one goes through the setter and raises a layout
		/// recalculation.
		/// </summary>
		protected override void ReadFromXmlNode( XmlNode node, TemplateFlags flags )
		{
			try
			{
				if ( XmlHelper.DoesElementExist( node, "isVisible" ) )
					IsVisible = XmlHelper.ReadElementBoolean( node, "isVisible" );
				
				if ( XmlHelper.DoesElementExist( node, "interiorBackground" ) )
					InteriorBackground.ReadProperties( XmlHelper.GetChildNode( node, "interiorBackground" ), flags );
				if ( XmlHelper.DoesElementExist( node, "exteriorBackground" ) )
					ExteriorBackground.ReadProperties( XmlHelper.GetChildNode( node, "exteriorBackground" ), flags );

			}
			catch( Exception )
			{
			}
		}

		#endregion Serialization
	}
}

// Stand-in for the diagram core's styles (namespaces Nevron.GraphicsCore and Nevron.Diagram): text, fill,
// stroke and background styles, and the style of a styleable element, composed from its own style and its
// document's. Only the parts the commands read and change are modelled; nothing is drawn with them but the
// fill and stroke colours.
using System;
using System.ComponentModel;
using System.Drawing;

using Nevron.GraphicsCore;

namespace Nevron.GraphicsCore
{
	/// <summary>A font style.</summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NFontStyle : ICloneable
	{
		internal string m_Name = "Arial";
		internal float m_Size = 9;
		internal FontStyle m_Style = FontStyle.Regular;

		public string Name { get { return m_Name; } set { m_Name = value; } }
		public float Size { get { return m_Size; } set { m_Size = value; } }
		public FontStyle Style { get { return m_Style; } set { m_Style = value; } }

		public object Clone()
		{
			return MemberwiseClone();
		}
	}

	/// <summary>How text is placed in its box.</summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NStringFormatStyle : ICloneable
	{
		internal HorzAlign m_HorzAlign = HorzAlign.Center;
		internal VertAlign m_VertAlign = VertAlign.Center;

		public HorzAlign HorzAlign { get { return m_HorzAlign; } set { m_HorzAlign = value; } }
		public VertAlign VertAlign { get { return m_VertAlign; } set { m_VertAlign = value; } }

		public object Clone()
		{
			return MemberwiseClone();
		}
	}

	/// <summary>A text style: font and format.</summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NTextStyle : ICloneable
	{
		internal NFontStyle m_FontStyle = new NFontStyle();
		internal NStringFormatStyle m_StringFormatStyle = new NStringFormatStyle();

		public NFontStyle FontStyle { get { return m_FontStyle; } set { m_FontStyle = value; } }
		public NStringFormatStyle StringFormatStyle { get { return m_StringFormatStyle; } set { m_StringFormatStyle = value; } }

		public object Clone()
		{
			NTextStyle copy = (NTextStyle)MemberwiseClone();
			copy.m_FontStyle = (NFontStyle)m_FontStyle.Clone();
			copy.m_StringFormatStyle = (NStringFormatStyle)m_StringFormatStyle.Clone();
			return copy;
		}
	}

	/// <summary>A solid fill.</summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NFillStyle : ICloneable
	{
		internal Color m_Color = Color.White;

		public NFillStyle()
		{
		}

		public NFillStyle(Color color)
		{
			m_Color = color;
		}

		public Color Color { get { return m_Color; } set { m_Color = value; } }

		public object Clone()
		{
			return MemberwiseClone();
		}
	}

	/// <summary>A solid stroke.</summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NStrokeStyle : ICloneable
	{
		internal Color m_Color = Color.Black;
		internal float m_Width = 1;

		public NStrokeStyle()
		{
		}

		public NStrokeStyle(float width, Color color)
		{
			m_Width = width;
			m_Color = color;
		}

		public Color Color { get { return m_Color; } set { m_Color = value; } }
		public float Width { get { return m_Width; } set { m_Width = value; } }

		public object Clone()
		{
			return MemberwiseClone();
		}
	}

	/// <summary>A document background: a fill.</summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NBackgroundStyle : ICloneable
	{
		internal NFillStyle m_FillStyle = new NFillStyle(Color.White);

		public NFillStyle FillStyle { get { return m_FillStyle; } set { m_FillStyle = value; } }

		public object Clone()
		{
			NBackgroundStyle copy = (NBackgroundStyle)MemberwiseClone();
			copy.m_FillStyle = (NFillStyle)m_FillStyle.Clone();
			return copy;
		}
	}
}

namespace Nevron.Diagram
{
	/// <summary>An element with a style of its own, composed with the styles it inherits.</summary>
	public interface INStyleable
	{
		NStyle Style { get; set; }
		NTextStyle ComposeTextStyle();
		NFillStyle ComposeFillStyle();
		NStrokeStyle ComposeStrokeStyle();
		NShadowStyle ComposeShadowStyle();
		NArrowheadStyle ComposeStartArrowheadStyle();
		NArrowheadStyle ComposeEndArrowheadStyle();
		NBridgeStyle ComposeBridgeStyle();
		NInteractivityStyle ComposeInteractivityStyle();
	}

	/// <summary>The styles set on one element; a null style is inherited.</summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NStyle : ICloneable
	{
		internal NTextStyle m_TextStyle;
		internal NFillStyle m_FillStyle;
		internal NStrokeStyle m_StrokeStyle;

		public NTextStyle TextStyle { get { return m_TextStyle; } set { m_TextStyle = value; } }
		public NFillStyle FillStyle { get { return m_FillStyle; } set { m_FillStyle = value; } }
		public NStrokeStyle StrokeStyle { get { return m_StrokeStyle; } set { m_StrokeStyle = value; } }
		public NShadowStyle ShadowStyle { get; set; }
		public NArrowheadStyle StartArrowheadStyle { get; set; }
		public NArrowheadStyle EndArrowheadStyle { get; set; }
		public NBridgeStyle BridgeStyle { get; set; }
		public NInteractivityStyle InteractivityStyle { get; set; }

		/// <summary>A copy whose parts are copies.</summary>
		public object Clone()
		{
			return Nevron.Reflection.NReflector.DeepClone(this);
		}

		/// <summary>The fill style set on the element itself, or null.</summary>
		public static NFillStyle GetFillStyle(INStyleable styleable)
		{
			return styleable.Style == null ? null : styleable.Style.m_FillStyle;
		}

		/// <summary>The stroke style set on the element itself, or null.</summary>
		public static NStrokeStyle GetStrokeStyle(INStyleable styleable)
		{
			return styleable.Style == null ? null : styleable.Style.m_StrokeStyle;
		}

		/// <summary>The text style set on the element itself, or null.</summary>
		public static NTextStyle GetTextStyle(INStyleable styleable)
		{
			return styleable.Style == null ? null : styleable.Style.m_TextStyle;
		}
	}

	/// <summary>A shadow behind a shape.</summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NShadowStyle : ICloneable
	{
		public bool Visible { get; set; }
		public Color Color { get; set; } = Color.Gray;
		public float Offset { get; set; } = 3;

		public object Clone()
		{
			return MemberwiseClone();
		}
	}

	public enum ArrowheadShape
	{
		None,
		Arrow,
		Circle,
		Diamond
	}

	/// <summary>An arrowhead at an end of a 1D shape.</summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NArrowheadStyle : ICloneable
	{
		public ArrowheadShape Shape { get; set; }
		public float Size { get; set; } = 6;

		public object Clone()
		{
			return MemberwiseClone();
		}
	}

	/// <summary>How a 1D shape jumps over the ones it crosses.</summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NBridgeStyle : ICloneable
	{
		public bool Arc { get; set; }
		public float Size { get; set; } = 6;

		public object Clone()
		{
			return MemberwiseClone();
		}
	}

	/// <summary>What a shape shows when the mouse is over it.</summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NInteractivityStyle : ICloneable
	{
		public string Tooltip { get; set; } = "";

		public object Clone()
		{
			return MemberwiseClone();
		}
	}

	/// <summary>What the user may do with a shape interactively.</summary>
	[Serializable]
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class NInteractionStyle : ICloneable
	{
		internal bool m_bShowHandles = true;
		internal bool m_bShowSelectors = true;

		public bool ShowHandles { get { return m_bShowHandles; } set { m_bShowHandles = value; } }
		public bool ShowSelectors { get { return m_bShowSelectors; } set { m_bShowSelectors = value; } }

		public object Clone()
		{
			return MemberwiseClone();
		}
	}
}

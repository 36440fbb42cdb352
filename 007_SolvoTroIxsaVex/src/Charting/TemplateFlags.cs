// Flags that say what a template or XML read/write takes in or leaves out, and the XML helpers that every
// chart object's Read/WriteProperties use.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Reflection;
using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>What a template read or write ignores. By default values equal to their [DefaultValue] are
	/// not written, and the optional axes, the cage, trends, quick layout and annotation layout are left out
	/// (Chart.GetAllChartPropertyFlags clears these).</summary>
	public class TemplateFlags
	{
		public bool IgnoreDefaults = true;
		public bool IgnoreCage = true;
		public bool IgnoreXPrimeAxis = true;
		public bool IgnoreYPrimeAxis = true;
		public bool Ignore3DXAxis = true;
		public bool Ignore3DYAxis = true;
		public bool Ignore3DZAxis = true;
		public bool IgnorePieAxis = true;
		public bool IgnoreAngularAxis = true;
		public bool IgnoreRadialAxis = true;
		public bool IgnoreFunnelAxis = true;
		public bool IgnoreRadarAxis = true;
		public bool IgnoreTrends = true;
		public bool IgnoreQuickLayout = true;
		public bool IgnoreAnnotationLayout = true;
		public bool IgnoreYAxis;
		public bool IgnoreAnnotations;
		public bool IgnoreChartType;
		public bool IgnoreChartSize;
		public bool IgnoreChartProperties;
		public bool IgnoreGrid;
		public bool IgnoreGridSize;
		public bool IgnoreGridLocation;
		public bool IgnoreLegend;
		public bool IgnoreLegendSize;
		public bool IgnoreLegendLocation;
		public bool IgnoreSeriesName;
		public bool ClearAnnotations;
		public bool ReconcileAxisBeforeReadingProperties;

		/// <summary>Sets every Ignore flag to the state.</summary>
		public virtual void SetAllIgnoreFlags(bool state)
		{
			foreach (FieldInfo field in GetType().GetFields(BindingFlags.Public | BindingFlags.Instance))
			{
				if (field.FieldType == typeof(bool) && field.Name.StartsWith("Ignore"))
					field.SetValue(this, state);
			}
		}
	}

	/// <summary>Static helpers to write and read child elements of an XmlNode.</summary>
	public sealed class XmlHelper
	{
		private XmlHelper() { }

		public static XmlNode GetChildNode(XmlNode node, string name)
		{
			if (node == null)
				return null;
			foreach (XmlNode child in node.ChildNodes)
			{
				if (child.NodeType == XmlNodeType.Element && child.Name == name)
					return child;
			}
			return null;
		}

		public static bool DoesElementExist(XmlNode node, string name)
		{
			return GetChildNode(node, name) != null;
		}

		public static XmlElement WriteElementString(XmlDocument doc, XmlNode element, string name, string value)
		{
			XmlElement child = doc.CreateElement(name);
			child.InnerText = value == null ? "" : value;
			element.AppendChild(child);
			return child;
		}

		public static XmlElement WriteElement(XmlDocument doc, XmlNode element, string name, string value)
		{
			return WriteElementString(doc, element, name, value);
		}

		/// <summary>A known colour by name, any other as #AARRGGBB.</summary>
		public static XmlElement WriteElementColor(XmlDocument doc, XmlNode element, string name, Color color)
		{
			string text = color.IsNamedColor ? color.Name : "#" + color.ToArgb().ToString("X8");
			return WriteElementString(doc, element, name, text);
		}

		public static string ReadElementString(XmlNode node, string name)
		{
			XmlNode child = GetChildNode(node, name);
			return child == null ? "" : child.InnerText;
		}

		public static int ReadElementInt(XmlNode node, string name)
		{
			return Convert.ToInt32(ReadElementString(node, name), CultureInfo.CurrentCulture);
		}

		public static bool ReadElementBoolean(XmlNode node, string name)
		{
			return Convert.ToBoolean(ReadElementString(node, name), CultureInfo.CurrentCulture);
		}

		public static float ReadElementSingle(XmlNode node, string name)
		{
			return Convert.ToSingle(ReadElementString(node, name), CultureInfo.CurrentCulture);
		}

		public static double ReadElementDouble(XmlNode node, string name)
		{
			return Convert.ToDouble(ReadElementString(node, name), CultureInfo.CurrentCulture);
		}

		public static Color ReadElementColor(XmlNode node, string name)
		{
			string text = ReadElementString(node, name).Trim();
			if (text.StartsWith("#"))
				return Color.FromArgb(int.Parse(text.Substring(1), NumberStyles.HexNumber, CultureInfo.InvariantCulture));
			int argb;
			if (int.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out argb))
				return Color.FromArgb(argb);
			return Color.FromName(text);
		}

		/// <summary>True when the flags ignore defaults and the named property of obj holds its [DefaultValue].</summary>
		public static bool IgnoreDefaultValue(TemplateFlags flags, object obj, string propertyName)
		{
			if (flags == null || !flags.IgnoreDefaults || obj == null)
				return false;
			PropertyDescriptor pd = TypeDescriptor.GetProperties(obj)[propertyName];
			if (pd == null)
				return false;
			DefaultValueAttribute def = (DefaultValueAttribute)pd.Attributes[typeof(DefaultValueAttribute)];
			if (def == null)
				return false;
			object value = pd.GetValue(obj);
			if (value == null || def.Value == null)
				return value == def.Value;
			if (def.Value.GetType() != value.GetType())
			{
				try
				{
					return Convert.ChangeType(def.Value, value.GetType(), CultureInfo.InvariantCulture).Equals(value);
				}
				catch (Exception)
				{
					return false;
				}
			}
			return def.Value.Equals(value);
		}
	}
}

namespace SolvoTro.IxsaVex.Widgets
{
	/// <summary>The template flags of a widget: the chart's flags plus the widget's own.</summary>
	public class TemplateWidgetFlags : SolvoTro.IxsaVex.Charting.TemplateFlags
	{
		public bool IgnoreWidgetSize;
		public bool IgnoreWidgetProperties;
		public bool IgnoreDeviceLayout;
	}
}

/*
 * Serializes the web chart control through the Serialize it inherits from WinChartSerializer,
 * which adds a RegenDesignTimeHtml call only for this subclass. Deserializing goes to the
 * serializer of VBChartWeb's base type, and any exception is dropped without a report, which
 * leaves the result null.
 */
using System;
using System.ComponentModel.Design.Serialization;
using System.CodeDom;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Code serializer for the web chart control.
	/// </summary>
	public class WebChartSerializer : WinChartSerializer
	{
		public override object Deserialize(IDesignerSerializationManager manager, object codeDomObject) 
		{
			object retObject = null;

			try
			{
				CodeDomSerializer serializer = (CodeDomSerializer)manager.GetSerializer(typeof(VBChartWeb).BaseType, typeof(CodeDomSerializer));
				retObject = serializer.Deserialize(manager, codeDomObject);
			}
			catch (Exception)
			{
			}

			return retObject;
		}
	}
}

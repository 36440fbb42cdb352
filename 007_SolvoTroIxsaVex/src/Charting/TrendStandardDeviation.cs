using System;
using System.Collections;
using System.ComponentModel;
using System.Xml;

using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for TrendStandardDeviation.
	/// </summary>
	[CLSCompliant(true)]
	[Browsable(false), TypeConverter(typeof(TrendStandardDeviationConverter)), Description("Expand to see the Trend Standard Deviation Options")]
	public class TrendStandardDeviation : TrendBase
	{

		internal double propStdDev = 0;

		/// <summary>
		/// returns the Standard Deviation for this trend series.
		/// </summary>
		/// <returns>returns the Standard Deviation for this trend series.</returns>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), ReadOnly(true)]
		public double StandardDeviation
		{
			get
			{
				return propStdDev;
			}
		}

		internal double propMean = 0;

		/// <summary>
		/// returns the Mean for this trend series.
		/// </summary>
		/// <returns>returns the Mean for this trend series.</returns>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), ReadOnly(true)]
		public double Mean
		{
			get
			{
				return propMean;
			}
		}

		/// <summary>
		/// Defaults to one deviation; the setter ignores negative values.
		/// </summary>
		internal int propNumberOfDevs = 1;

		/// <summary>
		/// Gets/sets the number of standard deviations for this trend series.
		/// </summary>
		/// <returns>the number of standard deviations for this trend series.</returns>
		/// <remarks>
		/// must be 0 or greater.
		/// </remarks>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), ReadOnly(false)]
		public int NumberOfDevs
		{
			get
			{
				return propNumberOfDevs;
			}
			set
			{
				// A negative value is dropped silently and the old count stays.
				if (value >= 0)
				{
					propNumberOfDevs = value;
				}
			}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), ReadOnly(true)]
		public override TrendType Trendtype
		{
			get
			{
				return TrendType.StandardDeviation;
			}
		}

		/// <summary>
		/// Constructor for TrendStandardDeviation.
		/// </summary>
		public TrendStandardDeviation() : base()
		{
		}

		/// <summary>
		/// Constructor for TrendStandardDeviation.
		/// </summary>
		public TrendStandardDeviation(SeriesComponent seriesComp) : base(seriesComp)
		{
		}

		/// <summary>
		/// Constructor for TrendStandardDeviation.
		/// </summary>
		public TrendStandardDeviation(SeriesComponent seriesComp, int numberOfDevs) : base(seriesComp)
		{
			// Goes through the setter, so a negative numberOfDevs leaves the default of 1.
			NumberOfDevs = numberOfDevs;
		}

		/// <summary>
		/// RecalcTrend
		/// </summary>
		/// <remarks>
		/// Recalcs the values for the Standard Deviation trend.
		/// </remarks>
		protected override void RecalcTrend(int startDataPoint, int endDataPoint)
		{
			// Only data points that are visible between startDataPoint and endDataPoint, both ends
			// included, count toward the mean and deviation.
			double tmpTotal = 0;
			int tmpCount = 0;
			Series tmpSeries = seriesDrawing.GetSeries();

			// Each visible value is kept here, so the squared deviations can be summed once the
			// mean is known.
			ArrayList arList = new ArrayList();

			try
			{
				for (int i = startDataPoint; i <= endDataPoint; i++)
				{
					if (seriesDrawing.IsDataPointVisible(i))
					{
						tmpTotal += tmpSeries.GetValue(seriesComponent, i);
						tmpCount++;
						arList.Add(tmpSeries.GetValue(seriesComponent, i));
					}
				}

				// At least two visible points are needed, because the deviation divides by count
				// minus one.
				if (tmpCount > 1)
				{
					propMean = tmpTotal / tmpCount;
					tmpTotal = 0;
					for (int i = 0; i < arList.Count; i++)
					{
						arList[i] = Math.Pow(((double)arList[i]) - propMean, 2);
						tmpTotal += (double)arList[i];
					}

					// Sample deviation, dividing by count minus one. Example: values 2, 4, 6 give
					// a mean of 4, squared differences 4, 0, 4, and a deviation of sqrt(8 / 2) =
					// 2.
					propStdDev = Math.Sqrt(tmpTotal / (tmpCount - 1));
				}
				else
				{
					// With zero or one visible point, both the mean and the deviation are reset to
					// 0.
					propStdDev = 0;
					propMean = 0;
				}
			}
			catch (Exception )
			{
			}
		}

		/// <summary>
		/// GenerateDrawingObjects
		/// </summary>
		/// <remarks>
		/// Generates the drawing objects for the trend.
		/// </remarks>
		public override void GenerateDrawingObjects(ArrayList visObjList, AxisX xAxis, AxisY yAxis)
		{
			TrendVisualStandardDeviation tmpVisTrend = null;

			tmpVisTrend = new TrendVisualStandardDeviation(this, xAxis, yAxis);
			// Inserted at index 0 of the list, so it comes before the objects already there.
			visObjList.Insert(0, tmpVisTrend);
		}

		/// <summary>
		/// WriteToXmlNode
		/// </summary>
		/// <remarks>
		/// Writes the node(s) to the xml document.
		/// </remarks>
		protected override void WriteToXmlNode(XmlDocument doc, TemplateFlags flags, XmlElement element)
		{
			try
			{
				// The base fields are written first, then the deviation count is added to the same
				// element.
				base.WriteToXmlNode(doc, flags, element);

				XmlHelper.WriteElementString(doc, element, "numberOfDevs", NumberOfDevs.ToString());
			}
			catch (Exception )
			{
			}
		}

		/// <summary>
		/// ReadFromXmlNode
		/// </summary>
		/// <remarks>
		/// Reads the node(s) from the xml node.
		/// </remarks>
		protected override void ReadFromXmlNode(XmlNode node, TemplateFlags flags)
		{
			try
			{
				base.ReadFromXmlNode(node, flags);

				// An older template without this element keeps the current count, and a negative
				// stored value is ignored by the setter.
				if (XmlHelper.DoesElementExist(node, "numberOfDevs"))
				{
					NumberOfDevs = XmlHelper.ReadElementInt(node, "numberOfDevs");
				}
			}
			catch (Exception )
			{
			}
		}
	}
}

/*
 * Holds the markers generated for one series and drives their painting, hit testing and image-map
 * output. Subclasses fill markerList in GenerateDrawingObjects. The bar subclasses bound their
 * loop with CalcDataPointRange and build label text through CreateMarkerLabel. Paint then draws
 * every marker in layers, and the hit tests walk the same list.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Web.UI;

namespace SolvoTro.IxsaVex.Charting
{
	public class SeriesMarkerBase : VisualGridObject
	{
		internal ArrayList markerList = new ArrayList();
		internal SeriesDrawing seriesDrawing = null;
		internal Grid grid = null;

	
		
		public SeriesMarkerBase(Grid g, SeriesDrawing wrapper)
		{
			grid = g;
			seriesDrawing = wrapper;
		}

		public void CalcDataPointRange(int startDataPoint, int endDataPoint, 
			out int startAt, out int endAt, out int totalPoints)
		{
			startAt = 0;
			endAt = 0;

			// Example: with 10 data points, a range of 3 to 20 clamps to 3 to 9, which is 7
			// points, and any negative or reversed range means all 10. With no data points, endAt
			// becomes -1 and the count is at most 0, so loops run zero times.
			if(startDataPoint < 0 || endDataPoint < 0 ||
				endDataPoint < startDataPoint)
			{
				startAt = 0;
				endAt = seriesDrawing.MaxDataPoints - 1;
			}
			else
			{
				startAt = startDataPoint;
				endAt = Math.Min(endDataPoint, seriesDrawing.MaxDataPoints - 1);
			}

			totalPoints = (endAt - startAt + 1);
		}

		public virtual void GenerateDrawingObjects(
			int startDataPoint, int endDataPoint)
		{
		}

		public override void Paint(System.Windows.Forms.PaintEventArgs e)
		{
			try
			{
				// Drawn in layers over the whole list: all bodies, then symbols, error bars and
				// labels, so labels sit above every bar. An exception stops the remaining layers.
				foreach(MarkerBase marker in markerList)
				{
					marker.Paint(e);
				}

				if(seriesDrawing.SymbolsOn)
				{
					foreach(MarkerBase marker in markerList)
					{
						marker.PaintSymbols(e);
					}
				}

				bool isErrorBarXEnabled = grid.ErrorBarX.IsEnabled();
				bool isErrorBarYEnabled = grid.ErrorBarY.IsEnabled();
				if(isErrorBarXEnabled || isErrorBarYEnabled)
				{
					foreach(MarkerBase marker in markerList)
					{
						if(isErrorBarXEnabled)
						{
							marker.PaintXErrorBar(e);
						}

						if(isErrorBarYEnabled)
						{
							marker.PaintYErrorBar(e);
						}
					}
				}

				if(seriesDrawing.MarkerLabelsOn)
				{
					foreach(MarkerBase marker in markerList)
					{
						marker.PaintLabels(e);
					}
				}
			}
			catch(Exception)
			{
			}
		}

		public override bool IsPointInObject(Point p)
		{
			bool isInMarker = false;

			foreach(MarkerBase marker in markerList)
			{
				if(marker.IsPointInObject(p))
				{
					isInMarker = true;
					break;
				}
			}

			return isInMarker;
		}

		public virtual bool IsPointInSeriesMarker(Point p)
		{
			return false;
		}

		public override bool IsPointInObject(Point p, MarkerMouseEventArgs markerArgs)
		{
			bool isInMarker = false;
			MarkerMouseEventArgs myArgs = new MarkerMouseEventArgs();
			Point myPt = new Point(0,0);
			// Every marker is tested with the same args, with no early exit.
			foreach(MarkerBase marker in markerList)
			{
				if(marker.IsPointInObject(p, markerArgs))
				{
					isInMarker = true;
					myArgs = markerArgs;
					myPt = p;
				}
			}

			if(isInMarker)
			{
				markerArgs = myArgs;
				p = myPt;
			}

			// The series-wide shape counts only when no marker is hit. The base version returns
			// false, so the args are filled here only for subclasses such as the area series.
			if(isInMarker == false)
			{
				isInMarker = IsPointInSeriesMarker(p);
				if(isInMarker)
				{
					Point pt = grid.ChartToGridCoords(p);
					markerArgs.SeriesDrawing = this.seriesDrawing;
					markerArgs.GridPoint = pt;
					grid.GetAxisValues(pt, markerArgs.AxisValues, seriesDrawing);
				}
			}
			
			return isInMarker;
		}

		protected string FormatDateLabel(double val,
			SeriesDrawing sw, AxisBase axis)
		{
			string markerLbl;
			DateTime dateTime;

			try
			{
				// The value is read as DateTime ticks; values outside DateTime's range fall back
				// to DateTime.MinValue.
				dateTime = new DateTime((long)val);
			}
			catch(Exception)
			{
				dateTime = DateTime.MinValue;
			}	
					
			if(axis.LabelFormatMask != null)
			{
				markerLbl = dateTime.ToString(axis.LabelFormatMask);
			}
			else
			{
				markerLbl = dateTime.ToString("M/d/yy hh:mm:ss tt");
			}

			return markerLbl;
		}

		protected void CreateMarkerLabel(double val, SeriesDrawing sw,
			AxisBase axis, ArrayList markerLabelData)
		{
			if(AxisMode.Date == axis.AxisMode)
			{
				string markerLbl = FormatDateLabel(val, sw, axis);
				markerLabelData.Add(markerLbl);
			}
			else
			{
				string markerLbl = null;
				// Appending to null yields just the formatted text, so each call adds exactly one
				// string.
				if(axis.LabelFormatMask != null)
				{
					markerLbl += val.ToString(axis.LabelFormatMask);
				}
				else
				{
					markerLbl += val.ToString();
				}

				markerLabelData.Add(markerLbl);
			}
		}

		public override void WriteImageMapInfo(HtmlTextWriter output)
		{
			foreach(MarkerBase marker in markerList)
			{
				marker.WriteImageMapInfo(output);
			}
		}
	}
}

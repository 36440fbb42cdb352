/*
 * Produces and reads designer code for a LiveVBChart by handing off to the CodeDom serializer
 * registered for its base type. Serialize takes the base output and, when the chart exists and the
 * output is a statement collection, appends per-series data statements from
 * WinChartSerializer.CodeGenSeriesComponent. It then appends a call that reconciles the chart data
 * and one that regenerates the design-time HTML. Deserialize relies on the base serializer alone.
 */
using System;
using System.Drawing.Design;
using System.ComponentModel.Design.Serialization;
using System.CodeDom;
using SolvoTro.IxsaVex;
using SolvoTro.IxsaVex.SeriesData;
using SolvoTro.IxsaVex.DataMaps;
using SolvoTro.IxsaVex.Databinding;

namespace SolvoTro.IxsaVex.Charting
{
	public class LiveWebChartSerializer : CodeDomSerializer
	{
		public override object Deserialize(IDesignerSerializationManager manager, object codeDomObject)
		{
			object outObj = null;

			try
			{
				// The base type's serializer does all the deserializing here; if it throws, the
				// exception is ignored and null goes back to the designer.
				CodeDomSerializer baseSerializer = (CodeDomSerializer)manager.GetSerializer(typeof(LiveVBChart).BaseType, typeof(CodeDomSerializer));
				outObj = baseSerializer.Deserialize(manager, codeDomObject);
			}
			catch (Exception)
			{
			}

			return outObj;
		}

		public override object Serialize(IDesignerSerializationManager manager, object value)
		{
			CodeDomSerializer baseSerializer = null;
			
			baseSerializer = (CodeDomSerializer)manager.GetSerializer(typeof(LiveVBChart).BaseType, typeof(CodeDomSerializer));
			Object outObj = null;
			
			try
			{
				// If base serialization throws, outObj stays null; since null is not a statement
				// collection, null is then returned.
				outObj = baseSerializer.Serialize(manager, value);
			}
			catch (Exception)
			{
			}

			// Without a chart there are no series to describe, so only the base output goes back.
			if (((LiveVBChart)value).Chart == null)
			{
				return outObj;
			}

			try
			{
				if (outObj is CodeStatementCollection)
				{
					CodeStatementCollection statements = (CodeStatementCollection)outObj;
					// Expression that refers to the component in generated code; each added
					// statement is built against it.
					CodeExpression chartRef = base.SerializeToReferenceExpression(manager, value);

					SeriesDrawingCollection drawings = null;

					LiveVBChart liveChart = (LiveVBChart)value;
					if (liveChart.Chart != null)
					{
						drawings = liveChart.Chart.SeriesDrawingList;
						GSDataProvider gsData = liveChart.Chart.OleDBConnect.OleDBDataProvider;
						
					}
					else return outObj;

					// For each drawing index i, the nine components X, Y, Z, Angle, Radius, Open,
					// Close, High and Low are tried in that order, and only non-null statements
					// are kept; for example, two drawings that each yield only X and Y add four
					// statements.
					for (int i = 0; i < drawings.Count; i++)
					{
						SeriesDrawing drawing = drawings[i];
						Series series = drawing.GetSeries();

						CodeStatement statement = null;

						statement = WinChartSerializer.CodeGenSeriesComponent(i, SeriesData.SeriesComponent.X, "X", series, chartRef);
						if (statement != null)
						{
							statements.Add(statement);
						}

						statement = WinChartSerializer.CodeGenSeriesComponent(i, SeriesData.SeriesComponent.Y, "Y", series, chartRef);
						if (statement != null)
						{
							statements.Add(statement);
						}

						statement = WinChartSerializer.CodeGenSeriesComponent(i, SeriesData.SeriesComponent.Z, "Z", series, chartRef);
						if (statement != null)
						{
							statements.Add(statement);
						}

						statement = WinChartSerializer.CodeGenSeriesComponent(i, SeriesData.SeriesComponent.Angle, "Angle", series, chartRef);
						if (statement != null)
						{
							statements.Add(statement);
						}

						statement = WinChartSerializer.CodeGenSeriesComponent(i, SeriesData.SeriesComponent.Radius, "Radius", series, chartRef);
						if (statement != null)
						{
							statements.Add(statement);
						}

						statement = WinChartSerializer.CodeGenSeriesComponent(i, SeriesData.SeriesComponent.Open, "Open", series, chartRef);
						if (statement != null)
						{
							statements.Add(statement);
						}

						statement = WinChartSerializer.CodeGenSeriesComponent(i, SeriesData.SeriesComponent.Close, "Close", series, chartRef);
						if (statement != null)
						{
							statements.Add(statement);
						}

						statement = WinChartSerializer.CodeGenSeriesComponent(i, SeriesData.SeriesComponent.High, "High", series, chartRef);
						if (statement != null)
						{
							statements.Add(statement);
						}

						statement = WinChartSerializer.CodeGenSeriesComponent(i, SeriesData.SeriesComponent.Low, "Low", series, chartRef);
						if (statement != null)
						{
							statements.Add(statement);
						}
					}

					// Finally, regenerate the chart display:
					CodeExpressionStatement statement2 = new CodeExpressionStatement();
					// The reconcile call comes after all series statements, so in the generated
					// code Chart.ReconcileDataAndRecalcForCodeGen runs once the data has been
					// assigned.
					CodePropertyReferenceExpression chartProp = new CodePropertyReferenceExpression(chartRef, "Chart");
					CodeMethodReferenceExpression reconcileMethod = new CodeMethodReferenceExpression(chartProp, "ReconcileDataAndRecalcForCodeGen");
					CodeMethodInvokeExpression expr = new CodeMethodInvokeExpression();
					expr.Method = reconcileMethod;
					statement2.Expression = expr;
					statements.Add(statement2);
					
					CodeExpressionStatement statement3 = new CodeExpressionStatement();
					// The last statement calls RegenDesignTimeHtml on the component itself, not on
					// its Chart, after the reconcile call.
					CodeMethodReferenceExpression reconcileMethod2 = new CodeMethodReferenceExpression(chartRef, "RegenDesignTimeHtml");
					CodeMethodInvokeExpression expr2 = new CodeMethodInvokeExpression();
					expr2.Method = reconcileMethod2;
					statement3.Expression = expr2;
					statements.Add(statement3);
				}
			}
			catch (Exception)
			{
			}
			// An exception part way through is ignored, so the collection can hold only some of
			// the added statements.
			return outObj;
		}
	}
}

/*
 * Writes and reads the designer code for both chart controls. Serialize first lets the serializer
 * of the control's base type produce the usual statements. It then appends a BindComponent or
 * Randomize call for each bound component of each series drawing, one call to
 * Chart.ReconcileDataAndRecalcForCodeGen, the label series bindings for the X-type axes and, for
 * the web subclass only, a RegenDesignTimeHtml call. The CodeGen helpers build those statements as
 * CodeDom trees and return null for a component that has no source, so callers add only non-null
 * results.
 */
using System;
using System.ComponentModel.Design.Serialization;
using System.CodeDom;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Code serializer for the Windows chart control.
	/// </summary>
	public class WinChartSerializer : CodeDomSerializer
	{
		/// <summary>
		/// Deserializing is handed to the serializer of the control's base type. Any failure is
		/// reported to the manager and null is returned.
		/// </summary>
		public override object Deserialize(IDesignerSerializationManager manager, object codeDomObject) 
		{
			object retObject = null;

			try
			{
				// The lookup uses the base type of VBChartWin, so the standard CodeDom handling of
				// the parent control does the actual reading.
				CodeDomSerializer serializer = (CodeDomSerializer)manager.GetSerializer(typeof(VBChartWin).BaseType, typeof(CodeDomSerializer));
				retObject = serializer.Deserialize(manager, codeDomObject);
			}
			catch (Exception e)
			{
				manager.ReportError(e);
			}

			return retObject;
		}

		public override object Serialize(IDesignerSerializationManager manager, object value) 
		{
			// Any value that is not a VBChartWeb is treated as a VBChartWin, and the casts further
			// down depend on that.
			bool boWin=true;
			if (value is VBChartWeb)
				boWin = false;
			

			CodeDomSerializer serializer = null;

			if (boWin)
				serializer = (CodeDomSerializer)manager.GetSerializer(typeof(VBChartWin).BaseType, typeof(CodeDomSerializer));
			else
				serializer = (CodeDomSerializer)manager.GetSerializer(typeof(VBChartWeb).BaseType, typeof(CodeDomSerializer));

	
			object retObject = null;

			try
			{
				// If the base serializer throws, retObject stays null after the error is reported.
				// The later test for a statement collection then fails, so nothing is appended.
				retObject = serializer.Serialize(manager, value);
			}
			catch (Exception e)
			{
				manager.ReportError(e);
			}


			// A control without a chart has no series to bind, so only the base statements are
			// returned.
			if (boWin)
			{
				if (((VBChartWin)value).Chart == null)
					return retObject;
			}
			else
			{
				if (((VBChartWeb)value).Chart == null)
					return retObject;
			}

			
			try
			{
				// Only a statement collection can take extra lines; any other result from the base
				// serializer is returned unchanged.
				if (retObject is CodeStatementCollection)
				{
					CodeStatementCollection statements = (CodeStatementCollection) retObject;
			
					// Every generated statement starts from this expression, which refers to the
					// control in the generated code.
					CodeExpression expression = base.SerializeToReferenceExpression(manager, value);

					SeriesDrawingCollection sDrawCollection = null;
					Series labelValues = null;

					if (boWin)
					{
						VBChartWin c = (VBChartWin)value;
						if (c.Chart != null)
						{
							sDrawCollection = c.Chart.SeriesDrawingList;
							CustomOleDBDataProvider coDataProvider = c.Chart.OleDBConnect.OleDBDataProvider;

							// The label series is taken from AxisX only, and the generated code
							// later assigns the same series to the other label axes as well.
							labelValues = c.Chart.Grid.AxisX.LabelSeries;
						}
					}
					else
					{
						VBChartWeb c = (VBChartWeb)value;
						if (c.Chart != null)
						{
							sDrawCollection = c.Chart.SeriesDrawingList;
							CustomOleDBDataProvider coDataProvider = c.Chart.OleDBConnect.OleDBDataProvider;

							labelValues = c.Chart.Grid.AxisX.LabelSeries;
						}
					}

					// The statements for drawing i follow the fixed order X, Y, Z, Angle, Radius,
					// Open, Close, High, Low, and i becomes the argument of GetSeriesDrawing. For
					// example, drawing 1 with X bound to "Date" and Y set to "@randomize" adds a
					// BindComponent(SeriesComponent.X, ..., "Date") line and then a
					// Randomize(SeriesComponent.Y, 5) line.
					for (int i=0; i<sDrawCollection.Count; i++)
					{
						SeriesDrawing sDraw = (SeriesDrawing)sDrawCollection[i];
						Series s = sDraw.GetSeries();

						CodeStatement stmt = null;

						// X
						stmt = CodeGenSeriesComponent(i, SeriesComponent.X,		"X", s, expression);
						if (stmt != null)
							statements.Add(stmt);

						// Y
						stmt = CodeGenSeriesComponent(i, SeriesComponent.Y,		"Y",	s, expression);
						if (stmt != null)
							statements.Add(stmt);

						// Z
						stmt =CodeGenSeriesComponent(i, SeriesComponent.Z,		"Z",	s, expression);
						if (stmt != null)
							statements.Add(stmt);

						// Angle
						stmt = CodeGenSeriesComponent(i, SeriesComponent.Angle,	"Angle",s, expression);
						if (stmt != null)
							statements.Add(stmt);

						// Radius
						stmt = CodeGenSeriesComponent(i, SeriesComponent.Radius,		"Radius",s, expression);
						if (stmt != null)
							statements.Add(stmt);

						// Open
						stmt = CodeGenSeriesComponent(i, SeriesComponent.Open,	"Open",	s, expression);
						if (stmt != null)
							statements.Add(stmt);

						// Close
						stmt = CodeGenSeriesComponent(i, SeriesComponent.Close,	"Close",	s, expression);
						if (stmt != null)
							statements.Add(stmt);

						// High
						stmt = CodeGenSeriesComponent(i, SeriesComponent.High,	"High",	s, expression);
						if (stmt != null)
							statements.Add(stmt);

						// Low
						stmt = CodeGenSeriesComponent(i, SeriesComponent.Low,	"Low",	s, expression);
						if (stmt != null)
							statements.Add(stmt);
					}

					// Generates Chart.ReconcileDataAndRecalcForCodeGen();
					CodeExpressionStatement calcStatement = new CodeExpressionStatement();

					// The reconcile call is appended after every per-series statement, so at run
					// time it runs once all components are bound or randomized, and before the
					// label statements.
					CodePropertyReferenceExpression getChartObject = new CodePropertyReferenceExpression(
						expression, "Chart");
					
					CodeMethodReferenceExpression calcMethodInvokeExpression = 
						new CodeMethodReferenceExpression(getChartObject, "ReconcileDataAndRecalcForCodeGen");
					
					CodeMethodInvokeExpression methodInvoke2 = new CodeMethodInvokeExpression();
					methodInvoke2.Method = calcMethodInvokeExpression;					
					calcStatement.Expression = methodInvoke2;
					statements.Add(calcStatement);


					// Labels inside Axis X					
					try
					{
						// Label statements need at least one series drawing, because the generated
						// code reads drawing 0.
						if (sDrawCollection != null 
							&& sDrawCollection.Count > 0 && labelValues != null)
						{

							string sLabelValue = labelValues.GetComponentFieldSource(SeriesComponent.Label);					

							if (sLabelValue != null && sLabelValue.Length > 0)
							{
								// ToLower makes the comparison ignore case, so a label source of
								// @randomize or @userdata in any case produces no label
								// statements.
								if ((string.Compare("@randomize", sLabelValue.ToLower()) == 0) || 
									(string.Compare("@userdata",sLabelValue.ToLower()) == 0)) 
								{}
								else
								{
									CodeStatement stmt = null;
									// Label series binding
									stmt = CodeGenSeriesComponent(0, SeriesComponent.Label, "Label", labelValues, expression);
									if (stmt != null)
										statements.Add(stmt);

									// AxisX.Labels
									stmt = CodeGenAxisXComponent(0, SeriesComponent.Label, "Label", labelValues, expression, "AxisX");
									if (stmt != null)
										statements.Add(stmt);

									// Axis3DX.Labels
									stmt = CodeGenAxisXComponent(0, SeriesComponent.Label, "Label", labelValues, expression, "Axis3DX");
									if (stmt != null)
										statements.Add(stmt);

									// AxisRadar.Labels
									stmt = CodeGenAxisXComponent(0, SeriesComponent.Label, "Label", labelValues, expression, "AxisRadar");
									if (stmt != null)
										statements.Add(stmt);

									// AxisFunnel.Labels
									stmt = CodeGenAxisXComponent(0, SeriesComponent.Label, "Label", labelValues, expression, "AxisFunnel");
									if (stmt != null)
										statements.Add(stmt);
								}
							}
						}
					}
					catch (Exception e)
					{
					}

					// The web subclass reuses this method, and only for it is the HTML
					// regeneration call added, placed last after the label statements.
					if (this is WebChartSerializer)
					{
						// Generates a call to RegenDesignTimeHtml on the control.
						CodeExpressionStatement reGenHTML = new CodeExpressionStatement();

						CodeMethodReferenceExpression reGenHTMLMethodInvokeExpression = new 
							CodeMethodReferenceExpression(expression, "RegenDesignTimeHtml");
					
						CodeMethodInvokeExpression methodInvoke9 = new CodeMethodInvokeExpression();
						methodInvoke9.Method = reGenHTMLMethodInvokeExpression;
					
						reGenHTML.Expression = methodInvoke9;
						statements.Add(reGenHTML);
					}
				}
			}
			catch (Exception e)
			{
				manager.ReportError(e);
			}
		
			return retObject;
		}

		public CodeStatement CodeGenAxisXComponent(int seriesIndex, SeriesComponent compType, string compTypeString, Series 
			series, CodeExpression targetObject, string axisName)
		{
			try
			{
				if (series == null)
					return null;

				string seriesSource = series.GetComponentFieldSource(compType);
				if ((seriesSource == null) || (seriesSource.Length == 0))
					return null;

				if ((string.Compare("@randomize", seriesSource.ToLower()) == 0) || 
					(string.Compare("@userdata",seriesSource.ToLower()) == 0)) 
					return null;

				// Chart
				CodePropertyReferenceExpression chartObject = 
					new CodePropertyReferenceExpression(targetObject, "Chart");

				// Grid
				CodePropertyReferenceExpression AxisXObject = 
					new CodePropertyReferenceExpression(chartObject, "Grid");

				// Grid axis named by axisName
				CodePropertyReferenceExpression getLabelsObject = 
					new CodePropertyReferenceExpression(AxisXObject, axisName);

				CodePropertyReferenceExpression AxisXObject2 = 
					new CodePropertyReferenceExpression(getLabelsObject, "LabelSeries");


				CodePropertyReferenceExpression sDrawingList = 
					new CodePropertyReferenceExpression(chartObject, "SeriesDrawingList");

				CodeMethodReferenceExpression getFirstSeriesDrawing = 
					new CodeMethodReferenceExpression(sDrawingList, "GetSeriesDrawing");
			
				// The index is emitted as a variable reference whose name is its digits, so the
				// generated source shows the bare number; seriesIndex 0 becomes
				// GetSeriesDrawing(0).
				CodeMethodInvokeExpression firstSDraw = new CodeMethodInvokeExpression(
					getFirstSeriesDrawing, new CodeExpression[] 
					{ new CodeVariableReferenceExpression(seriesIndex.ToString()) });

				CodeMethodReferenceExpression getSeriesReferenceExpression = 
					new CodeMethodReferenceExpression(firstSDraw, "GetSeries");		
			
				CodeMethodInvokeExpression firstSeries = new CodeMethodInvokeExpression();
				firstSeries.Method = getSeriesReferenceExpression;
							
				CodeAssignStatement assign = new CodeAssignStatement(
					AxisXObject2, firstSeries);
			
				return assign;
			}
			catch (Exception e)
			{
			}
		
			return null;		
		}

		/// <summary>
		/// Generates the binding or randomize statement for one component of a series in the drawing collection.
		/// </summary>
		/// <param name="compType"> Which component is being generated. </param>
		/// <param name="series"> The series containing the component bindings.  </param>
		/// <param name="targetObject"> The control the generated statement refers to.  It generates the following statement:
		/// 
		/// Chart.SeriesDrawingList.GetSeriesDrawing(seriesIndex).GetSeries().BindComponent(SeriesComponent.X, Chart.OleDBConnect.OleDBDataProvider, "Date");
		/// 
		/// For randomized data it generates:
		/// 
		/// Chart.SeriesDrawingList.GetSeriesDrawing(seriesIndex).GetSeries().Randomize(SeriesComponent.X, 5);
		/// </param>
		public static CodeStatement CodeGenSeriesComponent(int seriesIndex, SeriesComponent compType, 
			string compTypeString, Series series, 
			CodeExpression targetObject)
		{
			try
			{
				// A null series throws here and ends in the catch, which returns null.
				string seriesSource = series.GetComponentFieldSource(compType);
				if ((seriesSource == null) || (seriesSource.Length == 0))
					return null;

				// Chart
				CodePropertyReferenceExpression chartObject = 
					new CodePropertyReferenceExpression(targetObject, "Chart");

				// SeriesDrawingList
				CodePropertyReferenceExpression sDrawingList = 
					new CodePropertyReferenceExpression(chartObject, "SeriesDrawingList");

				// SeriesDrawingList.GetSeriesDrawing(seriesIndex)
				CodeMethodReferenceExpression getFirstSeriesDrawing = 
					new CodeMethodReferenceExpression(sDrawingList, "GetSeriesDrawing");
			
				CodeMethodInvokeExpression firstSDraw = new CodeMethodInvokeExpression(
					getFirstSeriesDrawing, new CodeExpression[] 
					{ new CodeVariableReferenceExpression(seriesIndex.ToString()) });

				// SeriesDrawingList.GetSeriesDrawing(seriesIndex).GetSeries()
				CodeMethodReferenceExpression getSeriesReferenceExpression = 
					new CodeMethodReferenceExpression(firstSDraw, "GetSeries");		
			
				CodeMethodInvokeExpression firstSeries = new CodeMethodInvokeExpression();
				firstSeries.Method = getSeriesReferenceExpression;
			
				CodeExpressionStatement methodInvoke3 = new CodeExpressionStatement();
				
				// Only @randomize, in any case, leads to Randomize. Every other non-empty source,
				// @userdata included, becomes the field name argument of BindComponent.
				if ((string.Compare("@randomize", seriesSource.ToLower()) == 0))
				{
					CodeMethodReferenceExpression randomizeMethodReferenceExpression = 
						new CodeMethodReferenceExpression(firstSeries, "Randomize");

					// compTypeString is written as a member of SeriesComponent, so it must be the
					// exact name that matches compType, such as "X" for SeriesComponent.X. A wrong
					// name still builds a tree but produces code that does not compile.
					CodeMethodInvokeExpression methodInvoke4 = new 
						CodeMethodInvokeExpression(randomizeMethodReferenceExpression, 
						new CodeExpression[] 
						{ new CodeFieldReferenceExpression( 
						new CodeTypeReferenceExpression(typeof(SeriesComponent)), compTypeString) ,
						new CodePrimitiveExpression(5)});

					methodInvoke3.Expression = methodInvoke4;
				}
				else
				{
					// Series.BindComponent(SeriesComponent.X, Chart.OleDBConnect.OleDBDataProvider, "Date");
					// get the connect object
					CodeMethodReferenceExpression bindComponentMethodReferenceExpression = 
						new CodeMethodReferenceExpression(firstSeries, "BindComponent");

					// The provider argument is an expression that reads
					// Chart.OleDBConnect.OleDBDataProvider when the generated code runs, not the
					// provider object present at design time.
					CodePropertyReferenceExpression getConnectObject = 
						new CodePropertyReferenceExpression((CodeExpression)chartObject, "OleDBConnect");

					// get the provider from the object.
					CodePropertyReferenceExpression getDataProvider = 
						new CodePropertyReferenceExpression((CodeExpression)getConnectObject, "OleDBDataProvider");

					CodeMethodInvokeExpression methodInvoke4 = new 
						CodeMethodInvokeExpression(bindComponentMethodReferenceExpression, 
						new CodeExpression[] 
						{ new CodeFieldReferenceExpression( 
						new CodeTypeReferenceExpression(typeof(SeriesComponent)), compTypeString) ,
						(CodeExpression)getDataProvider, new CodePrimitiveExpression(seriesSource)});

					methodInvoke3.Expression = methodInvoke4;
				}

				return methodInvoke3;
			}
			catch (Exception e)
			{
			}
		
			return null;		
		}
	}
}

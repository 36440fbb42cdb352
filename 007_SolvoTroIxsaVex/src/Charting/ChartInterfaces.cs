/*
 * Declares the contracts the charting code calls into: axis label and major tick generators, and
 * per-point conditions that pick a line or a marker fill. Each condition gets the series and the
 * index of one data point. It also declares property page setup, a text holder and a property
 * change handler for annotation lists.
 */
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	internal interface IAnnotationListConsumer
	{
		void PropertyChangedHandler(object sender, PropertyEventArgs e);
	}

	public interface IAxisLabelGenerator
	{
		string GenerateLabel(double tickValue);
	}

	public interface ILineCondition
	{
		string Name
		{
			get;
			set;
		}

		Line Line
		{
			get;
			set;
		}

		bool CheckCondition(Series series, int dataPoint);
	}

	public interface IMajorTickGenerator
	{
		double[] GenerateTicks(double axisMin, double axisMax);
	}

	public interface IMarkerCondition
	{
		string Name
		{
			get;
			set;
		}

		Background MarkerFill
		{
			get;
			set;
		}

		bool CheckCondition(Series series, int dataPoint, MarkerType markerType);
	}

	public interface IPropertyPage
	{
		void UpdatePage();
		void InitPage(Chart c, IxsaVexPropertySheet sheet);
	}

	internal interface ITextContainer
	{
		string Text
		{
			get;
			set;
		}
	}
}

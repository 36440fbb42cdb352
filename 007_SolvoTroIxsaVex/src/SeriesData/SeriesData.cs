// The chart's series data (namespace SolvoTro.IxsaVex.SeriesData): a Series holds values per component and
// per data point, and labels; a component may be bound to a field of a data provider (a DataView, a DataSet
// table, or an OleDb query), filled with random values ("@randomize") or left to the user's own values
// ("@userdata").
using System;
using System.Collections;
using System.Data;
using System.Data.OleDb;
using System.Globalization;

namespace SolvoTro.IxsaVex.SeriesData
{
	/// <summary>Gives the values of a field by name, one per row.</summary>
	public interface IDataProvider
	{
		object[] GetFieldValues(string field);
	}

	/// <summary>Values of the columns of a DataView, in the view's row order.</summary>
	public class DataViewDataProvider : IDataProvider
	{
		private DataView dataView;

		public DataViewDataProvider(DataView dataView)
		{
			this.dataView = dataView;
		}

		public DataView DataView
		{
			get { return dataView; }
		}

		public virtual object[] GetFieldValues(string field)
		{
			object[] values = new object[dataView.Count];
			for (int i = 0; i < values.Length; i++)
				values[i] = dataView[i][field];
			return values;
		}
	}

	/// <summary>Values of the columns of one table of a DataSet (the first when none is named).</summary>
	public class DataSetDataProvider : DataViewDataProvider
	{
		public DataSetDataProvider(DataSet dataSet)
			: this(dataSet, 0)
		{
		}

		public DataSetDataProvider(DataSet dataSet, int tableIndex)
			: base(dataSet.Tables[tableIndex].DefaultView)
		{
		}

		public DataSetDataProvider(DataSet dataSet, string tableName)
			: base(dataSet.Tables[tableName].DefaultView)
		{
		}
	}

	/// <summary>Values of the columns of an OleDb query; the query runs when values are first asked for.
	/// With no connection string it gives no rows, so components bound to it keep the user's data.</summary>
	public class GSDataProvider : IDataProvider
	{
		private string connectString = "";
		private string selectString = "";
		private DataTable table;

		public string ConnectString
		{
			get { return connectString; }
			set { connectString = value == null ? "" : value; table = null; }
		}

		public string SelectString
		{
			get { return selectString; }
			set { selectString = value == null ? "" : value; table = null; }
		}

		public DataTable GetDataTable()
		{
			if (table == null && connectString.Length > 0 && selectString.Length > 0)
			{
				DataTable loaded = new DataTable();
				using (OleDbDataAdapter adapter = new OleDbDataAdapter(selectString, connectString))
				{
					adapter.Fill(loaded);
				}
				table = loaded;
			}
			return table;
		}

		public object[] GetFieldValues(string field)
		{
			DataTable data = GetDataTable();
			if (data == null || !data.Columns.Contains(field))
				return new object[0];
			object[] values = new object[data.Rows.Count];
			for (int i = 0; i < values.Length; i++)
				values[i] = data.Rows[i][field];
			return values;
		}
	}

	/// <summary>The serializers' name for the OleDb provider.</summary>
	public class CustomOleDBDataProvider : GSDataProvider
	{
	}

	/// <summary>The data of one series: a list of values per component, and the binding of each component.</summary>
	[Serializable]
	public class Series
	{
		public const string RandomizeSource = "@randomize";
		public const string UserDataSource = "@userdata";

		private string propSeriesName = "";
		private Hashtable components = new Hashtable();
		private Hashtable fieldSources = new Hashtable();
		[NonSerialized]
		private Hashtable providers = new Hashtable();

		public Series()
		{
		}

		public string SeriesName
		{
			get { return propSeriesName; }
			set { propSeriesName = value; }
		}

		private ArrayList GetList(SeriesComponent comp, bool create)
		{
			ArrayList list = (ArrayList)components[comp];
			if (list == null && create)
			{
				list = new ArrayList();
				components[comp] = list;
			}
			return list;
		}

		public bool HasComponent(SeriesComponent comp)
		{
			return components.ContainsKey(comp);
		}

		public void RemoveComponent(SeriesComponent comp)
		{
			components.Remove(comp);
			fieldSources.Remove(comp);
			if (providers != null)
				providers.Remove(comp);
		}

		public int DataPointCount(SeriesComponent comp)
		{
			ArrayList list = GetList(comp, false);
			return list == null ? 0 : list.Count;
		}

		/// <summary>The most data points of any component.</summary>
		public int DataPointCount()
		{
			int count = 0;
			foreach (ArrayList list in components.Values)
				count = Math.Max(count, list.Count);
			return count;
		}

		private void Store(SeriesComponent comp, int index, object value)
		{
			ArrayList list = GetList(comp, true);
			while (list.Count <= index)
				list.Add(null);
			list[index] = value;
		}

		public void SetValue(SeriesComponent comp, int index, double value)
		{
			Store(comp, index, value);
		}

		public void SetValue(SeriesComponent comp, int index, string value)
		{
			Store(comp, index, value);
		}

		public void SetValue(SeriesComponent comp, int index, object value)
		{
			Store(comp, index, value is DBNull ? null : value);
		}

		/// <summary>The value as a number: 0 where the point holds nothing or no number.</summary>
		public double GetValue(SeriesComponent comp, int index)
		{
			ArrayList list = GetList(comp, false);
			if (list == null || index < 0 || index >= list.Count || list[index] == null)
				return 0.0;
			object value = list[index];
			if (value is double)
				return (double)value;
			if (value is DateTime)
				return ((DateTime)value).ToOADate();
			try
			{
				return Convert.ToDouble(value, CultureInfo.CurrentCulture);
			}
			catch (Exception)
			{
				return 0.0;
			}
		}

		/// <summary>True where the point of the component holds a value.</summary>
		public bool HasValue(SeriesComponent comp, int index)
		{
			ArrayList list = GetList(comp, false);
			return list != null && index >= 0 && index < list.Count && list[index] != null;
		}

		public string GetLabel(SeriesComponent comp, int index)
		{
			ArrayList list = GetList(comp, false);
			if (list == null || index < 0 || index >= list.Count || list[index] == null)
				return "";
			return Convert.ToString(list[index], CultureInfo.CurrentCulture);
		}

		public string GetLabel(int index)
		{
			return GetLabel(SeriesComponent.Label, index);
		}

		/// <summary>Fills the first count points of the component with random whole numbers from min to max.</summary>
		public void RandomizeComponent(SeriesComponent comp, int count, int min, int max)
		{
			Random random = new Random(unchecked(Environment.TickCount * 31 + (int)comp + GetHashCode()));
			ArrayList list = GetList(comp, true);
			list.Clear();
			for (int i = 0; i < count; i++)
				list.Add((double)random.Next(min, max + 1));
		}

		/// <summary>Binds the component to a field of the provider and reads its values; "@randomize" fills
		/// random values, "@userdata" keeps the values the user sets.</summary>
		public void BindComponent(SeriesComponent comp, IDataProvider provider, string field)
		{
			fieldSources[comp] = field;
			if (providers == null)
				providers = new Hashtable();
			if (provider == null)
				providers.Remove(comp);
			else
				providers[comp] = provider;
			if (field == null)
				return;
			string lower = field.ToLower(CultureInfo.InvariantCulture);
			if (lower == UserDataSource)
				return;
			if (lower == RandomizeSource)
			{
				int count = DataPointCount();
				RandomizeComponent(comp, count > 0 ? count : 5, 1, 100);
				return;
			}
			RefreshComponent(comp);
		}

		/// <summary>Reads the bound field's values again from its provider.</summary>
		public void RefreshComponent(SeriesComponent comp)
		{
			IDataProvider provider = providers == null ? null : (IDataProvider)providers[comp];
			string field = (string)fieldSources[comp];
			if (provider == null || field == null || field.StartsWith("@"))
				return;
			object[] values = provider.GetFieldValues(field);
			ArrayList list = GetList(comp, true);
			list.Clear();
			foreach (object value in values)
				list.Add(value is DBNull ? null : value);
		}

		public string GetComponentFieldSource(SeriesComponent comp)
		{
			return (string)fieldSources[comp];
		}

		public IDataProvider GetComponentDataProvider(SeriesComponent comp)
		{
			return providers == null ? null : (IDataProvider)providers[comp];
		}

		/// <summary>A copy with its own value lists and the same bindings.</summary>
		public Series Copy()
		{
			Series copy = new Series();
			copy.propSeriesName = propSeriesName;
			foreach (DictionaryEntry entry in components)
				copy.components[entry.Key] = new ArrayList((ArrayList)entry.Value);
			foreach (DictionaryEntry entry in fieldSources)
				copy.fieldSources[entry.Key] = entry.Value;
			if (providers != null)
				foreach (DictionaryEntry entry in providers)
					copy.providers[entry.Key] = entry.Value;
			return copy;
		}
	}
}

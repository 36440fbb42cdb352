// Stand-in for the GpsShapeNET library (not available): an in-memory DBF record.
// As in a DBF file, each field keeps its value as text; the typed properties convert it
// and throw, as a reader would, when the text does not fit the type.
using System;
using System.Collections.Generic;
using System.Globalization;

namespace GpsShapeNET
{
   public enum FieldType
   {
      Character = 'C',
      Numeric = 'N',
      Logical = 'L',
      Date = 'D'
   }

   public enum LogicalValue
   {
      False = 0,
      True = 1,
      Unknown = 2
   }

   public class DataField
   {
      private string m_text = "";

      public DataField(FieldType type)
      {
         FieldType = type;
      }

      public FieldType FieldType { get; private set; }

      public string StringField
      {
         get { return m_text; }
         set { m_text = value; }
      }

      public double NumberField
      {
         get { return double.Parse(m_text, NumberStyles.Float, CultureInfo.InvariantCulture); }
         set { m_text = value.ToString("R", CultureInfo.InvariantCulture); }
      }

      public LogicalValue LogicalField
      {
         get
         {
            if (m_text == "T" || m_text == "Y")
               return LogicalValue.True;
            if (m_text == "F" || m_text == "N")
               return LogicalValue.False;
            if (m_text == "" || m_text == "?")
               return LogicalValue.Unknown;
            throw new FormatException("Not a logical value: " + m_text);
         }
         set { m_text = value == LogicalValue.True ? "T" : value == LogicalValue.False ? "F" : "?"; }
      }

      public DateTime DateField
      {
         get { return DateTime.ParseExact(m_text, "yyyyMMdd", CultureInfo.InvariantCulture); }
         set { m_text = value.ToString("yyyyMMdd", CultureInfo.InvariantCulture); }
      }
   }

   public class DataRecord
   {
      private readonly List<string> m_names = new List<string>();
      private readonly List<DataField> m_fields = new List<DataField>();

      public void AddField(string name, DataField field)
      {
         m_names.Add(name);
         m_fields.Add(field);
      }

      public int Count
      {
         get { return m_fields.Count; }
      }

      public DataField GetFieldByIndex(int index)
      {
         return m_fields[index];
      }

      public string GetColumnNameByIndex(int index)
      {
         return m_names[index];
      }
   }
}

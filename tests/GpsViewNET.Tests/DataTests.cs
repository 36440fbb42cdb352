/*
 * Xunit tests for the .NET wrappers over DBF records, NMEA date and time parsing, the growable
 * string buffer and the pen style enum. The DBF tests build a four-column record of character,
 * numeric, logical and date fields and check typed access by index. They also check that the
 * wrappers report failures through GetErrNum and GetErrText instead of throwing, and that a later
 * successful call resets the error.
 */
using System;
using System.Drawing.Drawing2D;
using System.Reflection;
using GpsShapeNET;
using GpsViewNET;
using Xunit;

namespace GpsViewNET.Tests
{
   public class DbfTests
   {
      /// <summary>
      /// Column order fixes the indexes used below: 0 NAME, 1 SPEED, 2 VALID, 3 DAY.
      /// </summary>
      static DataRecord Record()
      {
         var record = new DataRecord();
         record.AddField("NAME", new DataField(FieldType.Character));
         record.AddField("SPEED", new DataField(FieldType.Numeric));
         record.AddField("VALID", new DataField(FieldType.Logical));
         record.AddField("DAY", new DataField(FieldType.Date));
         return record;
      }

      [Fact]
      public void Record_GivesColumnsAndTypedFields()
      {
         var record = new gtDbfDataRecord(Record());
         Assert.Equal(4, record.GetCount());
         Assert.Equal("SPEED", record.GetColumnNameByIndex(1).NETGetString());

         gtDbfDataField name = record.GetFieldByIndex(0);
         name.SetStrField(new gtString("Track 1"));
         Assert.Equal("Track 1", name.GetStrField().NETGetString());
         // The field type comes back as a character code, 'C' for a character field.
         Assert.Equal((int)'C', name.GetFieldType());

         gtDbfDataField speed = record.GetFieldByIndex(1);
         speed.SetNumberField(7.25);
         Assert.Equal(7.25, record.GetFieldByIndex(1).GetNumberField());

         gtDbfDataField valid = record.GetFieldByIndex(2);
         valid.SetLogicalField((int)LogicalValue.True);
         Assert.Equal((int)LogicalValue.True, valid.GetLogicalField());

         gtDbfDataField day = record.GetFieldByIndex(3);
         // The date string is day, month and two-digit year, so 150324 is 15 March 2024; with a
         // null time the result is at midnight.
         day.SetDateField(new gtDateTime(new gtString("150324"), null));
         Assert.Equal(new DateTime(2024, 3, 15), day.GetDateField().GetDateTimeNET());
         Assert.Equal(0, day.GetErrNum());
      }

      [Fact]
      public void FieldErrors_CarryTheExceptionText_AndClearOnTheNextCall()
      {
         var field = new gtDbfDataField(new DataField(FieldType.Numeric));
         // "abc" in a numeric field makes GetNumberField fail, giving 0.0, error 10005 and a
         // message text.
         field.SetStrField(new gtString("abc"));
         Assert.Equal(0.0, field.GetNumberField());
         Assert.Equal(10005, field.GetErrNum());
         Assert.False(string.IsNullOrEmpty(field.GetErrText()));
         // GetDateField on the same field gives null and keeps the error; the successful
         // SetNumberField then clears it.
         Assert.Null(field.GetDateField());
         Assert.Equal(10005, field.GetErrNum());
         field.SetNumberField(2);
         Assert.Equal(0, field.GetErrNum());

         // A wrapper over a null field reports type 0 and sets the error on each call,
         // SetStrField(null) included.
         var none = new gtDbfDataField(null);
         Assert.Equal(0, none.GetFieldType());
         Assert.Equal(10005, none.GetErrNum());
         none.SetStrField(null);
         Assert.Equal(10005, none.GetErrNum());
      }

      [Fact]
      public void RecordErrors_ForABadIndex_ClearOnTheNextCall()
      {
         var record = new gtDbfDataRecord(Record());
         // Index 9 is past the four columns and -1 is before them; both give null, and a valid
         // index clears the error again.
         Assert.Null(record.GetFieldByIndex(9));
         Assert.Equal(10005, record.GetErrNum());
         Assert.Null(record.GetColumnNameByIndex(-1));
         Assert.Equal(10005, record.GetErrNum());
         Assert.NotNull(record.GetFieldByIndex(0));
         Assert.Equal(0, record.GetErrNum());
      }
   }

   public class DateTimeTests
   {
      [Fact]
      public void ParsesNmeaDateAndTime_AndDoesArithmetic()
      {
         // The time string is hhmmss with fractional seconds, so 123519.123 gives 12:35:19 and 123
         // ms.
         var time = new gtDateTime(new gtString("150324"), new gtString("123519.123"));
         Assert.Equal(new DateTime(2024, 3, 15, 12, 35, 19, 123), time.GetDateTimeNET());
         Assert.Equal(1999, new gtDateTime(new gtString("311299"), null).GetYear()); // years 80-99 are 19xx

         // Adding 90 s to 12:35:19 gives 12:36:49, so minute 36 and second 49.
         var later = time.Add(new gtTimeSpan(TimeSpan.FromSeconds(90)));
         Assert.Equal(36, later.GetMinute());
         Assert.Equal(49, later.GetSecond());
         Assert.Equal(90, gtDateTime.DiffSeconds(time, later));
         Assert.Equal(time.GetDateTimeNET(), later.Substract(new gtTimeSpan(TimeSpan.FromSeconds(90))).GetDateTimeNET());
         // With only a time string the date stays at 1 January of year 1.
         Assert.Equal(new DateTime(1, 1, 1, 8, 5, 0), new gtDateTime(new gtString("080500")).GetDateTimeNET());
      }

      [Fact]
      public void BadDateOrTime_GivesTheMarkerDate()
      {
         // Day 32 and hour 25 are out of range and "no date" cannot be parsed; each case is
         // expected to give this marker value instead of throwing.
         var marker = new DateTime(1, 1, 1, 1, 1, 1, 1);
         Assert.Equal(marker, new gtDateTime(new gtString("320224"), new gtString("120000")).GetDateTimeNET());
         Assert.Equal(marker, new gtDateTime(new gtString("150324"), new gtString("256000")).GetDateTimeNET());
         Assert.Equal(marker, new gtDateTime(new gtString("no date"), null).GetDateTimeNET());
      }
   }

   public class StringBufferTests
   {
      [Fact]
      public void AppendsStringsAndNumbers_GrowingByItsLength()
      {
         // Initial capacity 4 is smaller than the first string, so the appends must grow the
         // buffer.
         var buffer = new gtStringBuffer(4);
         buffer.Append(new gtString("id="));
         buffer.Append(-42);
         buffer.Append((sbyte)' ');
         // Append(255, 16) writes base 16 and Append(7, 2, 8) writes base 2 padded to 8 digits,
         // giving ff and 00000111.
         buffer.Append(255, 16);
         buffer.Append((sbyte)' ');
         buffer.Append(7, 2, 8);
         buffer.Append((gtObject)new gtString(" end"));
         Assert.Equal("id=-42 ff 00000111 end", buffer.GetString().NETGetString());

         buffer.Clear();
         for (int i = 0; i < 100; ++i)
            buffer.Append(new gtString("ab"));
         Assert.Equal(200, buffer.GetLength());
         // Reads the private m_capacity by reflection; a value under 250 for 200 characters in use
         // checks that growth stays close to the length needed.
         int capacity = (int)typeof(gtStringBuffer)
            .GetField("m_capacity", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(buffer);
         Assert.True(capacity < 250, "capacity " + capacity);

         buffer.Clear();
         buffer.Append(new gtString("abc"));
         buffer.Reverse();
         Assert.Equal("cba", buffer.GetString().NETGetString());
      }
   }

   public class PenStyleTests
   {
      [Fact]
      public void PenStyles_CastToTheSameDashStyles()
      {
         // Each PenStyle value cast to DashStyle must have the same name, so the two enums agree
         // on the numeric value of every PenStyle member.
         foreach (PenStyle style in Enum.GetValues(typeof(PenStyle)))
            Assert.Equal(style.ToString(), ((DashStyle)style).ToString());
      }
   }
}

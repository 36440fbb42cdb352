/*
 * Adapts one GpsShapeNET.DataRecord. It reports the field count, wraps the field at an index in a
 * new gtDbfDataField, and returns column names as gtString. Exceptions from the wrapped record
 * become error 10005 with the exception message, and the methods then return 0 or null.
 */
using GpsToolsNET;
using GpsShapeNET;

namespace GpsViewNET
{
   class gtDbfDataRecord : gtObject
   {
      private GpsShapeNET.DataRecord m_netDataRecord;
      #region Constructors, destructors, and operators
      public gtDbfDataRecord(GpsShapeNET.DataRecord record)
      {
         bool ok = false;
         try
         {
            m_netDataRecord = record;
            ok = true;
         }
         finally
         {
            if (!ok)
               nq();
         }
      }
      #endregion

      public int GetCount()
      {
         if (m_err_num != 0)
            m_clear_err0();

         try
         {
            return m_netDataRecord.Count;
         }
         catch (System.Exception ex)
         {
            m_to_gt_err(ex);
         }

         return 0;
      }
      public gtDbfDataField GetFieldByIndex(int index)
      {
         if (m_err_num != 0)
            m_clear_err0();

         try
         {
            GpsShapeNET.DataField fld =
               m_netDataRecord.GetFieldByIndex(index);

            // A null field from the record returns null without setting an error, so null alone
            // does not show whether an exception occurred.
            if (fld != null)
               return new gtDbfDataField(fld);
         }
         catch (System.Exception ex)
         {
            m_to_gt_err(ex);
         }

         return null;
      }
      public gtString GetColumnNameByIndex(int index)
      {
         if (m_err_num != 0)
            m_clear_err0();

         try
         {
            string col_name = m_netDataRecord.GetColumnNameByIndex(index);
            if (col_name != null)
               return new gtString(col_name);
         }
         catch (System.Exception ex)
         {
            m_to_gt_err(ex);
         }

         return null;
      }
      internal GpsShapeNET.DataRecord GetDataRecordNET()
      {
         return m_netDataRecord;
      }
      #region Implementation
      /// <summary>
      /// Same conversion as in gtDbfDataField: the message becomes a gtString whose char pointer
      /// goes to m_set_err.
      /// </summary>
      unsafe private void m_to_gt_err(System.Exception ex)
      {
         gtString ex_what = new gtString(ex.Message);
         m_set_err(10005,
            ex_what.CharString());
      }
      #endregion
   }
}

/*
 * Adapts one GpsShapeNET.DataField to the gtObject error style. Each accessor clears a previous
 * error and forwards to the wrapped field. On any exception it records error 10005 with the
 * exception text through m_to_gt_err, and getters then return 0, 0.0 or null instead of throwing.
 * Dates travel as gtDateTime, logical values as int cast to and from LogicalValue. GetDataFieldNet
 * hands the wrapped field back to code in the same assembly.
 */
using GpsToolsNET;
using GpsShapeNET;

namespace GpsViewNET
{
   class gtDbfDataField : gtObject
   {
      /// <summary>
      /// Set once by the constructor without a null check; a null here surfaces from the get and
      /// set methods as a recorded error, since the resulting NullReferenceException is caught.
      /// </summary>
      private GpsShapeNET.DataField m_pDataFieldNET;
      #region Constructors, destructors, and operators
      public gtDbfDataField(GpsShapeNET.DataField pDataFieldNet)
      {
         bool ok = false;
         try
         {
            m_pDataFieldNET = pDataFieldNet;
            ok = true;
         }
         finally
         {
            if (!ok)
               nq();
         }
      }
      #endregion

      #region Informations
      public int GetFieldType()
      {
         if (m_err_num != 0)
            m_clear_err0();

         try
         {
            return (int)m_pDataFieldNET.FieldType;
         }
         catch (System.Exception ex)
         {
            m_to_gt_err(ex);
         }

         return 0;
      }
      public gtString GetStrField()
      {
         if (m_err_num != 0)
            m_clear_err0();

         try
         {
            string to_return = m_pDataFieldNET.StringField;
            // A null .NET string comes back as null rather than an empty gtString.
            if (to_return != null)
               return new gtString(to_return);
            else
               return null;
         }
         catch (System.Exception ex)
         {
            m_to_gt_err(ex);
         }

         return null;
      }
      public void SetStrField(gtString text)
      {
         if (m_err_num != 0)
            m_clear_err0();

         try
         {
            m_pDataFieldNET.StringField = text.NETGetString();
         }
         catch (System.Exception ex)
         {
            m_to_gt_err(ex);
         }
      }

      public double GetNumberField()
      {
         if (m_err_num != 0)
            m_clear_err0();

         try
         {
            return m_pDataFieldNET.NumberField;
         }
         catch (System.Exception ex)
         {
            m_to_gt_err(ex);
         }

         return 0.0;
      }
      public void SetNumberField(double number)
      {
         if (m_err_num != 0)
            m_clear_err0();

         try
         {
            m_pDataFieldNET.NumberField = number;
         }
         catch (System.Exception ex)
         {
            m_to_gt_err(ex);
         }
      }
      public int GetLogicalField()
      {
         if (m_err_num != 0)
            m_clear_err0();

         int value = 0;
         try
         {
            // The enum is returned as its underlying integer; on failure value stays 0.
            value = (int)m_pDataFieldNET.LogicalField;
         }
         catch (System.Exception ex)
         {
            m_to_gt_err(ex);
         }

         return value;
      }
      public void SetLogicalField(int type)
      {
         if (m_err_num != 0)
            m_clear_err0();

         try
         {
            // The int is cast directly to LogicalValue, so callers pass the enum's numeric values.
            m_pDataFieldNET.LogicalField = (LogicalValue)type;
         }
         catch (System.Exception ex)
         {
            m_to_gt_err(ex);
         }
      }
      public gtDateTime GetDateField()
      {
         if (m_err_num != 0)
            m_clear_err0();

         gtDateTime value = null;
         try
         {
            // A failure leaves value null, so callers should check for null as well as the error
            // state.
            value = new gtDateTime(m_pDataFieldNET.DateField);
         }
         catch (System.Exception ex)
         {
            m_to_gt_err(ex);
         }

         return value;
      }
      public void SetDateField(gtDateTime date)
      {
         if (m_err_num != 0)
            m_clear_err0();

         try
         {
            System.DateTime date_time;
            if (date != null)
               date_time = date.GetDateTimeNET();
            else
               date_time = new System.DateTime(0);
            m_pDataFieldNET.DateField = date_time;
         }
         catch (System.Exception ex)
         {
            m_to_gt_err(ex);
         }
      }
      #endregion

      #region Implementation
      /// <summary>
      /// Wraps the message in a gtString so its char pointer can go to m_set_err with code 10005.
      /// </summary>
      unsafe private void m_to_gt_err(System.Exception ex)
      {
         gtString ex_what = new gtString(ex.Message);
         m_set_err(10005,
            ex_what.CharString());
      }
      #endregion

      internal GpsShapeNET.DataField GetDataFieldNet()
      {
         return m_pDataFieldNET;
      }
   }
}

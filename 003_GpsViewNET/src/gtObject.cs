using System;
namespace GpsViewNET
{
   // Base of every gt* class: error state and reference counting.
   unsafe class gtObject
   {
      protected int m_err_num;
      private string m_err_text;
      private int m_ref_count;

      #region Constructors, destructors, and operators
      public gtObject()
      {
         m_err_num = 0;
         m_err_text = null;
         m_ref_count = 1;
      }

      // Clean-up after a failed constructor.
      protected void nq()
      {
         m_ref_count = 0;
         ob();
      }

      // Destroys the object once its last reference is released.
      public virtual void ob()
      {
      }

      public void AddReference()
      {
         m_ref_count++;
      }

      public int ReleaseObject()
      {
         return --m_ref_count;
      }
      #endregion

      public virtual void Close()
      {
      }

      public virtual gtString GetString()
      {
         return null;
      }

      #region Errors
      public int GetErrNum()
      {
         return m_err_num;
      }

      public string GetErrText()
      {
         return m_err_text;
      }

      protected void m_clear_err0()
      {
         m_err_num = 0;
         m_err_text = null;
      }

      // Copies the text, so the caller may free it.
      protected void m_set_err(int err_num, sbyte* err_text)
      {
         int len = 0;
         if (err_text != null)
            while (err_text[len] != 0)
               len++;
         m_err_num = err_num;
         m_err_text = err_text != null ? new gtString(err_text, len).NETGetString() : null;
      }

      protected void m_copy_err(gtObject obj)
      {
         m_err_num = obj.m_err_num;
         m_err_text = obj.m_err_text;
      }
      #endregion
   }
}

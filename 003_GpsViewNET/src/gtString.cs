/*
 * Holds text as Latin-1 bytes in native memory with a trailing NUL. The text is copied in from
 * .NET strings, other gtStrings or raw bytes, and the buffer is freed by ob or by the finalizer.
 */
using System;
using System.Globalization;
using System.Text;
namespace GpsViewNET
{
   // An 8-bit (Latin-1) string in native memory, NUL-terminated.
   unsafe class gtString : gtObject
   {
      private static readonly Encoding m_encoding = Encoding.GetEncoding(28591);
      private sbyte* m_pData;
      private int m_len;

      #region Constructors, destructors, and operators
      public gtString(string text)
      {
         // A null string is stored as an empty one, and each character becomes one byte.
         byte[] bytes = m_encoding.GetBytes(text ?? "");
         fixed (byte* p_bytes = bytes)
            m_init((sbyte*)p_bytes, bytes.Length);
      }

      public gtString(gtString text)
      {
         // Copies the bytes instead of sharing them, so each gtString frees only its own buffer.
         if (text != null)
            m_init(text.m_pData, text.m_len);
         else
            m_init(null, 0);
      }

      public gtString(sbyte* text, int len)
      {
         m_init(text, len);
      }

      ~gtString()
      {
         ob();
      }

      public override void ob()
      {
         if (m_pData != null)
         {
            gt_lib.CARP_RAW_DELETE(m_pData);
            // Clearing the pointer keeps the finalizer from freeing the buffer a second time after
            // an explicit ob.
            m_pData = null;
            m_len = 0;
         }
      }
      #endregion

      #region Informations
      public sbyte* CharString()
      {
         return m_pData;
      }

      public int Len()
      {
         return m_len;
      }

      public sbyte GetChar(int index)
      {
         return m_pData[index];
      }

      public string NETGetString()
      {
         return new string(m_pData, 0, m_len, m_encoding);
      }

      public override gtString GetString()
      {
         // Hands out this same object with one more reference, which the caller then owns.
         AddReference();
         return this;
      }
      #endregion

      #region Convertion
      // Like atoi: leading blanks, a sign and the digits that follow; 0 if none.
      public int ToInt()
      {
         // For example "  -42x" skips two spaces, takes the minus, reads 42 and stops at x, giving
         // -42; only spaces count as blanks.
         int i = 0;
         while (i < m_len && m_pData[i] == ' ')
            i++;
         int sign = 1;
         if (i < m_len && (m_pData[i] == '-' || m_pData[i] == '+'))
            sign = m_pData[i++] == '-' ? -1 : 1;
         int value = 0;
         for (; i < m_len && m_pData[i] >= '0' && m_pData[i] <= '9'; i++)
            value = value * 10 + (m_pData[i] - '0');
         return sign * value;
      }

      // Like atof, in the invariant culture; 0 if the text is no number.
      public double ToDouble()
      {
         double value;
         // The whole text must parse, so "3.5abc" gives 0 rather than 3.5.
         if (double.TryParse(NETGetString(), NumberStyles.Float,
            CultureInfo.InvariantCulture, out value))
            return value;
         return 0.0;
      }
      #endregion

      #region Implementation
      private void m_init(sbyte* text, int len)
      {
         // One extra byte holds the NUL, so even an empty string has a valid buffer.
         m_pData = (sbyte*)gt_lib.CARP_RAW_NEW(len + 1);
         for (int i = 0; i < len; ++i)
            m_pData[i] = text[i];
         m_pData[len] = 0;
         m_len = len;
      }
      #endregion
   }
}

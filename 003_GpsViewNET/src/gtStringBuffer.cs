/*
 * Growable byte buffer for building text. Bytes live in memory from gt_lib.CARP_RAW_NEW, m_length
 * counts used bytes and m_capacity allocated ones, and no terminating zero is kept. Append
 * overloads write bytes at m_length after EnsureCapacity has made room, either directly or by
 * routing to the gtString overload taking an offset and length. Close and Clear only reset the
 * length and keep the memory. GetString builds a gtString from the pointer and current length.
 */
using GpsToolsNET;
using System;
namespace GpsViewNET
{
   unsafe partial class gtStringBuffer : gtObject
   {
      /// <summary>
      /// Holds m_capacity bytes, of which the first m_length are content.
      /// </summary>
      private sbyte* m_pData;
      private int m_length;
      private int m_capacity;

      #region Constructors, destructors, and operators
      public gtStringBuffer(int capacity)
      {
         bool ok = false;
         try
         {
            m_pData = (sbyte*)gt_lib.CARP_RAW_NEW(capacity);
            m_capacity = capacity;
            m_length = 0;
            ok = true;
         }
         finally
         {
            if (!ok)
               nq();
         }
      }
      public gtStringBuffer()
      {
         bool ok = false;
         try
         {
            m_pData = (sbyte*)gt_lib.CARP_RAW_NEW(16);
            m_capacity = 16;
            m_length = 0;
            ok = true;
         }
         finally
         {
            if (!ok)
               nq();
         }
      }
      #endregion

      public override void Close()
      {
         if (m_err_num != 0)
            m_clear_err0();
         m_length = 0;
      }

      public virtual void Clear()
      {
         Close();
      }

      public virtual void Append(int number, int @base)
      {
         Append(number, @base, -1);
      }

      public virtual void Append(int number)
      {
         Append(number, 10, -1);
      }

      public virtual void Append(gtObject obj)
      {
         if (m_err_num != 0)
            m_clear_err0();

         gtString str = null;
         if (obj != null)
            str = obj.GetString();

         if (str != null)
         {
            Append(str, str.Len());
            // Releases the string obtained from GetString once its bytes are appended.
            if (!Environment.HasShutdownStarted && str.ReleaseObject() == 0)
               str.ob();
         }
      }

      public virtual void Append(sbyte* @string)
      {
         if (m_err_num != 0)
            m_clear_err0();

         // A null pointer or empty string appends nothing; otherwise bytes are copied up to, not
         // including, the terminating zero.
         if ((IntPtr)@string != IntPtr.Zero)
         {
            sbyte c = @string[0];
            if (c != 0)
            {
               sbyte* str_p_loc = @string;
               do
               {
                  // Growth is checked per byte, but EnsureCapacity grows by at least 16, so
                  // reallocation happens at most once per 16 appended bytes.
                  EnsureCapacity(m_length + 1);
                  m_pData[m_length] = c;
                  m_length++;
                  ++str_p_loc;
                  c = str_p_loc[0];
               }
               while (c != 0);
            }
         }
      }

      public virtual void Append(gtString @string, int offset, int totalLength)
      {
         if (m_err_num != 0)
            m_clear_err0();

         // Requires 0 <= offset <= totalLength and totalLength > 0; otherwise nothing is appended.
         if (offset <= totalLength && offset >= 0 && totalLength > 0
            && @string != null)
         {
            int real_unit = @string.Len();
            int real_len;
            // Copies positions from offset up to min(totalLength, Len) - 1. For a 5-char string
            // with offset 1, totalLength 10 gives real_len 4 (positions 1-4), while totalLength 3
            // gives real_len 2 (positions 1-2). An offset past the string's end makes real_len
            // negative and skips the loop.
            if (totalLength > real_unit)
               real_len = real_unit - offset;
            else
               real_len = totalLength - offset;
            EnsureCapacity(m_length + real_len);
            int off_iter = offset;
            int end = real_len + offset;
            if (offset < end)
            {
               do
               {
                  m_pData[m_length] = @string.GetChar(off_iter);
                  m_length++;
                  off_iter++;
               }
               while (off_iter < end);
            }
         }
      }

      public virtual void Append(sbyte* @string, int length)
      {
         // The temporary gtString is released after its bytes are copied.
         gtString append_string = new gtString(@string, length);
         Append(append_string);
         if (append_string != null && !Environment.HasShutdownStarted
            && append_string.ReleaseObject() == 0)
            append_string.ob();
      }

      public virtual void Append(gtString @string, int length)
      {
         Append(@string, 0, length);
      }

      public virtual void Append(gtString @string)
      {
         if (@string != null)
            Append(@string, @string.Len());
      }

      public virtual void Append(sbyte c)
      {
         if (m_err_num != 0)
            m_clear_err0();

         EnsureCapacity(m_length + 1);
         m_pData[m_length] = c;
         m_length++;
      }

      public virtual void EnsureCapacity(int capacity)
      {
         if (m_err_num != 0)
            m_clear_err0();

         int mem_unit = m_capacity;
         if (capacity > mem_unit)
         {
            // The new size is the larger of the request and the old capacity plus 16: from 16,
            // asking for 17 gives 32 and asking for 50 gives 50. Used bytes are copied before the
            // old block is freed, and capacity never shrinks.
            int allocate_length = mem_unit + 16;
            int to_allocate;
            if (capacity > allocate_length)
               to_allocate = capacity;
            else
               to_allocate = allocate_length;
            sbyte* data_p = (sbyte*)gt_lib.CARP_RAW_NEW(to_allocate);
            for (int i = 0; i < m_length; ++i)
               data_p[i] = m_pData[i];
            sbyte* p_data = m_pData;
            if (p_data != null)
            {
               gt_lib.CARP_RAW_DELETE(p_data);
               m_pData = (sbyte*)IntPtr.Zero;
            }
            m_pData = data_p;
            m_capacity = to_allocate;
         }
      }

      public virtual void Reverse()
      {
         if (m_err_num != 0)
            m_clear_err0();

         int iter = 0;
         int end_of_used = m_length;
         if (m_length / 2 > iter)
         {
            sbyte* p_data;
            // opp_index starts at -1, so m_length + opp_index addresses the same mirror slot as
            // end_of_used - iter - 1. For length 5 the swaps are 0 with 4 and 1 with 3, leaving
            // the middle byte; lengths 0 and 1 change nothing.
            int opp_index = -1;
            do
            {
               p_data = m_pData;
               sbyte temp = p_data[iter];
               p_data[iter] = p_data[end_of_used - iter - 1];
               m_pData[m_length + opp_index] = temp;
               iter++;
               opp_index--;
               end_of_used = m_length;
            }
            while (iter < end_of_used / 2);
         }
      }

      public int GetLength()
      {
         if (m_err_num != 0)
            m_clear_err0();
         return m_length;
      }

      public override gtString GetString()
      {
         if (m_err_num != 0)
            m_clear_err0();
         return new gtString(m_pData, m_length);
      }
   }
}

namespace GpsViewNET
{
   unsafe partial class gtStringBuffer
   {
      ~gtStringBuffer()
      {
         ob();
      }

      public override void ob()
      {
         if (m_pData != null)
         {
            gt_lib.CARP_RAW_DELETE(m_pData);
            m_pData = null;
            m_length = 0;
            m_capacity = 0;
         }
      }

      // Appends the number in the given base (2 to 36), padded with zeros to
      // width digits; a width of -1 means no padding. Only base 10 shows a sign.
      public virtual void Append(int number, int @base, int width)
      {
         if (m_err_num != 0)
            m_clear_err0();

         bool negative = number < 0 && @base == 10;
         uint value = negative ? (uint)(-(long)number) : (uint)number;
         sbyte* digits = stackalloc sbyte[32];
         int count = 0;
         do
         {
            uint digit = value % (uint)@base;
            digits[count++] = (sbyte)(digit < 10 ? '0' + digit : 'a' + digit - 10);
            value /= (uint)@base;
         }
         while (value != 0);

         if (negative)
            Append((sbyte)'-');
         for (int i = count; i < width; ++i)
            Append((sbyte)'0');
         while (count > 0)
            Append(digits[--count]);
      }
   }
}

/*
 * XOR service variant that stores the key rotated one bit left in each byte and undoes the
 * rotation when handing it out, so GetKey returns the key as it was set. Both methods work on
 * copies, leaving the caller's string and the stored key unchanged.
 */
using GpsToolsNET;
using System;
namespace GpsViewNET
{
   unsafe class gtXorCryptServiceV2 : gtXorCryptService
   {
      #region Constructors, destructors, and operators
      public gtXorCryptServiceV2()
      {
         bool ok = false;
         try
         {
            if (m_err_num != 0)
               m_clear_err0();
            ok = true;
         }
         finally
         {
            if (!ok)
               this.nq();
         }
      }
      #endregion

      #region Encryption
      public override void SetKey(gtString strKey)
      {
         gtString string_key = new gtString(strKey);

         // Rotate left.
         sbyte* p_str = string_key.CharString();
         for (int i = 0; i < string_key.Len(); ++i)
         {
            // Casting to byte first stops sign extension, so the shifts see 0-255: 0x81 becomes
            // (0x102 | 0x01), truncated to 0x03.
            byte c = (byte)(p_str[i]);
            p_str[i] = (sbyte)((c << 1) | (c >> 7));
         }
         // The base adds its own reference to the copy, so the local reference is released right
         // after.
         base.SetKey(string_key);
         if (string_key != null && !Environment.HasShutdownStarted
            && string_key.ReleaseObject() == 0)
            string_key.ob();
      }

      public override gtString GetKey()
      {
         gtString key = base.GetKey();
         gtString result_key = new gtString(key);
         sbyte* p_str = result_key.CharString();

         // Rotate right.
         for (int i = 0; i < result_key.Len(); ++i)
         {
            byte c = (byte)(p_str[i]);
            // Inverse rotation: 0x03 gives (0x180 & 0x80) | 0x01 = 0x81.
            p_str[i] = (sbyte)((c << 7) & 0x80 | (c >> 1));
         }
         // Releases the reference that base.GetKey added; the caller owns result_key.
         if (key != null && !Environment.HasShutdownStarted
            && key.ReleaseObject() == 0)
            key.ob();

         return (result_key);
      }
      #endregion
   }
}

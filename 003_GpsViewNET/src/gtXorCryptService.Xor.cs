namespace GpsViewNET
{
   unsafe partial class gtXorCryptService
   {
      // XORs each byte with the key byte at its offset in the destination,
      // so a buffer can be (de)crypted in pieces at any offset.
      private void m_XorBuffer(uint offset, void* data, int len)
      {
         if (m_strKey == null || m_strKey.Len() == 0)
            return;

         sbyte* key = m_strKey.CharString();
         uint key_len = (uint)m_strKey.Len();
         for (int i = 0; i < len; ++i)
            ((sbyte*)data)[i] ^= key[(offset + (uint)i) % key_len];
      }
   }
}

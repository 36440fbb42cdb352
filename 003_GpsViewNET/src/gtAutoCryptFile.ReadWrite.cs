/*
 * Swaps the key and cipher service of a gtAutoCryptFile and sends each Read and Write through
 * them. Bytes are deciphered after reading and enciphered before writing, keyed by their position
 * in the file.
 */
using System;
namespace GpsViewNET
{
   // The key, the algorithm, and the read/write path through Encrypt/Decrypt.
   unsafe partial class gtAutoCryptFile
   {
      public override void SetKey(gtString strKey)
      {
         if (m_err_num != 0)
            m_clear_err0();

         // The new key gets its reference before the old one is released, so passing in the key
         // already held cannot drop its count to zero and destroy it.
         if (strKey != null)
            strKey.AddReference();
         if (m_strKey != null && !Environment.HasShutdownStarted
            && m_strKey.ReleaseObject() == 0)
            m_strKey.ob();
         m_strKey = strKey;
         // The service keeps its own key, so it must be told as well.
         if (m_service != null)
            m_service.SetKey(strKey);
      }

      /// Sets the encryption algorithm of the file; the key stays.
      public void SetEncryption(EncryptionAlgorithm algorithm)
      {
         if (m_err_num != 0)
            m_clear_err0();

         gtCryptService service;
         if (algorithm == EncryptionAlgorithm.Xor_v2)
            service = new gtXorCryptServiceV2();
         else if (algorithm == EncryptionAlgorithm.Xor)
            service = new gtXorCryptService();
         else
            service = new gtNOPCryptService();
         // A new service starts with the current key; any algorithm other than the two Xor ones
         // gets a gtNOPCryptService.
         service.SetKey(m_strKey);

         if (m_service != null && !Environment.HasShutdownStarted
            && m_service.ReleaseObject() == 0)
            m_service.ob();
         m_service = service;
         m_algorithm = algorithm;
      }

      public override int Read(void* data, int len)
      {
         // The position is taken before reading moves it, and only the bytes actually read are
         // deciphered.
         uint offset = Tell();
         int read = base.Read(data, len);
         if (read > 0)
            Decrypt(offset, data, read);
         return read;
      }

      // Encrypts a copy, so the caller's data stays plain.
      public override int Write(void* data, int len)
      {
         uint offset = Tell();
         byte* copy = (byte*)gt_lib.CARP_RAW_NEW(len);
         for (int i = 0; i < len; ++i)
            copy[i] = ((byte*)data)[i];
         Encrypt(offset, copy, len);
         int written = base.Write(copy, len);
         gt_lib.CARP_RAW_DELETE(copy);
         return written;
      }
   }
}

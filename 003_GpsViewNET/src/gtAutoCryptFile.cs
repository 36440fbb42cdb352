/*
 * Provides a file whose data passes through a selectable crypto service. It keeps the chosen
 * algorithm, a key string and a gtCryptService, and both constructors reach SetEncryption to set
 * them up. Encrypt and Decrypt hand each buffer, with its file offset, to the service and then
 * copy the service's error state onto the file. They do this only when both a service and a key
 * are present; otherwise the data stays as it is. GetKey prefers the locally held key and falls
 * back to asking the service.
 */
using GpsToolsNET;
using System;
namespace GpsViewNET
{
   unsafe partial class gtAutoCryptFile : gtEncryptedFile
   {
      private gtString m_strKey;
      private EncryptionAlgorithm m_algorithm;
      private gtCryptService m_service;

      public enum EncryptionAlgorithm
      {
         Xor_v2 = 2,
         Xor = 1,
         None = 0,
      }
      #region Constructors, destructors, and operators
      public gtAutoCryptFile(EncryptionAlgorithm algorithm)
      {
         // ok turns true only after every step succeeds; if SetEncryption or anything before it
         // throws, the finally block calls nq before the exception leaves the constructor.
         bool ok = false;
         try
         {
            if (m_err_num != 0)
               m_clear_err0();

            m_strKey = null;
            m_service = null;
            this.SetEncryption(algorithm);

            ok = true;
         }
         finally
         {
            if (!ok)
               this.nq();
         }
      }

      // Convenience method.  Provides an uncrypted file.
      // SetEncryption can be used to change the encryption later.
      public gtAutoCryptFile()
      {
         bool ok = false;
         try
         {
            if (m_err_num != 0)
               m_clear_err0();

            m_strKey = null;
            m_service = null;
            this.SetEncryption(EncryptionAlgorithm.None);

            ok = true;
         }
         finally
         {
            if (!ok)
               this.nq();
         }
      }
      #endregion

      #region Informations
      public override gtString GetKey()
      {
         if (m_err_num != 0)
            m_clear_err0();

         gtString string_key = null;
         // A local key is returned with an added reference that the caller owns; without one, the
         // service's own GetKey result is returned as is, and with neither, null.
         if (m_strKey != null)
         {
            m_strKey.AddReference();
            if (string_key != null && !Environment.HasShutdownStarted
               && string_key.ReleaseObject() == 0)
               string_key.ob();
            string_key = m_strKey;
         }
         else if (m_service != null)
         {
            string_key = m_service.GetKey();
         }

         return string_key;
      }

      /// Returns the encryption algorithm of the file.
      public EncryptionAlgorithm GetEncryption()
      {
         if (m_err_num != 0)
            m_clear_err0();
         return m_algorithm;
      }
      #endregion

      #region Encryption
      protected override void Encrypt(uint fileOffset, void* data, int dataSize)
      {
         if (m_err_num != 0)
            m_clear_err0();

         // Without a key the buffer passes through untouched, even when a service is set.
         if (m_service != null && m_strKey != null)
         {
            m_service.Encrypt(fileOffset, data, dataSize);
            this.m_copy_err(m_service);
         }
      }

      protected override void Decrypt(uint fileOffset, void* data, int dataSize)
      {
         if (m_err_num != 0)
            m_clear_err0();

         if (m_service != null && m_strKey != null)
         {
            m_service.Decrypt(fileOffset, data, dataSize);
            this.m_copy_err(m_service);
         }
      }
      #endregion
   }
}

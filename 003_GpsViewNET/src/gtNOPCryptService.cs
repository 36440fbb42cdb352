/*
 * Crypto service that keeps a reference-counted key but has empty Encrypt and Decrypt, so buffers
 * stay unchanged.
 */
using GpsToolsNET;
using System;
namespace GpsViewNET
{
   unsafe class gtNOPCryptService : gtCryptService
   {
      private gtString m_strKey;
      #region Constructors, destructors, and operators
      public gtNOPCryptService()
      {
         bool ok = false;
         try
         {
            if (m_err_num != 0)
               m_clear_err0();
            m_strKey = null;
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
         if (m_err_num != 0)
            m_clear_err0();

         // The new key gains its reference before the old one is released, so passing the key
         // already held cannot drop its count to zero and free it first.
         if (strKey != null)
            strKey.AddReference();
         // During process shutdown the old key is dropped without being released.
         if (m_strKey != null && !Environment.HasShutdownStarted)
         {
            if (m_strKey.ReleaseObject() == 0)
            {
               if (m_strKey != null)
                  m_strKey.ob();
            }
            m_strKey = null;
         }
         m_strKey = strKey;
      }

      public override gtString GetKey()
      {
         if (m_err_num != 0)
            m_clear_err0();

         // The caller receives its own reference and must release it.
         if (m_strKey != null)
            m_strKey.AddReference();
         return m_strKey;
      }

      public override void Encrypt(uint destinationOffset, void* data,
         int dataSize)
      {
      }

      public override void Decrypt(uint destinationOffset, void* data,
         int dataSize)
      {
      }
      #endregion
   }
}

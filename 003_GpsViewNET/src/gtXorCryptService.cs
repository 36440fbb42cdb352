/*
 * Crypto service that keeps a reference-counted key string. Encrypt and Decrypt make the same
 * m_XorBuffer call with identical arguments, so one transform serves both directions.
 */
using GpsToolsNET;
using System;
namespace GpsViewNET
{
   unsafe partial class gtXorCryptService : gtCryptService
   {
      private gtString m_strKey; // Initial key
      #region Constructors, destructors, and operators
      public gtXorCryptService()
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

         // Adds a reference to the new key before releasing the old one, so setting the same key
         // again cannot free it; during process shutdown the old key is dropped unreleased.
         if (strKey != null)
            strKey.AddReference();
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

         // The caller owns the added reference.
         if (m_strKey != null)
            m_strKey.AddReference();
         return m_strKey;
      }

      public override void Encrypt(uint destinationOffset, void* data,
         int len)
      {
         m_XorBuffer(destinationOffset, data, len);
      }

      public override void Decrypt(uint destinationOffset, void* data,
         int len)
      {
         m_XorBuffer(destinationOffset, data, len);
      }
      #endregion
   }
}

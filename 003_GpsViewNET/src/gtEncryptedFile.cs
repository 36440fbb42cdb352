/*
 * Abstract gtFile base for files that carry a key string and transform data by file offset;
 * subclasses implement key access and per-buffer Encrypt and Decrypt.
 */
using GpsToolsNET;
namespace GpsViewNET
{
   abstract class gtEncryptedFile : gtFile
   {
      public gtEncryptedFile()
      {
      }

      #region Encryption
      public abstract void SetKey(gtString strKey);

      public abstract gtString GetKey();

      unsafe protected abstract void
      Encrypt(uint fileOffset, void* data, int len);

      unsafe protected abstract void
      Decrypt(uint fileOffset, void* data, int len);
      #endregion
   }
}

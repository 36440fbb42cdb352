/*
 * Declares what a crypto service must supply: storing and returning a key string, and transforming
 * a pointer-addressed buffer of dataSize bytes, tagged with its destination offset, in each
 * direction.
 */
using GpsToolsNET;
namespace GpsViewNET
{
   abstract unsafe class gtCryptService : gtObject
   {
      public gtCryptService()
      {
      }

      #region Encryption
      public abstract void SetKey(gtString strKey);

      public abstract gtString GetKey();

      public abstract void Encrypt(uint destinationOffset, void* data,
         int dataSize);

      public abstract void Decrypt(uint destinationOffset, void* data,
         int dataSize);
      #endregion
   }
}

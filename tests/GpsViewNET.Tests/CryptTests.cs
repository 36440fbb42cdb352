/*
 * Xunit tests for the stream ciphers and the auto-encrypting file. Each cipher test runs Encrypt
 * or Decrypt in place on a pinned copy of a short NMEA sentence, so the shared Plain array is not
 * altered, and compares the result with the plain bytes or with another service's output. The file
 * tests write a temporary file through gtAutoCryptFile and read it back, checking both the bytes
 * stored on disk and the bytes the caller gets.
 */
using System.IO;
using System.Linq;
using System.Text;
using GpsViewNET;
using Xunit;

namespace GpsViewNET.Tests
{
   public unsafe class CryptTests
   {
      static readonly byte[] Plain = Encoding.ASCII.GetBytes("$GPGGA,123519,4807.038,N");

      /// <summary>
      /// Clones the input first because the services work in place through the pointer; fixed pins
      /// the array so the garbage collector cannot move it while the pointer is in use.
      /// </summary>
      static byte[] Crypt(gtCryptService service, uint offset, byte[] data, bool decrypt = false)
      {
         byte[] copy = (byte[])data.Clone();
         fixed (byte* p = copy)
         {
            if (decrypt)
               service.Decrypt(offset, p, copy.Length);
            else
               service.Encrypt(offset, p, copy.Length);
         }
         return copy;
      }

      [Fact]
      public void Xor_EncryptChangesTheData_DecryptRestoresIt()
      {
         var xor = new gtXorCryptService();
         xor.SetKey(new gtString("key"));
         byte[] encrypted = Crypt(xor, 7, Plain);
         Assert.NotEqual(Plain, encrypted);
         Assert.Equal((byte)(Plain[0] ^ (byte)'e'), encrypted[0]); // offset 7 -> key byte 7 % 3 = 1
         // Decrypting at the same offset undoes the XOR, since XOR with the same key byte twice
         // gives the original byte.
         Assert.Equal(Plain, Crypt(xor, 7, encrypted, true));
      }

      [Fact]
      public void XorV2_UsesTheKeyRotatedLeft_AndGetKeyGivesItBack()
      {
         var v2 = new gtXorCryptServiceV2();
         v2.SetKey(new gtString("k\u00e9y"));
         var v1 = new gtXorCryptService();
         v1.SetKey(new gtString("\u00d6\u00d3\u00f2")); // 'k' 0x6B -> 0xD6, 0xE9 -> 0xD3, 'y' 0x79 -> 0xF2
         // Equal output means V2 XORs with the rotated key bytes, while GetKey below still returns
         // the key as it was set.
         Assert.Equal(Crypt(v1, 0, Plain), Crypt(v2, 0, Plain));
         Assert.Equal("k\u00e9y", v2.GetKey().NETGetString());
      }

      [Fact]
      public void Nop_KeepsTheKey_AndLeavesTheData()
      {
         var nop = new gtNOPCryptService();
         nop.SetKey(new gtString("key"));
         Assert.Equal(Plain, Crypt(nop, 0, Plain));
         Assert.Equal("key", nop.GetKey().NETGetString());
      }

      [Fact]
      public void Offsets_PiecesAtTheirOffsetsMatchTheWhole_AndAnEmptyKeyLeavesTheData()
      {
         var xor = new gtXorCryptServiceV2();
         xor.SetKey(new gtString("abcd"));
         // Encrypting bytes 0 to 4 at offset 0 and the rest at offset 5 must match one pass over
         // the whole buffer, so the key position follows the stream offset, not the start of each
         // call.
         byte[] whole = Crypt(xor, 0, Plain);
         byte[] head = Crypt(xor, 0, Plain.Take(5).ToArray());
         byte[] tail = Crypt(xor, 5, Plain.Skip(5).ToArray());
         Assert.Equal(whole, head.Concat(tail).ToArray());

         // A null key is expected to read back as an empty string and to pass the data through
         // unchanged at any offset.
         xor.SetKey(null);
         Assert.Equal("", xor.GetKey().NETGetString());
         Assert.Equal(Plain, Crypt(xor, 3, Plain));
      }
   }

   public unsafe class AutoCryptFileTests
   {
      static readonly byte[] Plain = Encoding.ASCII.GetBytes("$GPRMC,123519,A,4807.038,N,01131.000,E");

      /// <summary>
      /// Asserts that Write reports every byte as written, then closes so the file is complete
      /// before it is read back.
      /// </summary>
      static void WriteFile(gtAutoCryptFile file, string path, byte[] data)
      {
         file.Open(new gtString(path), gtFile.OpenMode.Write);
         fixed (byte* p = data)
            Assert.Equal(data.Length, file.Write(p, data.Length));
         file.Close();
      }

      /// <summary>
      /// Seeks before reading so a test can start mid-file; a short read count fails the assert.
      /// </summary>
      static byte[] ReadFile(gtAutoCryptFile file, string path, uint offset, int len)
      {
         byte[] data = new byte[len];
         file.Open(new gtString(path), gtFile.OpenMode.Read);
         file.Seek(offset);
         fixed (byte* p = data)
            Assert.Equal(len, file.Read(p, len));
         file.Close();
         return data;
      }

      [Fact]
      public void XorV2File_StoresEncryptedBytes_AndReadsThemBackPlain()
      {
         string path = Path.GetTempFileName();
         var file = new gtAutoCryptFile(gtAutoCryptFile.EncryptionAlgorithm.Xor_v2);
         file.SetKey(new gtString("secret"));
         byte[] data = (byte[])Plain.Clone();
         WriteFile(file, path, data);

         Assert.Equal(Plain, data); // the caller's buffer stays plain
         byte[] stored = File.ReadAllBytes(path);
         Assert.Equal(Plain.Length, stored.Length);
         Assert.NotEqual(Plain, stored);
         Assert.Equal(Plain, ReadFile(file, path, 0, Plain.Length));
         Assert.Equal(Plain.Skip(9).Take(6), ReadFile(file, path, 9, 6)); // crypt offset = file offset
         File.Delete(path);
      }

      [Fact]
      public void SetEncryption_ChangesTheAlgorithm_AndKeepsTheKey()
      {
         string path = Path.GetTempFileName();
         var file = new gtAutoCryptFile();
         file.SetKey(new gtString("secret"));
         WriteFile(file, path, Plain);
         // A file built without an algorithm reports None and stores the bytes unchanged, even
         // though a key is set.
         Assert.Equal(gtAutoCryptFile.EncryptionAlgorithm.None, file.GetEncryption());
         Assert.Equal(Plain, File.ReadAllBytes(path));

         file.SetEncryption(gtAutoCryptFile.EncryptionAlgorithm.Xor);
         WriteFile(file, path, Plain);
         Assert.Equal("secret", file.GetKey().NETGetString());
         byte[] xor = File.ReadAllBytes(path);
         // The write starts at offset 0, so with Xor the first stored byte is the first plain byte
         // XORed with the key's first character.
         Assert.Equal((byte)(Plain[0] ^ (byte)'s'), xor[0]);

         file.SetEncryption(gtAutoCryptFile.EncryptionAlgorithm.Xor_v2);
         WriteFile(file, path, Plain);
         // Xor_v2 output differs from Xor output under the same key, which shows the switch of
         // algorithm took effect.
         Assert.NotEqual(xor, File.ReadAllBytes(path));
         File.Delete(path);
      }

      [Fact]
      public void OpeningAMissingFile_SetsTheError_AndReadGivesNothing()
      {
         var file = new gtAutoCryptFile(gtAutoCryptFile.EncryptionAlgorithm.Xor);
         file.Open(new gtString(Path.Combine(Path.GetTempPath(), "no-such-dir", "x.dat")), gtFile.OpenMode.Read);
         // The error number set by the failed open is expected to survive the later Read, which
         // returns 0.
         Assert.Equal(10005, file.GetErrNum());
         Assert.NotNull(file.GetErrText());
         byte[] data = new byte[4];
         fixed (byte* p = data)
            Assert.Equal(0, file.Read(p, 4));
         Assert.Equal(10005, file.GetErrNum());
      }
   }
}

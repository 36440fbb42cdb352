// The caller's part: writes a file through the auto-crypt file with a key and reads it
// back, appends numbers and strings to the string buffer, parses an NMEA date and time.
using System;
using System.IO;
using System.Linq;
using System.Text;
using GpsViewNET;

unsafe class Program
{
   static int Main(string[] args)
   {
      string path = args.Length > 0 ? args[0] : Path.Combine(Path.GetTempPath(), "gpsview-example.dat");
      byte[] plain = Encoding.ASCII.GetBytes("$GPRMC,123519,A,4807.038,N,01131.000,E");

      var file = new gtAutoCryptFile(gtAutoCryptFile.EncryptionAlgorithm.Xor_v2);
      file.SetKey(new gtString("secret"));
      file.Open(new gtString(path), gtFile.OpenMode.Write);
      fixed (byte* p = plain)
         file.Write(p, plain.Length);
      file.Close();

      byte[] stored = File.ReadAllBytes(path);
      byte[] back = new byte[plain.Length];
      file.Open(new gtString(path), gtFile.OpenMode.Read);
      fixed (byte* p = back)
         file.Read(p, back.Length);
      file.Close();

      Console.WriteLine("plain:     " + Encoding.ASCII.GetString(plain));
      Console.WriteLine("in file:   " + BitConverter.ToString(stored));
      Console.WriteLine("read back: " + Encoding.ASCII.GetString(back));
      bool differs = !stored.SequenceEqual(plain);
      bool equal = back.SequenceEqual(plain);
      Console.WriteLine("encrypted bytes differ: " + differs + ", read back equal: " + equal);

      var buffer = new gtStringBuffer(4);
      buffer.Append(new gtString("lat="));
      buffer.Append(4807);
      buffer.Append(new gtString(" hex="));
      buffer.Append(255, 16);
      buffer.Append(new gtString(" id="));
      buffer.Append(42, 10, 5);
      Console.WriteLine("buffer:    " + buffer.GetString().NETGetString());

      var time = new gtDateTime(new gtString("150324"), new gtString("123519.123"));
      var later = time.Add(new gtTimeSpan(TimeSpan.FromSeconds(90)));
      Console.WriteLine("date time: " + time.GetDateTimeNET().ToString("yyyy-MM-dd HH:mm:ss.fff")
         + ", +90 s: " + later.GetDateTimeNET().ToString("HH:mm:ss.fff")
         + ", diff: " + gtDateTime.DiffSeconds(time, later) + " s");
      return differs && equal ? 0 : 1;
   }
}

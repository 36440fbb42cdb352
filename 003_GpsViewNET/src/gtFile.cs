/*
 * Wraps a FileStream in the gtObject error model: each method clears the previous error, and a
 * caught exception is stored as error 10005 with its message instead of being thrown. Read and
 * Write return 0 on failure, so callers check GetErrNum to tell an error from the end of the file.
 */
using System;
using System.IO;
namespace GpsViewNET
{
   // A binary file. Read and Write are virtual, so that an encrypted file can
   // decrypt what it reads and encrypt what it writes at the file's position.
   unsafe class gtFile : gtObject
   {
      private FileStream m_stream;

      public enum OpenMode
      {
         Read = 0,
         Write = 1,
      }

      public gtFile()
      {
         m_stream = null;
      }

      public override void ob()
      {
         Close();
      }

      public void Open(gtString fileName, OpenMode mode)
      {
         if (m_err_num != 0)
            m_clear_err0();

         // Closing first means reopening never leaves the previous stream open; if opening fails,
         // m_stream stays null.
         Close();
         try
         {
            // Read mode needs an existing file; Write mode creates the file or truncates it to
            // zero length.
            if (mode == OpenMode.Read)
               m_stream = new FileStream(fileName.NETGetString(), FileMode.Open, FileAccess.Read);
            else
               m_stream = new FileStream(fileName.NETGetString(), FileMode.Create, FileAccess.Write);
         }
         catch (Exception ex)
         {
            m_to_gt_err(ex);
         }
      }

      // Returns the number of bytes read; 0 at the end of the file.
      public virtual int Read(void* data, int len)
      {
         if (m_err_num != 0)
            m_clear_err0();

         try
         {
            // The bytes pass through a managed array because FileStream works on arrays, not raw
            // pointers; with no open stream the null reference throws and is reported as an error.
            byte[] buffer = new byte[len];
            int read = m_stream.Read(buffer, 0, len);
            for (int i = 0; i < read; ++i)
               ((byte*)data)[i] = buffer[i];
            return read;
         }
         catch (Exception ex)
         {
            m_to_gt_err(ex);
         }
         return 0;
      }

      // Returns the number of bytes written.
      public virtual int Write(void* data, int len)
      {
         if (m_err_num != 0)
            m_clear_err0();

         try
         {
            byte[] buffer = new byte[len];
            for (int i = 0; i < len; ++i)
               buffer[i] = ((byte*)data)[i];
            m_stream.Write(buffer, 0, len);
            return len;
         }
         catch (Exception ex)
         {
            m_to_gt_err(ex);
         }
         return 0;
      }

      public uint Tell()
      {
         if (m_err_num != 0)
            m_clear_err0();
         // When no file is open the position reads as 0.
         return m_stream != null ? (uint)m_stream.Position : 0;
      }

      public void Seek(uint position)
      {
         if (m_err_num != 0)
            m_clear_err0();

         try
         {
            m_stream.Position = position;
         }
         catch (Exception ex)
         {
            m_to_gt_err(ex);
         }
      }

      public override void Close()
      {
         if (m_err_num != 0)
            m_clear_err0();

         if (m_stream != null)
         {
            m_stream.Close();
            // Setting the field to null makes a second Close, or ob after Close, do nothing.
            m_stream = null;
         }
      }

      private void m_to_gt_err(Exception ex)
      {
         gtString ex_what = new gtString(ex.Message);
         m_set_err(10005, ex_what.CharString());
      }
   }
}

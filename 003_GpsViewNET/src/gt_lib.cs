/*
 * Allocates and frees unmanaged memory through Marshal.AllocHGlobal and FreeHGlobal; each block
 * from CARP_RAW_NEW must be freed with CARP_RAW_DELETE.
 */
using System.Runtime.InteropServices;
namespace GpsViewNET
{
   // Native memory for the 8-bit string buffers.
   static unsafe class gt_lib
   {
      public static void* CARP_RAW_NEW(int size)
      {
         return (void*)Marshal.AllocHGlobal(size);
      }

      public static void CARP_RAW_DELETE(void* data)
      {
         Marshal.FreeHGlobal((System.IntPtr)data);
      }
   }
}

/*
 * Wraps a .NET TimeSpan in a gtObject and hands it back unchanged.
 */
using System;
namespace GpsViewNET
{
   class gtTimeSpan : gtObject
   {
      private TimeSpan m_time_span;

      internal gtTimeSpan(TimeSpan time_span)
      {
         m_time_span = time_span;
      }

      public TimeSpan GetTimeSpanNET()
      {
         return m_time_span;
      }
   }
}

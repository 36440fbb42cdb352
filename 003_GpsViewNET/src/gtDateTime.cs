/*
 * Wraps a System.DateTime in a gtObject so callers can build dates from packed numeric strings, do
 * arithmetic with gtTimeSpan, read components and convert back to .NET. Add and Substract leave
 * the instance unchanged and return a new gtDateTime; a null span yields a copy. Ticks offers a
 * process-wide millisecond counter measured from its own first call.
 */
using GpsToolsNET;
using System;

namespace GpsViewNET
{
   class gtDateTime : gtObject
   {
      private DateTime m_date_time;
      /// <summary>
      /// Shared by all instances; zero means Ticks has not run yet.
      /// </summary>
      private static long m_first_tick = 0;
      #region Constructors, destructors, and operators
      internal gtDateTime(DateTime time)
      {
         bool ok = false;
         try
         {
            m_date_time = time;
            ok = true;
         }
         finally
         {
            if (!ok)
               nq();
         }
      }
      public gtDateTime(gtString time)
      {
         bool ok = false;
         try
         {
            m_set_date_time(null, time);
            ok = true;
         }
         finally
         {
            if (!ok)
               nq();
         }
      }
      public gtDateTime(gtString date, gtString time)
      {
         bool ok = false;
         try
         {
            m_set_date_time(date, time);
            ok = true;
         }
         finally
         {
            if (!ok)
               nq();
         }
      }
      public gtDateTime(gtDateTime date_time)
      {
         bool ok = false;
         try
         {
            DateTime l_date_time = new DateTime(date_time.m_date_time.Ticks);
            m_date_time = l_date_time;
            ok = true;
         }
         finally
         {
            if (!ok)
               nq();
         }
      }
      /// <summary>
      /// Tick 0 is midnight, 1 January of year 1.
      /// </summary>
      public gtDateTime()
      {
         bool ok = false;
         try
         {
            DateTime l_date_time = new DateTime(0);
            m_date_time = l_date_time;
            ok = true;
         }
         finally
         {
            if (!ok)
               nq();
         }
      }
      #endregion

      #region Calculations
      public gtDateTime Add(gtTimeSpan time_span)
      {
         if (time_span == null)
            return new gtDateTime(this);

         TimeSpan time_span_net = time_span.GetTimeSpanNET();
         DateTime time_net =
            this.m_date_time.Add(time_span_net);

         return new gtDateTime(time_net);
      }

      public gtDateTime Substract(gtTimeSpan time_span)
      {
         if (time_span == null)
            return new gtDateTime(this);

         TimeSpan time_span_net = time_span.GetTimeSpanNET();
         DateTime time_net =
            this.m_date_time.Subtract(time_span_net);

         return new gtDateTime(time_net);
      }
      #endregion

      #region Convertion
      /// <summary>
      /// Only format 4 is handled, giving the culture's short date; any other value returns null.
      /// </summary>
      public gtString ToString(int frm)
      {
         gtString string_object = null;

         if (frm == 4) // gtds_ShortDate
         {
            string_object = new gtString(m_date_time.ToShortDateString());
         }

         return string_object;
      }
      #endregion

      #region Informations
      public int GetYear()
      {
         return m_date_time.Year;
      }
      public int GetMonth()
      {
         return m_date_time.Month;
      }
      public int GetDay()
      {
         return m_date_time.Day;
      }
      public int GetHour()
      {
         return m_date_time.Hour;
      }
      public int GetMinute()
      {
         return m_date_time.Minute;
      }
      public int GetSecond()
      {
         return m_date_time.Second;
      }
      public int GetMilisecond()
      {
         return m_date_time.Millisecond;
      }
      public static gtDateTime Now()
      {
         DateTime time = DateTime.Now;
         return new gtDateTime(time);
      }
      public static gtDateTime UTC()
      {
         DateTime time = System.DateTime.UtcNow;
         return new gtDateTime(time);
      }
      /// <summary>
      /// Fractional seconds are truncated toward zero, so 90.9 seconds gives 90 and -90.9 gives
      /// -90; a null argument gives 0.
      /// </summary>
      public static int DiffSeconds(gtDateTime first, gtDateTime last)
      {
         if (first != null && last != null)
         {
            TimeSpan time_span =
               last.m_date_time.Subtract(first.m_date_time);

            return (int)time_span.TotalSeconds;
         }

         return 0;
      }

      public static uint Ticks()
      {
         // The first call stores the current time and so returns about 0; later calls measure from
         // that moment.
         if (m_first_tick == 0)
         {
            DateTime time = DateTime.Now;
            m_first_tick = time.Ticks;
         }

         TimeSpan ticks = DateTime.Now.Subtract(new DateTime(m_first_tick));
         // DateTime ticks are 100 ns, so dividing by 10000 gives milliseconds; the cast to uint
         // keeps only the low 32 bits, so the count wraps after about 49.7 days.
         return (uint)(ticks.Ticks / 10000);
      }
      #endregion

      #region Other
      public DateTime GetDateTimeNET()
      {
         return m_date_time;
      }
      #endregion

      #region Implementation
      private void m_init()
      {
      }
      private void m_set_date_time(gtString date, gtString time)
      {
         // DateTime rejects year 0, so defaults of 1 January year 1 keep the constructor valid
         // when no date is given.
         int year = 1;  // We need some valid default date.
         int mon = 1;
         int day = 1;

         int hour = 0;
         int min = 0;
         int sec = 0;
         int ms = 0;   
      
         // Parse the date.
         if (date != null)
         {
            // The date is read as a DDMMYY number: 150623 gives day 15, mmyy 1506, month 6 and
            // year 150623 - 150600 = 23, which becomes 2023; a year of 85 would become 1985.
            int date_n = date.ToInt();
            day = date_n / 10000;
            int mmyy = date_n / 100;
            mon = mmyy % 100;
            year = date_n - mmyy * 100;
            if (year < 80)
               year = year + 2000;
            else
               year = year + 1900;
         }

         // Parse the time
         if (time != null)
         {
            // The time is read as HHMMSS with fractional seconds: 123456.789 gives hour 12, minute
            // 1234 % 100 = 34 and sec_ms 56.789, split into 56 seconds and 789 ms.
            double time_n = time.ToDouble();
            hour = (int)(time_n / 10000);
            min = (int)(time_n / 100) % 100;
            double sec_ms = time_n - hour * 10000 - min * 100;

            sec = (int)sec_ms;
            // The small 0.000005 is added before truncation so a product such as 788.99999 from
            // floating-point error still yields 789.
            ms = (int)((sec_ms - sec) * 1000 + 0.000005);

         }

         try
         {
            DateTime d_t = new DateTime(year, mon, day, hour, min, sec, ms);

            m_date_time = d_t;
         }
         catch (Exception)
         {
            // Any out-of-range component, such as month 13 or second 61, lands here and sets the
            // fixed value 1 January year 1, 01:01:01.001 instead of throwing.
            DateTime d_t = new DateTime(1, 1, 1, 1, 1, 1, 1);
            m_date_time = d_t;
         }
      }
      #endregion
   }
}

/*
 * Formats a TimeSpan as hours, minutes, seconds and hundredths, and emails it appended to a
 * message.
 */
using System;

namespace DataHelper
{
    public class TimeLogger
    {
        public static string GetTimeElapsed(TimeSpan ts)
        {
            // Days are dropped because this reads the Hours component, not the total.
            return string.Format("{0:00}h:{1:00}m:{2:00}.{3:00}s", ts.Hours, ts.Minutes, ts.Seconds, ts.Milliseconds / 10);
        }

        public static void EmailTimeElapsed(string message, string subject, string toEmail, TimeSpan ts)
        {
            EmailHelper.Email(string.Format("{0} {1}", message, GetTimeElapsed(ts)), subject, toEmail);
        }
    }
}

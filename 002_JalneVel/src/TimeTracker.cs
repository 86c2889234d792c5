using System;
using System.Diagnostics;

namespace JalneVel
{
    /// <summary>One stopwatch for the whole program: StartTime before a job, EndTime after it.</summary>
    public class TimeTracker
    {
        private static readonly Stopwatch watch = new Stopwatch();

        public static void StartTime()
        {
            watch.Restart();
        }

        /// <summary>Seconds since StartTime, to two decimals.</summary>
        public static double EndTime()
        {
            watch.Stop();
            return Math.Round(watch.Elapsed.TotalSeconds, 2);
        }
    }
}

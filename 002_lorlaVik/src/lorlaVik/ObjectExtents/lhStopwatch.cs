/*
 * Stopwatch that runs from construction and prints the time between successive StopPeriod calls,
 * numbered by Period.
 */
using lorlaVik.AutoCad;
using System.Diagnostics;

namespace lorlaVik.ObjectExtents
{
    public class lhStopwatch : Stopwatch
    {
        public double LastStop { get; set; }
        public int Period { get; set; }

        public string Job { get; set; }
        public lhStopwatch(string job="")
        {
            Job = job;
            LastStop = 0;
            Period=0;
            Start();
        }
        public void StopPeriod(string period)
        {
            Stop();
            $"  -  Time for [{Job}].({Period += 1}).{{{period}}}: {(Elapsed.TotalMilliseconds - LastStop).ToString()}".WriteLine();
            // Example: if the previous stop was at 120 ms and the watch now reads 350 ms, 230 is
            // printed and LastStop becomes 350.
            LastStop = Elapsed.TotalMilliseconds;
            Start();            
        }
        public void EndJob(bool extra=true)
        {
            // Stops the watch without restarting it and prints the total in seconds.
            Stop();
            $"Totaltime for [{Job}]: {Elapsed.TotalSeconds.ToString("[0.00s]")}{(extra ? "\n------------------\n" : "")}".WriteLine();
        }
    }
}

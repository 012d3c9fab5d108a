/*
 * Wraps the AutoCAD progress meter and times each step with lhStopwatch, printing results to the
 * debug output. StartJob must run first, because it creates the Stopwatch that Step, StopPeriod
 * and EndJob use. Only StopPeriod and EndJob advance the meter.
 */
using Autodesk.AutoCAD.Runtime;
using System.Diagnostics;
using System.Windows.Controls;

namespace lorlaVik.ObjectExtents
{
    public class lhProgressMeter : ProgressMeter
    {
        public int Steps { get; set; }
        public string LastPeriod { get; set; }
        public string Job { get; set; }
        public lhStopwatch Stopwatch { get; set; }

        public void StartJob(int steps)
        {
            // Job is shown as the meter caption, so set it before calling. The stopwatch's own Job
            // stays unset.
            Steps = steps;
            Stopwatch = new lhStopwatch();
            Start(Job);
            Stopwatch.Start();
        }

        public void Step(string period, int miliseconds = 5)
        {
            LastPeriod = period;
            // The limit is reset on every step, and the meter is not advanced here.
            SetLimit(Steps);
            Stopwatch.StopPeriod(period);

            string exception = System.String.Concat(System.Math.Floor(Stopwatch.Elapsed.TotalSeconds));

            // Example with the default 5: 12.3456789 s floors to "12", which is short enough, so
            // the text is Round(..., 5) = "12.34568". Step(int) passes 2, so 123 s gives a
            // 3-character floor that is kept as "123".
            if (exception.Length > miliseconds)
            {
                exception = exception.Substring(0, System.Math.Min(5, exception.Length));
            }
            else
            {
                exception = System.String.Concat(System.Math.Round(Stopwatch.Elapsed.TotalSeconds, miliseconds));
            }

            // The percentage uses the stopwatch's period count. For example, 3 periods of 12 steps
            // gives 25.
            int perc = (int)((double)Stopwatch.Period / Steps * 100);
            string s = string.Format("{0} step (in {1} seconds) - {2}% procced - Period: {3} ", Stopwatch.Period, exception, perc, period);
            Debug.Print(s);
        }

        public void Step(int miliseconds = 2)
        {
            Step("...", miliseconds);
        }

        public void StopPeriod(string period = null, int miliseconds = 5)
        {
            if (period == null)
            {
                // Falls back to the label of the last Step.
                period = LastPeriod;
            }
            MeterProgress();
            Stopwatch.StopPeriod(period);

            string exception = System.String.Concat(System.Math.Floor(Stopwatch.Elapsed.TotalSeconds));

            if (exception.Length > miliseconds)
            {
                exception = exception.Substring(0, System.Math.Min(5, exception.Length));
            }
            else
            {
                exception = System.String.Concat(System.Math.Round(Stopwatch.Elapsed.TotalSeconds, miliseconds));
            }

            int perc = (int)((double)Stopwatch.Period / Steps * 100);

            string s = string.Format("{0} step (in {1} seconds) - {2}% procced - Period: {3} ", Stopwatch.Period, exception, perc, period);
            Debug.Print(s);
        }

        public void EndJob(string period = "Ending")
        {
            MeterProgress();
            Stopwatch.EndJob(true);
        }
    }

    /// <summary>
    /// Period counts stops. LastStop holds the elapsed seconds at the previous stop, so each line
    /// prints the time since that stop. Start resumes rather than resets, so Elapsed is cumulative.
    /// </summary>
    public class lhStopwatch : Stopwatch
    {
        public double LastStop { get; set; }
        public int Period { get; set; }
        public string Job { get; set; }

        public void StopPeriod(string period)
        {
            Stop();
            Period++;

            Debug.Print(Job + " - " + (Elapsed.TotalSeconds - LastStop).ToString() + " - " + period + " - " + Period);
            LastStop = Elapsed.TotalSeconds;

            Start();
        }

        public void EndJob(bool extra = true)
        {
            // Counts one final period and leaves the watch stopped.
            if (extra)
            {
                Stop();
                Period++;
                LastStop = Elapsed.TotalSeconds;
            }
            Debug.Print("Duration: " + Job + " - period analysed: " + Period + " - total time: " + Elapsed.TotalSeconds);
        }
    }
}

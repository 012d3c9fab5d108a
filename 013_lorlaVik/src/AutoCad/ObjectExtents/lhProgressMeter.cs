/*
 * lhProgressMeter drives AutoCAD's progress bar and can time its work through an lhStopwatch,
 * which extends System.Diagnostics.Stopwatch to measure named periods between successive
 * StopPeriod calls. Both classes append their messages to the one static Messages list and pass
 * each new entry to WriteLine, Princ or Debug.Print. A run builds the meter, calls StartJob to set
 * the limit, advances with Step, closes timed periods with StopPeriod and finishes with EndJob,
 * which ends the stopwatch before stopping the meter.
 */
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;

namespace lorlaVik.AutoCad.ObjectExtents
{
    public class lhProgressMeter : ProgressMeter
    {
        /// <summary>
        /// Shared by every meter and stopwatch; nothing here removes entries, so the list keeps
        /// growing.
        /// </summary>
        public static List<string> Messages = new List<string>();
        public int Steps { get; set; }
        public string LastPeriod { get; set; }
        public string Job { get; set; }
        public lhStopwatch Stopwatch { get; set; }
        public int StepCount = 0;
        public int LastStepCount = 0;
        /// <summary>
        /// Reuses the caller's stopwatch, so unlike the other constructor it logs no start line
        /// itself; the stopwatch logged one when it was built.
        /// </summary>
        public lhProgressMeter(lhStopwatch sw, int steps = 0)
        {
            LastPeriod = "";
            Job = sw.Job.Any(":..") ? sw.Job : sw.Job + ":..";
            Start(Job);
            Stopwatch = sw;
            if (steps > 0) StartJob(steps);
        }
        /// <summary>
        /// With sw false, Stopwatch stays null and StopPeriod and EndJob skip all timing.
        /// </summary>
        public lhProgressMeter(string job, int steps = 0, bool sw = true)
        {
            LastPeriod = "";
            Job = job.Any(":..") ? job : job + ":..";
            Start(Job);
            Messages.Add("\n<ProgressMeterStart [" + Job.Rem(":...") + "]");
            Messages.Last().WriteLine();
            if (sw) Stopwatch = new lhStopwatch(job, true);
            if (steps > 0) StartJob(steps);
        }
        /// <summary>
        /// SetLimit runs before Start so the bar starts with its total, and the MeterProgress call
        /// then advances it once right away.
        /// </summary>
        public void StartJob(int steps)
        {
            Steps = steps;
            SetLimit(Steps);
            Start();
            MeterProgress();
        }
        /// <summary>
        /// Only records the label for the next StopPeriod; StepCount is not increased.
        /// </summary>
        public void Step(string period, int miliseconds = 1)
        {
            LastPeriod = period;
            if (miliseconds > 0) System.Threading.Thread.Sleep(miliseconds);
            MeterProgress();
        }
        public void Step(int miliseconds = 2)
        {
            // The pause applies only to jobs of fewer than 20 steps, so long loops pay no delay
            // per step.
            if (miliseconds > 0 && Steps < 20) System.Threading.Thread.Sleep(miliseconds);
            StepCount++;
            MeterProgress();
        }
        public void StopPeriod(string period = null, int miliseconds = 5)
        {
            // r is handed to the stopwatch as the period's step count, e.g. 4 steps over 10 ms
            // give an average of 2.5 ms.
            int r = StepCount - LastStepCount; 
            if (miliseconds > 0) System.Threading.Thread.Sleep(miliseconds);
            MeterProgress();
            if (Stopwatch != null)
            {
                Stopwatch.StopPeriod(period != null ? period : LastPeriod, r);
            }
        }
        /// <summary>
        /// Closes a last period with 0 steps so no average is printed, ends the stopwatch, logs the
        /// end tag and only then stops the meter.
        /// </summary>
        public void EndJob(string period = "Ending")
        {
            MeterProgress();
            if (Stopwatch != null)
            {
                Stopwatch.StopPeriod(period, 0);
                Stopwatch.EndJob();
            }
            Messages.Add("ProgressMeterEnd [" + Job.Rem(":...") + "] \n/>\n"); Messages.Last().WriteLine();
            Stop();
        }
        public void WriteLine(string mes)
        {
            Messages.Add(">>>>>>> " + mes); Messages.Last().WriteLine();
        }
        public void Princ(string mes)
        {
            Messages.Add(">>>>>>> " + mes); Messages.Last().Princ();
        }
    }
    public class lhStopwatch : Stopwatch
    {
        public double LastStop { get; set; }
        public int Period { get; set; }
        public string Job { get; set; }
        public bool PrincToDebug = true;
        public lhStopwatch(string job = "", bool debug_print = true)
        {
            Job = job; LastStop = 0; Period = 0;
            PrincToDebug = debug_print;
            lhProgressMeter.Messages.Add("\n<Stopwatch.Start [" + Job.Rem(":...") + "]");
            lhProgressMeter.Messages.Last().WriteLine();
            if (PrincToDebug) System.Diagnostics.Debug.Print(lhProgressMeter.Messages.Last());
            Start();
        }
        /// <summary>
        /// Elapsed keeps accumulating across Stop and Start, so a period is Elapsed minus LastStop:
        /// at 150 ms with LastStop 100, dt is 50; Stopping first keeps message writing out of the
        /// next period.
        /// </summary>
        public double StopPeriod(string period, int steps = 0)
        {
            Stop();
            double dt = Elapsed.TotalMilliseconds - LastStop;

            lhProgressMeter.Messages.Add("  -  Time for [" + Job + "].(" + ++Period + ").{" + period + "}: " + dt.Round(5) + 
		(steps > 0 ? "(" + steps.ToString() + "/Avr=" + (dt / steps).Round(7) + ")" : ""));
            lhProgressMeter.Messages.Last().WriteLine();
            if (PrincToDebug) System.Diagnostics.Debug.Print(lhProgressMeter.Messages.Last());
            LastStop = Elapsed.TotalMilliseconds;
            Start();
            return dt;
        }
        public void WriteLine(string mes)
        {
            lhProgressMeter.Messages.Add(">>>>>>> " + mes); lhProgressMeter.Messages.Last().WriteLine();
        }
        public void Princ(string mes)
        {
            lhProgressMeter.Messages.Add(">>>>>>> " + mes); lhProgressMeter.Messages.Last().Princ();
        }
        /// <summary>
        /// Stops without restarting and reports the total time since the constructor's Start, in
        /// seconds.
        /// </summary>
        public void EndJob()
        {
            bool rrr = true;
            Stop();
            lhProgressMeter.Messages.Add("Stopwatch.End: [" + Job + "]: Totaltime=" + Elapsed.TotalSeconds.ToString("[0.00s]") + (rrr ? "\n/>\n" : ""));
            lhProgressMeter.Messages.Last().WriteLine();
            if (PrincToDebug) System.Diagnostics.Debug.Print(lhProgressMeter.Messages.Last());
        }
    }
}

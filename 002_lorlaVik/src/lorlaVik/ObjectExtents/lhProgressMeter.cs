/*
 * Wraps AutoCAD's progress meter with a command-line job banner and an optional lhStopwatch that
 * prints per-period timings. The expected order is: construct, call StartJob unless steps were
 * given, call Step or StopPeriod repeatedly, then call EndJob. Each Step advances the bar by one
 * tick. StopPeriod also reports the time spent since the previous period.
 */
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using lorlaVik.AutoCad;
using System.Threading;

namespace lorlaVik.ObjectExtents
{
    public class lhProgressMeter : ProgressMeter
    {
        public int Steps { get; set; }
        public string LastPeriod { get; set; }
        public string Job { get; set; }
        public lhStopwatch Stopwatch {  get; set; }
        public lhProgressMeter(lhStopwatch sw,int steps=0)
        {            
            LastPeriod = "";
            // Adds the ":.." suffix only when the job name lacks it. The stopwatch is taken as
            // given, and no Begin line is printed.
            Job = sw.Job.Any(new[] { ":.." }) ? sw.Job : sw.Job + ":..";
            Start(Job);
            Stopwatch = sw;
            if(steps>0)StartJob(steps);
        }
        public lhProgressMeter(string job, int steps=0,bool sw=true)
        {
            LastPeriod = "";
            Job = job.Any(new[] { ":.." }) ? job : job + ":..";
            Start(Job);
            $"\n------------------\nBegin Job [{Job.Rem(":...")}]".WriteLine();
            if (sw) Stopwatch = new lhStopwatch(job);
            if (steps > 0) StartJob(steps);
            
        }
        public void StartJob(int steps) 
        {
            Steps = steps;
            SetLimit(Steps);
            Start();
            MeterProgress();
        }
        /// <summary>
        /// Records the period name for a later StopPeriod, pauses, and then advances one tick. A
        /// value of zero or less skips the pause.
        /// </summary>
        public void Step(string period,int miliseconds=5)
        {
            LastPeriod = period;
            if(miliseconds>0) Thread.Sleep(miliseconds);
            MeterProgress();
        }
        public void Step(int miliseconds = 2)
        {
            if (miliseconds > 0) Thread.Sleep(miliseconds);
            MeterProgress();
        }
        /// <summary>
        /// If no period name is given, it uses the name set by the last Step(string) call.
        /// </summary>
        public void StopPeriod(string period=null,int miliseconds=5)
        {
            if(miliseconds>0) Thread.Sleep(miliseconds);
            MeterProgress();
            if (Stopwatch != null) Stopwatch.StopPeriod(period??LastPeriod);
        }
        /// <summary>
        /// Closes the last timing period, prints the total time without the stopwatch's own
        /// separator, and then stops the meter.
        /// </summary>
        public void EndJob(string period="Ending")
        {
            MeterProgress();
            if (Stopwatch != null)
            {
                Stopwatch.StopPeriod(period);
                Stopwatch.EndJob(false);
            }
            $"End job [{Job.Rem(":...")}]\n------------------\n".WriteLine();
            Stop();
        }
    }   
}

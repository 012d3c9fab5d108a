// A plain stand-in for AutoCAD's .NET API, written for this project: the host's UI thread for commands written as
// async methods (vallavan's solids, 3D frame and chat). AutoCAD runs a command on its UI thread; a command written as an
// async method returns at its first await, and AutoCAD runs the rest on that thread when the awaited task ends.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Threading;

namespace AcStandIn
{
    public static partial class Host
    {
        /// <summary>
        /// Runs a command as the host's UI thread does: what an async command posts back after an await runs on this
        /// thread, and this returns when the command and all its async parts are done (or one waits a minute for
        /// nothing). An exception of an async part is thrown here.
        /// </summary>
        public static void RunCommand(Action command)
        {
            var previous = SynchronizationContext.Current;
            var ui = new UiThreadContext();
            SynchronizationContext.SetSynchronizationContext(ui);
            try { command(); ui.RunUntilDone(); }
            finally { SynchronizationContext.SetSynchronizationContext(previous); }
        }

        private sealed class UiThreadContext : SynchronizationContext
        {
            private readonly BlockingCollection<KeyValuePair<SendOrPostCallback, object>> posted = new BlockingCollection<KeyValuePair<SendOrPostCallback, object>>();
            private int running;
            public override void OperationStarted() => Interlocked.Increment(ref running);
            public override void OperationCompleted()
            {
                if (Interlocked.Decrement(ref running) == 0) posted.Add(new KeyValuePair<SendOrPostCallback, object>(null, null));
            }
            public override void Post(SendOrPostCallback d, object state) => posted.Add(new KeyValuePair<SendOrPostCallback, object>(d, state));
            public override SynchronizationContext CreateCopy() => this;

            public void RunUntilDone()
            {
                while (Volatile.Read(ref running) > 0 || posted.Count > 0)
                {
                    if (!posted.TryTake(out var item, 60000)) return;
                    item.Key?.Invoke(item.Value);
                }
            }
        }
    }
}

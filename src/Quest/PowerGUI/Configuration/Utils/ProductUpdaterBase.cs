/*
 * Base for background workers: Start runs a delegate on a lowest-priority background thread that
 * inherits the caller's UI culture, and Stop raises m_Stop and waits for that thread to end.
 * Derived code polls m_Stop, must set m_StartedEvent once running because Stop waits on it, and
 * calls SetComplete to raise CompleteEvt.
 */
using System;
using System.Threading;

namespace Quest.PowerGUI.Configuration.Utils
{
    public class ProductUpdaterBase
    {
        protected EventWaitHandle m_StartedEvent;
        protected object m_SyncObj;
        protected Thread m_Thread;
        /// <summary>
        /// Volatile so the worker thread sees a stop request written from another thread.
        /// </summary>
        protected volatile bool m_Stop;
        public event EventHandler CompleteEvt;

        private void OnComplete(EventArgs args)
        {
            if (CompleteEvt != null)
                CompleteEvt(this, args);
        }

        /// <summary>
        /// Raises CompleteEvt synchronously on whichever thread calls this, with empty event
        /// arguments.
        /// </summary>
        protected void SetComplete()
        {
            OnComplete(EventArgs.Empty);
        }

        protected ProductUpdaterBase()
        {
            m_StartedEvent = new EventWaitHandle(false, EventResetMode.ManualReset);
            m_SyncObj = new object();
        }

        ~ProductUpdaterBase()
        {
            // Stop also runs at finalization, so an abandoned updater still asks its thread to
            // end.
            Stop();
        }

        protected void Start(ThreadStart start)
        {
            // Reset before the new thread starts, so a Set left over from an earlier run cannot
            // let Stop skip waiting.
            m_StartedEvent.Reset();
            m_Thread = new Thread(start);
            m_Thread.CurrentUICulture = Thread.CurrentThread.CurrentUICulture;
            m_Thread.IsBackground = true;
            m_Thread.Name = "Update Thread";
            m_Thread.Priority = ThreadPriority.Lowest;
            m_Thread.Start();
        }
        public void Stop()
        {
            m_Stop = true;

            if (m_Thread != null)
            {
                if (m_Thread.IsAlive)
                {
                    // Blocks until the worker sets m_StartedEvent; a live thread that never sets
                    // it would hold Stop here indefinitely.
                    m_StartedEvent.WaitOne();
                    m_Thread.Join();
                }
                m_Thread = null;
            }
        }
    }
}

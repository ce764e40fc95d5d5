/*
 * Implements ILogger by handing each message or progress value to whatever handlers are subscribed
 * to the matching event. With no subscribers, each call does nothing.
 */
namespace FacebookInfoBot.GUI
{
    class EventBasedLogger : ILogger
    {
        public delegate void LogHandler(string message);
        public delegate void ProgressHandler(int percent);

        public event LogHandler Log;
        public event LogHandler Debug;
        public event ProgressHandler Progress;

        public void WriteLog(string message)
        {
            if (Log != null)
                Log(message);
        }

        public void WriteDebug(string message)
        {
            if (Debug != null)
                Debug(message);
        }

        public void ReportProgress(int percent)
        {
            if (Progress != null)
                Progress(percent);
        }
    }
}

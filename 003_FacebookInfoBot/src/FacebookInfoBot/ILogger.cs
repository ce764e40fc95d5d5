namespace FacebookInfoBot
{
    /// <summary>
    /// Receives the log lines, debug lines and progress of a long-running job.
    /// </summary>
    public interface ILogger
    {
        void WriteLog(string message);

        void WriteDebug(string message);

        void ReportProgress(int percent);
    }
}

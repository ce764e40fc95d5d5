using System;
using System.IO;
using System.Text;
using System.Threading;
using System.Reflection;

namespace LogHelper
{
    /// <summary>
    /// This enum defines the log levels available for the logger utility.
    /// The log levels have a hierarchial structure: Any log message in Critical or Error
    /// level, will be logged in the log file. Messages with Warning Level are logged
    /// when Logger.DefaultLogLevel = Warning or Info or Verbose. If set 
    /// to default = Error or Critical, then warning messages are not logged in the log file.
    /// </summary>
    public enum LogLevel
    {
        /// <summary>
        /// Critical error, these messages should be logged always, irrespective of the DefaultLogLevel 
        /// set by the user. These messages are logged when the application encounters a critical
        /// error like any system level failures etc
        /// </summary>
        Critical = 0, 
        /// <summary>
        /// Messages are of type error, should be logged, these messages are logged when the 
        /// application encounters an error that does not result in a system failure or application crash
        /// </summary>
        Error = 1, 
        /// <summary>
        /// Warning messages can optionally be logged. These messages are logged all those events
        /// that have the potential to cause errors later in the application or for which  some action
        /// needs to be taken. These messages do no stop the application from functioning
        /// </summary>
        Warning = 2, 
        /// <summary>
        /// Messages for provding information about the initalization etc, can be logged
        /// for debugging purposes. Mostly should be switched off in production
        /// </summary>
        Info = 3, 
        /// <summary>
        /// Logs some messages that are very detailed in nature like function level tracing messages etc
        /// Mostly useful for debugging.
        /// </summary>
        Verbose = 4,
        /// <summary>
        /// Detailed tracing, at the level of Verbose
        /// </summary>
        Debug = Verbose,
    }

    /// <summary>
    /// This class is responsible for logging the error information to the Application Log
    /// </summary>
    public class Logger
    {
        #region Constuctors
        
        /// <summary>
        /// Default constructor
        /// </summary>
        public Logger()
        {
        }

        #endregion

        #region Private member variables
        private static Logger m_Logger;
        private FileStream m_FileStream;
        private static string m_LogFileName;
        private static string m_LogLocation;
        private static string m_BackUpLogsLocation = "Logs";
        private static string m_LogBackupFileName;
        private static long m_FileSize;
        private static int m_TimeIntervalForFileSizeChecker;
        private static Thread logWriterThread = null;
        private static LogQueue<string> logQueue = new LogQueue<string>();

        /// <summary>
        /// This constant specifies the maximum number of records that can be processed,
        /// for writing data to the log. This is a way of limiting the i/o frequency on 
        /// the system if the loggin is heavy
        /// </summary>
        private static int NUMBER_OF_LOGS_TO_WRITE = 30;

        /// <summary>
        /// A variable that determines whether the log thread should be working or not
        /// </summary>
        private static volatile bool m_LogingStarted = false;

        /// <summary>
        /// Sets the default logging level for the entire application. Default 
        /// is set to Info
        /// </summary>
        private static LogLevel m_DefaultLogLevel = LogLevel.Info;
        #endregion

        #region Public Static Properties
        /// <summary>
        /// Gets or Sets the default log level for the entire application
        /// </summary>
        static public LogLevel DefaultLogLevel
        {
            get
            {
                return m_DefaultLogLevel;
            }

            set
            {
                m_DefaultLogLevel = value;
            }
        }

        /// <summary>
        /// Gets or Sets the application directory path, where application log files will be created.
        /// If set to empty or Null, the current exe directory is considred as the logging location
        /// </summary>
        public static string LogLocation
        {
            get
            {
                if (!string.IsNullOrEmpty(m_LogLocation))
                {
                    return m_LogLocation;
                }
                else
                {
                    // When no location is set, the folder of the module of the running assembly is
                    // used, resolved to an absolute path.
                    return Path.GetFullPath(Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetModules()[0].FullyQualifiedName));
                }               
            }
            set
            {
                m_LogLocation = value;
            }
        }


        #endregion        

        #region Public Methods
        /// <summary>
        /// This method provides a single shared Logger instance
        /// </summary>
        /// <returns>LoggerHelper instance</returns>
        public static Logger Instance()
        {
            // The check and the assignment are not atomic, so two threads calling this for the
            // first time at once can each create their own instance. The state is static, so
            // either instance works on the same queue and settings.
            if (m_Logger == null)
            {
                m_Logger = new Logger();
            }

            return m_Logger;
        }

        /// <summary>
        /// This method is used record log information about an exception,
        /// to the application log. This is typically used in trace and catch blocks
        /// </summary>
        /// <param name="severity">Indicate the severity of the Log. This decides whether this 
        /// record will be logged or not. Logs with severity level Crtical and Error are always logged</param>
        /// <param name="fileName">Indicates the file name where the exception occurred</param>
        /// <param name="functionName">Specifies the function where the exception occurred</param>
        /// <param name="logMessage">Specifies the log message</param>
        public void Write(LogLevel severity, string fileName, string functionName, string logMessage)
        {
            try
            {
                // Lower enum values are more severe, so a message passes only when its value is at
                // or below the default level. With the level at Warning (2), Info (3) and Verbose
                // (4) are dropped, while Critical (0) is never dropped.
                if (m_DefaultLogLevel < severity)
                {
                    return;
                }

                //Replace CRLF with spaces so that all Log information is logged without breaks
                logMessage = logMessage.Replace("\r\n", " ");
                StringBuilder builder = new StringBuilder();
                // DateTime.Now.ToString() follows the current culture's format, so timestamps can
                // differ between machines with different regional settings.
                builder.Append(DateTime.Now.ToString() + "\t");                     //Timestamp
                // GetHashCode on an enum yields its underlying integer, so the file records the
                // number (for example 2 for Warning) rather than the level name.
                builder.Append(severity.GetHashCode().ToString() + "\t");           //Severity
                builder.Append(fileName + "\t");                                    //FileName
                builder.Append(functionName.ToString() + "\t");                     //functionName
                builder.Append(logMessage.ToString() + "\t");                       //logMessage

                ////Append the log matter to the queue
                try
                {
                    // The outer lock on logQueue is the same one the writer thread holds while it
                    // drains a batch, so a message cannot be enqueued halfway through a batch.
                    lock (logQueue)
                    {
                        logQueue.Enqueue(builder.ToString());
                        Console.WriteLine(builder.ToString());

                    }
                }
                catch (Exception ex)
                {
                    throw;
                }
            }
            catch (Exception exc)
            {
                throw;
            }
        }

        /// <summary>
        /// This method is used record log information about an exception,
        /// to the application log. This is typically used in trace and catch blocks
        /// </summary>
        /// <param name="severity">Indicate the severity of the Log. This decides whether this 
        /// record will be logged or not. Logs with severity level Crtical and Error are always logged</param>
        /// <param name="fileName">Indicates the file name where the exception occurred</param>
        /// <param name="functionName">Specifies the function where the exception occurred</param>
        /// <param name="logMessage">Specifies the log message</param>
        /// <param name="stackTrace">Specifies any information of the stack trace if exists</param>
        public void Write(LogLevel severity, string fileName, string functionName, string logMessage, string stackTrace)
        {        
            try
            {
                if (m_DefaultLogLevel < severity)
                {
                    return;
                }

                //Replace CRLF with spaces so that all Log information is logged without breaks
                logMessage = logMessage.Replace("\r\n", " ");
                stackTrace = stackTrace.Replace("\r\n", " ");
                StringBuilder builder = new StringBuilder();
                builder.Append(DateTime.Now.ToString() + "\t");                     //Timestamp
                builder.Append(severity.GetHashCode().ToString() + "\t");           //Severity
                builder.Append(fileName + "\t");                                    //FileName
                builder.Append(functionName.ToString() + "\t");                     //functionName
                builder.Append(logMessage.ToString() + "\t");                       //logMessage   
                builder.Append(stackTrace + "\t");                                  //stackTrace

                //Append the log matter to the queue
                try
                {
                    lock (logQueue)
                    {
                        logQueue.Enqueue(builder.ToString());
                        Console.WriteLine(builder.ToString());
                    }
                }
                catch (Exception ex)
                {
                    throw;
                }
            }
            catch (Exception exc)
            {
                throw;
            }
            
        }

        /// <summary>
        /// Starts the logger with the given settings
        /// This method lets the C# library consumers set the log level using code
        /// </summary>
        /// <param name="logLocation">Directory where the log files are written</param>
        /// <param name="logFileName">Name of the log file</param>
        /// <param name="logBackupFileName">Name of the backup log file</param>
        /// <param name="logLevel">Log level to be used for the entire application</param>
        /// <param name="fileSize">Indicates the file size after which clean up must be initiated</param>
        /// <param name="timeIntervalForFileSizeChecker">Interval at which the logging thread wakes up</param>
        public void Start(string logLocation, string logFileName, string logBackupFileName, LogLevel logLevel, long fileSize, int timeIntervalForFileSizeChecker)
        {
            DefaultLogLevel = logLevel;
            StartLogger(logLocation, logFileName, logBackupFileName, fileSize, timeIntervalForFileSizeChecker);
        }

        /// <summary>
        /// Starts the logger thread
        /// </summary>
        /// <param name="logLocation">File location, must have write permissions so that log thread
        /// will be able to write log info</param>
        /// <param name="logFileName">Name of the log file. Normally is applicationname+TimeStamp etc</param>
        /// <param name="logBackupFileName">Name of the backup log file that is created during cleanup
        /// if the file size limit is reached</param>
        /// <param name="fileSize">Indicates the file size after which clean up must be initiated</param>
        /// <param name="timeIntervalForFileSizeChecker">Indicates the interval at which the logging thread 
        /// will wake up to determine whether the log file requires cleaning up</param>
        private void StartLogger(string logLocation, string logFileName, string logBackupFileName, long fileSize, int timeIntervalForFileSizeChecker)
        {
            try
            {            
                // The flag is set before the thread starts, so WriteLog's loop sees true on its
                // first check.
                m_LogingStarted = true;
                m_LogLocation = logLocation;
                // A null or empty location falls back to the exe directory, as LogLocation says.
                m_LogLocation = LogLocation;
                m_LogFileName = logFileName;
                m_LogBackupFileName = logBackupFileName;
                m_FileSize = fileSize;
                m_TimeIntervalForFileSizeChecker = timeIntervalForFileSizeChecker;

                //Create the directory path if it does not exists
                Directory.CreateDirectory(Path.Combine(m_LogLocation, m_BackUpLogsLocation));

                //Instantiate the LogWriter thread
                // A background thread, so that a process that never calls Stop can still end.
                logWriterThread = new Thread(new ThreadStart(WriteLog)) { IsBackground = true };
                // Calling Start a second time starts another writer thread and replaces the stored
                // reference, so only the newest thread is aborted by Stop.
                logWriterThread.Start();
            }
            catch (Exception exp)
            {
                throw;
            }
        }

        /// <summary>
        /// Writes the data to the log file
        /// </summary>
        private void WriteLog()
        {
            //Continue looping until the logging is stopped
            while (m_LogingStarted)
            {
                try
                {
                    lock (logQueue)
                    {
                        //If the log queue has at least one item then log
                        if (logQueue.Count > 0)
                        {
                            StringBuilder builder = new StringBuilder();

                            //If we can process less than NUMBER_OF_LOGS_TO_WRITE then
                            //only process that much data
                            int logsToDeque = (logQueue.Count <= NUMBER_OF_LOGS_TO_WRITE) ? logQueue.Count : NUMBER_OF_LOGS_TO_WRITE;
                            for (int ictr = 0; ictr < logsToDeque; ictr++)
                            {
                                builder.Append(logQueue.Dequeue());
                                builder.Append("\r\n");                                
                            }

                            // The file is opened in Append mode for each batch and closed again,
                            // so no handle is held open between passes. This lets CheckLogFileSize
                            // rename the file afterward.
                            using (m_FileStream = new FileStream(Path.Combine(m_LogLocation, m_LogFileName), FileMode.Append))
                            {
                                // UTF-8 keeps non-ASCII text; the byte count is that of the
                                // encoded bytes, not of the characters.
                                byte[] bytes = Encoding.UTF8.GetBytes(builder.ToString());
                                m_FileStream.Write(bytes, 0, bytes.Length);
                                m_FileStream.Flush();
                            }

                            //Check for the FileSize cleanup.
                            CheckLogFileSize();
                        }
                    }

                    //Sleep for n seconds, use m_TimeIntervalForFileSizeChecker as the unit, so that
                    //if the logging is stopped the thread does not delay unneccessarily
                    int sleepCtr = 0;
                    // The wait is split into 500 ms steps so that Stop is seen within about half a
                    // second. An interval of 2000 gives 4 steps. Any interval below 500 gives 0
                    // steps, so the loop runs without pausing.
                    while (sleepCtr++ < (m_TimeIntervalForFileSizeChecker / 500))
                    {
                        if (!m_LogingStarted)
                        {
                            return;
                        }
                        Thread.Sleep(500);
                    }

                }
                catch
                {
                    // A failed write or rotation must not end the process; the loop goes on.
                }
            }
        }

        /// <summary>
        /// Checks whether the file size has exceeded the present size, and truncates
        /// the log file if there is a need. The current log file is moved to a backup location
        /// </summary>
        private void CheckLogFileSize()
        {
            try
            {
                using (m_FileStream = new FileStream(Path.Combine(m_LogLocation, m_LogFileName), FileMode.Append))
                {
                    // The file is opened with Append, which leaves the position at the end, so
                    // Length is the current size compared against the rotation threshold.
                    if (m_FileStream.Length >= m_FileSize)
                    {
                        string existingLogPath = Path.Combine(m_LogLocation, m_LogBackupFileName);
                        if (File.Exists(existingLogPath))
                        {
                            // The extension of the backup name is cut off and a
                            // second-resolution timestamp is added. "app_bak.txt" becomes
                            // "Logs\app_bak_20240101120000.txt".
                            string backupLogFilePath = Path.Combine(Path.Combine(m_LogLocation, m_BackUpLogsLocation),
                                                       Path.GetFileNameWithoutExtension(m_LogBackupFileName)
                                                       + "_" + DateTime.Now.ToString("yyyyMMddHHmmss") + ".txt");
                            System.IO.File.Move(existingLogPath, backupLogFilePath);
                            // After the Move, existingLogPath no longer exists, and File.Delete
                            // does not throw for a missing file.
                            System.IO.File.Delete(existingLogPath);
                        }
                        // The stream has to be closed before the Move, because the open handle
                        // would block renaming the file it points to.
                        m_FileStream.Close();
                        // The live log becomes the single backup file. The next write creates a
                        // fresh log file, since Append creates the file when it is missing.
                        System.IO.File.Move(Path.Combine(m_LogLocation, m_LogFileName), existingLogPath);
                    }
                }
            }
            catch (Exception exp)
            {
                throw;
            }
        }

        /// <summary>
        /// Stops the logging in a graceful way, it will signal the log writer thread to start pending flushes
        /// and then exit after writing all pending log info
        /// </summary>
        public void Stop()
        {
            try
            {
                if (logWriterThread != null)
                {
                    //Flush the log writer and stop the thread
                    try
                    {
                        // Flush runs before the flag is cleared, so pending entries are written by
                        // the calling thread. Because of the finally block, the flag is cleared
                        // even if Flush throws.
                        Flush();
                    }
                    finally
                    {
                        m_LogingStarted = false;
                    }
                    // Abort ends the writer even if it is partway through a sleep step.
                    logWriterThread.Abort();
                }
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// Flushes all pending log items without spawning the log writer thread
        /// </summary>
        public void Flush()
        {
            try
            {
                StringBuilder builder = new StringBuilder();
                lock (logQueue)
                {
                    // Unlike WriteLog, this drains the whole queue in one pass with no batch
                    // limit.
                    int totalItemsToDeque = logQueue.Count;
                    for (int ictr = 0; ictr < totalItemsToDeque; ictr++)
                    {
                        builder.Append(logQueue.Dequeue());
                        builder.Append("\r\n");
                    }

                    //Check if pending log items exist then log it to a log file
                    using (m_FileStream = new FileStream(Path.Combine(m_LogLocation, m_LogFileName), FileMode.Append))
                    {
                        byte[] bytes = Encoding.UTF8.GetBytes(builder.ToString());
                        m_FileStream.Write(bytes, 0, bytes.Length);
                        m_FileStream.Flush();
                    }
                    // The write and the size check stay inside the queue lock, which the writer
                    // thread holds for its batches, so the two never touch the file at once.
                    CheckLogFileSize();
                }
            }
            catch
            {
                throw;
            }
        }
        #endregion
    }
}

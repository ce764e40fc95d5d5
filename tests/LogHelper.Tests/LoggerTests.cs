/*
 * Tests the singleton Logger from LogHelper. The tests cover level filtering and echoing to the
 * console, lines queued for a background writer thread, Flush, Stop, and rotation to a backup file
 * once the log passes a size. The Logger and its writer thread are shared static state, so Dispose
 * stops the logger and joins the thread, letting the next test start clean in its own temp folder.
 * The internal LogQueue type is reached through reflection.
 */
using System;
using System.IO;
using System.Reflection;
using System.Threading;
using LogHelper;
using Xunit;

public class LoggerTests : IDisposable
{
    readonly string dir = Path.Combine(Path.GetTempPath(), "LoggerTests_" + Guid.NewGuid().ToString("N"));
    string LogText => File.ReadAllText(Path.Combine(dir, "app.log"));

    /// <summary>
    /// A 60000 interval keeps the writer thread idle during a test, so only Flush or Stop put lines
    /// in the file. Shorter intervals let the writer itself do the writing.
    /// </summary>
    void Start(long fileSize, int interval) =>
        Logger.Instance().Start(dir, "app.log", "app_bak.log", LogLevel.Info, fileSize, interval);

    /// <summary>
    /// Reads the private static field by reflection, and passes null because no instance is
    /// involved.
    /// </summary>
    static Thread Writer => (Thread)typeof(Logger).GetField("logWriterThread", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);

    public void Dispose()
    {
        // The thread is captured before Stop so the join waits on the thread that was running.
        var writer = Writer;
        Logger.Instance().Stop();
        writer?.Join(5000);
    }

    void WaitForLog(string text)
    {
        // Polls every 100 ms for up to 5 seconds, then returns quietly, leaving the following
        // assert to fail.
        var deadline = DateTime.Now.AddSeconds(5);
        while (!(File.Exists(Path.Combine(dir, "app.log")) && LogText.Contains(text)) && DateTime.Now < deadline)
            Thread.Sleep(100);
    }

    [Fact]
    public void Write_QueuesAndEchoesWhatPassesTheLevel_WithoutLineBreaks()
    {
        Start(1 << 20, 60000);
        var console = new StringWriter();
        var original = Console.Out;
        Console.SetOut(console);
        try
        {
            // With the threshold at Warning, Error passes and Debug is expected to be dropped,
            // though Start was given Info.
            Logger.DefaultLogLevel = LogLevel.Warning;
            Logger.Instance().Write(LogLevel.Error, "File.cs", "Func", "first\r\nline", "at A\r\nat B");
            Logger.Instance().Write(LogLevel.Debug, "File.cs", "Func", "dropped");
        }
        finally { Console.SetOut(original); }

        // Fields are expected to be tab-separated, with each CR LF pair in the message and the
        // stack text turned into a single space.
        Assert.Contains("1\tFile.cs\tFunc\tfirst line\tat A at B\t", console.ToString());
        Assert.DoesNotContain("dropped", console.ToString());
        Logger.Instance().Flush();
        Assert.Contains("first line", LogText);
        Assert.DoesNotContain("dropped", LogText);
    }

    [Fact]
    public void Start_WriterThreadAppendsQueuedLinesWithinItsInterval()
    {
        Start(1 << 20, 500);
        Assert.True(Directory.Exists(Path.Combine(dir, "Logs")));
        // A background thread doesn't keep the process alive when the test run ends.
        Assert.True(Writer.IsBackground);
        Logger.Instance().Write(LogLevel.Error, "File.cs", "Func", "by the writer");
        WaitForLog("by the writer");
        Assert.Contains("by the writer", LogText);
    }

    [Fact]
    public void WriterThread_GoesOnAfterAFailedWrite()
    {
        Start(1 << 20, 0);
        // A folder named like the log file makes the writer's next write fail.
        Directory.CreateDirectory(Path.Combine(dir, "app.log"));
        Logger.Instance().Write(LogLevel.Error, "File.cs", "Func", "not writable");
        Thread.Sleep(1000);
        // Removing the folder lets a later write succeed, but only if the writer thread survived
        // the failure.
        Directory.Delete(Path.Combine(dir, "app.log"));
        Logger.Instance().Write(LogLevel.Error, "File.cs", "Func", "written later");
        WaitForLog("written later");
        Assert.Contains("written later", LogText);
    }

    [Fact]
    public void Flush_WhileTheWriterThreadWrites_KeepsEveryLine()
    {
        Start(1 << 20, 0);
        // 3000 lines are written while the main thread flushes again and again and the writer
        // thread runs. An exact count of 3000 shows no line was lost or written twice.
        var producer = new Thread(() =>
        {
            for (int i = 0; i < 3000; i++)
                Logger.Instance().Write(LogLevel.Error, "File.cs", "Func", "line " + i);
        });
        producer.Start();
        while (producer.IsAlive)
            Logger.Instance().Flush();
        // Stop writes whatever the last Flush left in the queue.
        Logger.Instance().Stop();
        Assert.Equal(3000, File.ReadAllLines(Path.Combine(dir, "app.log")).Length);
    }

    [Fact]
    public void Stop_FlushesPendingLinesAndEndsTheWriterThread()
    {
        Start(1 << 20, 60000);
        Logger.Instance().Write(LogLevel.Critical, "File.cs", "Func", "pending");
        var writer = Writer;
        Logger.Instance().Stop();
        Assert.Contains("pending", LogText);
        Assert.True(writer.Join(5000));
    }

    [Fact]
    public void Flush_PastTheSizeRotatesTheLogAndMovesTheOldBackupIntoLogs()
    {
        // A 10-byte limit makes one line enough to pass the size.
        Start(10, 60000);
        // Waits until the writer thread is blocked, so it isn't part way through a pass when the
        // backup file is created and Flush runs.
        SpinWait.SpinUntil(() => (Writer.ThreadState & ThreadState.WaitSleepJoin) != 0, 5000);
        File.WriteAllText(Path.Combine(dir, "app_bak.log"), "old backup");
        Logger.Instance().Write(LogLevel.Error, "File.cs", "Func", "rotated");
        Logger.Instance().Flush();

        // The flushed log is expected to become the new backup, and the old backup is expected to
        // move into Logs as "app_bak_", 14 digits, ".txt".
        Assert.False(File.Exists(Path.Combine(dir, "app.log")));
        Assert.Contains("rotated", File.ReadAllText(Path.Combine(dir, "app_bak.log")));
        var moved = Assert.Single(Directory.GetFiles(Path.Combine(dir, "Logs")));
        Assert.Matches(@"app_bak_\d{14}\.txt$", moved);
        Assert.Equal("old backup", File.ReadAllText(moved));
    }
}

public class LogQueueTests
{
    [Fact]
    public void Dequeue_OnAnEmptyQueueThrowsAndLeavesTheQueueUnlocked()
    {
        // LogQueue is an internal generic type, so it is found by name and closed over string.
        var type = typeof(Logger).Assembly.GetType("LogHelper.LogQueue`1").MakeGenericType(typeof(string));
        var queue = Activator.CreateInstance(type);
        // Reflection wraps the thrown exception in a TargetInvocationException, so the real
        // exception is checked through InnerException.
        var error = Assert.Throws<TargetInvocationException>(() => type.GetMethod("Dequeue").Invoke(queue, null));
        Assert.IsType<InvalidOperationException>(error.InnerException);

        // If Dequeue had kept its lock after throwing, Enqueue on another thread would block and
        // Join would time out.
        var enqueue = new Thread(() => type.GetMethod("Enqueue").Invoke(queue, new object[] { "next" }));
        enqueue.Start();
        Assert.True(enqueue.Join(2000));
    }
}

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

    void Start(long fileSize, int interval) =>
        Logger.Instance().Start(dir, "app.log", "app_bak.log", LogLevel.Info, fileSize, interval);

    public void Dispose() => Logger.Instance().Stop();

    [Fact]
    public void Write_QueuesAndEchoesWhatPassesTheLevel_WithoutLineBreaks()
    {
        Start(1 << 20, 60000);
        var console = new StringWriter();
        var original = Console.Out;
        Console.SetOut(console);
        try
        {
            Logger.DefaultLogLevel = LogLevel.Warning;
            Logger.Instance().Write(LogLevel.Error, "File.cs", "Func", "first\r\nline", "at A\r\nat B");
            Logger.Instance().Write(LogLevel.Debug, "File.cs", "Func", "dropped");
        }
        finally { Console.SetOut(original); }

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
        Logger.Instance().Write(LogLevel.Error, "File.cs", "Func", "by the writer");
        var deadline = DateTime.Now.AddSeconds(5);
        while (!(File.Exists(Path.Combine(dir, "app.log")) && LogText.Contains("by the writer")) && DateTime.Now < deadline)
            Thread.Sleep(100);
        Assert.Contains("by the writer", LogText);
    }

    [Fact]
    public void Stop_FlushesPendingLinesAndEndsTheWriterThread()
    {
        Start(1 << 20, 60000);
        Logger.Instance().Write(LogLevel.Critical, "File.cs", "Func", "pending");
        var writer = (Thread)typeof(Logger).GetField("logWriterThread", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
        Logger.Instance().Stop();
        Assert.Contains("pending", LogText);
        Assert.True(writer.Join(5000));
    }

    [Fact]
    public void Flush_PastTheSizeRotatesTheLogAndMovesTheOldBackupIntoLogs()
    {
        Start(10, 60000);
        File.WriteAllText(Path.Combine(dir, "app_bak.log"), "old backup");
        Logger.Instance().Write(LogLevel.Error, "File.cs", "Func", "rotated");
        Logger.Instance().Flush();

        Assert.False(File.Exists(Path.Combine(dir, "app.log")));
        Assert.Contains("rotated", File.ReadAllText(Path.Combine(dir, "app_bak.log")));
        var moved = Assert.Single(Directory.GetFiles(Path.Combine(dir, "Logs")));
        Assert.Matches(@"app_bak_\d{14}\.txt$", moved);
        Assert.Equal("old backup", File.ReadAllText(moved));
    }
}

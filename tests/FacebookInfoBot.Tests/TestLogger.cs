using System.Collections.Generic;
using FacebookInfoBot;

class TestLogger : ILogger
{
    public readonly List<string> Lines = new List<string>();
    public void WriteLog(string message) { Lines.Add(message); }
    public void WriteDebug(string message) { Lines.Add(message); }
    public void ReportProgress(int percent) { }
}

/*
 * Checks that modOutputLog.OutputLog appends both a plain message and a module name with its
 * exception's message to Applog.txt in the current directory.
 */
using System;
using System.IO;
using DalteTia;
using Xunit;

public class OutputLogTests
{
    [Fact]
    public void OutputLogWritesMessageAndExceptionToApplogInWorkingDirectory()
    {
        string log = Path.Combine(Environment.CurrentDirectory, "Applog.txt");
        // A fresh GUID in every message means the asserts match only this run's lines in a log
        // that may already hold older entries.
        string mark = Guid.NewGuid().ToString("N");
        modOutputLog.OutputLog("select " + mark);
        try { throw new InvalidOperationException("boom " + mark); }
        catch (Exception ex) { modOutputLog.OutputLog("模块" + mark, ex); }

        string text;
        // FileShare.ReadWrite lets the file open for reading even while another handle has it open
        // for writing.
        using (var fs = new FileStream(log, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
        using (var sr = new StreamReader(fs)) text = sr.ReadToEnd();
        Assert.Contains("select " + mark, text);
        Assert.Contains("模块名称： 模块" + mark, text);
        Assert.Contains("boom " + mark, text);
    }
}

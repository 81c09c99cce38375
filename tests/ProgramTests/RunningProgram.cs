/*
 * Starts a program under mono with its input and output redirected and gathers each output line as
 * it arrives. A test can wait up to 30 seconds for some text or for the exit, and a timeout fails
 * with the output gathered so far. Dispose kills a program that is still running.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Threading;
using Xunit;

// A program of the toolbox started under mono from the test's folder, as its README starts it.
class RunningProgram : IDisposable
{
    readonly Process process;
    readonly StringBuilder output = new StringBuilder();

    public RunningProgram(string exe, string metabase = null)
    {
        var start = new ProcessStartInfo("mono", exe)
        {
            UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true,
            WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory,
        };
        if (metabase != null)
            start.EnvironmentVariables["IIS_METABASE"] = metabase;
        process = Process.Start(start);
        // The handler runs on a reader thread while the test reads Output, so both take the same
        // lock.
        process.OutputDataReceived += (s, e) => { lock (output) output.AppendLine(e.Data); };
        process.BeginOutputReadLine();
    }

    public TextWriter Input => process.StandardInput;

    public string Output { get { lock (output) return output.ToString(); } }

    public void WaitFor(string text)
    {
        for (var waited = Stopwatch.StartNew(); !Output.Contains(text); Thread.Sleep(100))
            Assert.True(waited.Elapsed < TimeSpan.FromSeconds(30), "no \"" + text + "\" in:\n" + Output);
    }

    public string WaitForExit()
    {
        Assert.True(process.WaitForExit(30000), Output);
        // The timed wait can return before the asynchronous reader has delivered the last lines;
        // the untimed wait lets it finish.
        process.WaitForExit();
        return Output;
    }

    public void Dispose()
    {
        if (!process.HasExited)
            process.Kill();
    }
}

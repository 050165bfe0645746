using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using Xunit;

namespace HelloFish.Tests
{
    // Starts a built program as its user does: dotnet with its .dll, the controller stand-in on
    // LD_LIBRARY_PATH, a working folder of its own that holds the port file COM4, and standard input closed.
    sealed class ProgramRun : IDisposable
    {
        readonly Process process;
        readonly List<string> output = new List<string>(), errors = new List<string>();
        readonly string folder = Directory.CreateTempSubdirectory().FullName;

        public ProgramRun(string program, string port)
        {
            if (port != null)
                Port(port);
            var root = new DirectoryInfo(AppContext.BaseDirectory);
            while (!File.Exists(Path.Combine(root.FullName, "HelloFish.slnx")))
                root = root.Parent;
            var start = new ProcessStartInfo("dotnet", Path.Combine(AppContext.BaseDirectory, program + ".dll"))
            {
                WorkingDirectory = folder,
                RedirectStandardInput = true,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
            };
            start.Environment["LD_LIBRARY_PATH"] = Path.Combine(root.FullName, "stubs", "bin");
            process = Process.Start(start);
            process.OutputDataReceived += (_, e) => { if (e.Data != null) lock (output) output.Add(e.Data); };
            process.ErrorDataReceived += (_, e) => { if (e.Data != null) lock (errors) errors.Add(e.Data); };
            process.BeginOutputReadLine();
            process.BeginErrorReadLine();
            process.StandardInput.Close();
        }

        public string[] Output { get { lock (output) return output.ToArray(); } }
        public string[] Errors { get { lock (errors) return errors.ToArray(); } }

        // What the lamps show for the given number of rounds: O5 on and O6 off, then the other way round.
        public static IEnumerable<string> Blinks(int rounds) =>
            Enumerable.Repeat(new[] { "O5=512", "O6=0", "O5=0", "O6=512" }, rounds).SelectMany(r => r);

        public void Port(string inputs) => File.WriteAllText(Path.Combine(folder, "COM4"), inputs);

        // Waits for the prompt, sees that no lamp is switched while I3 reads 0, then presses I3.
        public void PressI3(string prompt)
        {
            for (int i = 0; i < 200 && !Output.Contains(prompt); i++)
                Thread.Sleep(50);
            Assert.Contains(prompt, Output);
            Thread.Sleep(500);
            Assert.Empty(Errors);
            Port("I3=1\n");
        }

        public int Exit()
        {
            Assert.True(process.WaitForExit(30000), "program did not end");
            process.WaitForExit();
            return process.ExitCode;
        }

        public void Dispose()
        {
            if (!process.HasExited)
                process.Kill();
            Directory.Delete(folder, true);
        }
    }
}

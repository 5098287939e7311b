using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Threading;

namespace TestSupport
{
	/// <summary>
	/// Runs a part's console program under Mono from its build folder, as a user starts it, with its
	/// input and output redirected.
	/// </summary>
	public sealed class ConsoleProgram : IDisposable
	{
		private readonly Process process;
		private readonly StringBuilder output = new StringBuilder();

		public ConsoleProgram(string part, string exe)
		{
			// The test assembly sits in <part>/tests/bin/<configuration>/net48, the program in <part>/src/bin/<configuration>/net48.
			DirectoryInfo net48 = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
			DirectoryInfo root = net48.Parent.Parent.Parent.Parent.Parent;
			string binDir = Path.Combine(root.FullName, part, "src", "bin", net48.Parent.Name, "net48");
			ProcessStartInfo start = new ProcessStartInfo("mono", exe);
			start.WorkingDirectory = binDir;
			start.UseShellExecute = false;
			start.RedirectStandardInput = true;
			start.RedirectStandardOutput = true;
			start.RedirectStandardError = true;
			process = Process.Start(start);
			// Prompts end without a new line, so the output is read as it comes, not by lines.
			foreach (StreamReader reader in new[] { process.StandardOutput, process.StandardError })
			{
				StreamReader from = reader;
				new Thread(() =>
				{
					char[] buffer = new char[1024];
					int n;
					while ((n = from.Read(buffer, 0, buffer.Length)) > 0)
						lock (output) output.Append(buffer, 0, n);
				}) { IsBackground = true }.Start();
			}
		}

		public string Output
		{
			get { lock (output) return output.ToString(); }
		}

		public void Type(string line)
		{
			process.StandardInput.WriteLine(line);
			process.StandardInput.Flush();
		}

		/// <summary>Waits up to twenty seconds for the text to appear in the output.</summary>
		public bool WaitFor(string text)
		{
			DateTime until = DateTime.Now.AddSeconds(20);
			while (DateTime.Now < until && !Output.Contains(text))
				Thread.Sleep(100);
			return Output.Contains(text);
		}

		public bool WaitForExit()
		{
			return process.WaitForExit(20000);
		}

		public void Dispose()
		{
			if (!process.HasExited)
				process.Kill();
			process.Dispose();
		}
	}
}

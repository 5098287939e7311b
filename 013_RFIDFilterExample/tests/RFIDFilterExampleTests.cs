/*
 * Starts RFIDFilterExample.exe through ConsoleProgram and acts as a user at its console, checking
 * what it prints. The constructor rewrites the tag field file named by RFID_FIELD with one EMSHMS
 * tag at READER00001, so the first test has the serial 0A0B0C0D to look for among the filter's
 * events.
 */
using System;
using System.IO;
using RenriTia.RFID;
using TestSupport;
using Xunit;

namespace RFIDFilterExample.Tests
{
	/// <summary>The filter example, run as a user runs it, against the RFID server stand-in.</summary>
	public class RFIDFilterExampleTests
	{
		private const string Part = "013_RFIDFilterExample";

		public RFIDFilterExampleTests()
		{
			File.WriteAllText(Environment.GetEnvironmentVariable("RFID_FIELD"),
				"<Field><Tag serial=\"0A0B0C0D\" type=\"EMSHMS\" reader=\"READER00001\" /></Field>");
		}

		[Fact]
		public void APickedFilterShowsItsEventsUntilEnterThenIsDisabled()
		{
			using (ConsoleProgram program = new ConsoleProgram(Part, "RFIDFilterExample.exe"))
			{
				Assert.True(program.WaitFor("Select a filter (1 - 2)"), program.Output);
				program.Type("1");
				Assert.True(program.WaitFor("Successfully connected to the filter : DockDoor"), program.Output);
				Assert.True(program.WaitFor("0A 0B 0C 0D"), program.Output);
				// The empty line ends the event display.
				program.Type("");
				Assert.True(program.WaitForExit(), program.Output);
			}
			// After the program has exited, the filter factory is reached over .NET Remoting on
			// port 18085 to check that DockDoor was left disabled.
			IRFIDFilterFactory factory = (IRFIDFilterFactory)Activator.GetObject(typeof(IRFIDFilterFactory),
				"tcp://localhost:18085/RFIDFilterFactory");
			Assert.False(factory.GetFilterStatus("DockDoor"));
		}

		[Fact]
		public void ANumberOutOfRangeOrALetterIsRefusedAndExitEnds()
		{
			using (ConsoleProgram program = new ConsoleProgram(Part, "RFIDFilterExample.exe"))
			{
				Assert.True(program.WaitFor("Select a filter (1 - 2)"), program.Output);
				program.Type("x");
				program.Type("9");
				program.Type("");
				program.Type("3");
				Assert.True(program.WaitForExit(), program.Output);
				// Split returns one piece more than there are matches. Two "Invalid input." lines
				// give three pieces, and 3 - 1 = 2, so exactly two of the four typed lines must be
				// refused.
				Assert.Equal(2, program.Output.Split(new[] { "Invalid input." }, StringSplitOptions.None).Length - 1);
				Assert.DoesNotContain("Successfully connected to the filter", program.Output);
			}
		}
	}
}

/*
 * Runs EMSGatewayExample.exe through ConsoleProgram, typing entries and checking its console
 * output against the tags written to the RFID field file. Pick starts a run and answers the reader
 * prompt, and each using block ends one run.
 */
using System;
using System.IO;
using TestSupport;
using Xunit;

namespace EMSGatewayExample.Tests
{
	/// <summary>007 run as a user runs it, against the RFID server stand-in.</summary>
	public class EMSGWTransactTests
	{
		private const string Part = "007_EMSGatewayExample";

		private static void Field(string tags)
		{
			// The file named by RFID_FIELD gets the given tag elements inside one Field element;
			// an empty string leaves the field with no tags.
			File.WriteAllText(Environment.GetEnvironmentVariable("RFID_FIELD"), "<Field>" + tags + "</Field>");
		}

		/// <summary>Starts 007, waits for its reader list and picks the entry given.</summary>
		private static ConsoleProgram Pick(string entry)
		{
			ConsoleProgram program = new ConsoleProgram(Part, "EMSGatewayExample.exe");
			// The output so far becomes the failure message when the prompt never comes.
			Assert.True(program.WaitFor("Select a reader (1 - 6) : "), program.Output);
			program.Type(entry);
			return program;
		}

		[Fact]
		public void TheReadersAreListedAndTheCommandOfThePickedOneRuns()
		{
			Field("<Tag serial=\"E0070000DDEE0001\" type=\"EMSLRP\" reader=\"READER00001\" />");
			using (ConsoleProgram program = Pick("1"))
			{
				Assert.True(program.WaitFor("Press any key to continue..."), program.Output);
				// Entry 5 is listed as a gateway; picking it below runs a status command that
				// lists its node instead of reading a tag.
				Assert.Contains("5. READER00010\t[EMS]\t[GWY-01-TCP-01]\t[Active]\t[localhost]", program.Output);
				Assert.Contains("Executing command BlockRead - READER00001 [HF-0405-232-01]", program.Output);
				Assert.Contains("ReadMemoryBank : 3", program.Output);
				Assert.Contains("TagSN : E0 07 00 00 DD EE 00 01", program.Output);
				Assert.Contains("ExecuteStatus : Success", program.Output);
			}
			using (ConsoleProgram program = Pick("5"))
			{
				Assert.True(program.WaitFor("Press any key to continue..."), program.Output);
				Assert.Contains("Executing command ReadControllerStatusList - READER00010[GWY-01-TCP-01]", program.Output);
				Assert.Contains("Node 1 : READER00011 [Active]", program.Output);
			}
		}

		[Fact]
		public void WrongEntriesAreAskedAgainAReaderWithoutTagAnswersItsErrorAndExitEnds()
		{
			Field("");
			// 9 is outside 1 - 6. Together with the empty and non-numeric entries that follow, the
			// test expects exactly two Invalid input. messages before 2 is taken.
			using (ConsoleProgram program = Pick("9"))
			{
				program.Type("");
				program.Type("x");
				program.Type("");
				program.Type("2");
				Assert.True(program.WaitFor("Press any key to continue..."), program.Output);
				// Splitting on the message gives one more piece than there are occurrences: two
				// occurrences give three pieces.
				Assert.Equal(2, program.Output.Split(new[] { "Invalid input." }, StringSplitOptions.None).Length - 1);
				Assert.Contains("ErrorDescription : No tag in the field of reader READER00002.", program.Output);
			}
			// Entry 7 is expected to end the program without connecting to any reader.
			using (ConsoleProgram program = Pick("7"))
			{
				Assert.True(program.WaitForExit(), program.Output);
				Assert.DoesNotContain("Connecting to the reader", program.Output);
			}
		}
	}
}

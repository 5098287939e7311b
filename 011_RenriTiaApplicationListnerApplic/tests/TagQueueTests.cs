/*
 * Checks TagQueue directly. Each client added with AddClient reads every tag in order from its own
 * position in a fixed-size buffer, and clients waiting for tags wake on a new one. A client whose
 * unread tag is overwritten is reported through a registered event.
 */
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using RenriTia.Application.ListnerApplication;
using Xunit;

namespace ListnerApplication.Tests
{
	/// <summary>The rules of the tag queue that a listener application reads its tags from.</summary>
	public class TagQueueTests
	{
		private static TAGWrapper Tag(string serial)
		{
			TAGWrapper tag = new TAGWrapper();
			tag.tagSerialNo = serial;
			return tag;
		}

		private static string[] Read(TagQueue queue, string client, out TagQueue.Status status)
		{
			// Asks for up to 10 tags with a 100 ms timeout and keeps only their serials.
			return queue.GetTags(client, 10, out status, 100).Select(t => t.tagSerialNo).ToArray();
		}

		[Fact]
		public void EachClientGetsEveryTagInOrderThenTimesOut()
		{
			TagQueue queue = new TagQueue("F1", 5);
			string a = queue.AddClient(), b = queue.AddClient();
			queue.AddTag(Tag("1"));
			queue.AddTag(Tag("2"));
			TagQueue.Status status;
			Assert.Equal(new[] { "1", "2" }, Read(queue, a, out status));
			// Timeout is the status when fewer tags than asked for were there.
			Assert.Equal(TagQueue.Status.Timeout, status);
			queue.AddTag(Tag("3"));
			// b has read nothing yet, so it gets all three; a's position is separate and stands
			// after tag 2.
			Assert.Equal(new[] { "1", "2", "3" }, Read(queue, b, out status));
			Assert.Equal(new[] { "3" }, Read(queue, a, out status));
		}

		[Fact]
		public void EveryClientWaitingForTagsGetsTheNextOne()
		{
			TagQueue queue = new TagQueue("F1", 5);
			string[] clients = { queue.AddClient(), queue.AddClient() };
			string[] read = new string[2];
			Thread[] waiting = Enumerable.Range(0, 2).Select(i => new Thread(() =>
			{
				TagQueue.Status status;
				read[i] = string.Join(",", queue.GetTags(clients[i], 1, out status, 5000).Select(t => t.tagSerialNo));
			})).ToArray();
			foreach (Thread thread in waiting)
				thread.Start();
			// Gives both threads time to start waiting before the single tag is added.
			Thread.Sleep(500);
			queue.AddTag(Tag("1"));
			Assert.True(waiting.All(thread => thread.Join(2000)));
			Assert.Equal(new[] { "1", "1" }, read);
		}

		[Fact]
		public void AfterTheBufferWrapsNoOldTagIsReadAgain()
		{
			TagQueue queue = new TagQueue("F1", 3);
			string client = queue.AddClient();
			TagQueue.Status status;
			foreach (string serial in new[] { "1", "2", "3" })
				queue.AddTag(Tag(serial));
			Assert.Equal(new[] { "1", "2", "3" }, Read(queue, client, out status));
			// With capacity 3 the fourth tag takes the slot of tag 1, which the client has read,
			// so the add still succeeds.
			Assert.Equal(TagQueue.Status.Success, queue.AddTag(Tag("4")));
			queue.AddTag(Tag("5"));
			Assert.Equal(new[] { "4", "5" }, Read(queue, client, out status));
			Assert.Empty(Read(queue, client, out status));
		}

		[Fact]
		public void OnlyAClientWhoseUnreadTagIsOverwrittenLosesData()
		{
			TagQueue queue = new TagQueue("F1", 3);
			string reader = queue.AddClient(), idle = queue.AddClient();
			List<string> lost = new List<string>();
			// The handler is registered through reader's ID, but the list is expected to hold
			// idle's losses.
			queue.RegisterEvent(reader, (q, e) => lost.Add(e.connectionID + ":" + e.tagOverWritten.tagSerialNo));
			TagQueue.Status status;
			foreach (string serial in new[] { "1", "2", "3", "4", "5" })
			{
				queue.AddTag(Tag(serial));
				Read(queue, reader, out status);
			}
			// Capacity 3 with tags 1 to 5: tag 4 overwrites 1 and tag 5 overwrites 2 while idle
			// has read neither. reader reads each tag right after it is added and loses none.
			Assert.Equal(new[] { idle + ":1", idle + ":2" }, lost);
			Assert.Equal(new[] { "3", "4", "5" }, Read(queue, idle, out status));
		}
	}
}

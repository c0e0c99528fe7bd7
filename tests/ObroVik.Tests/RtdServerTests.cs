/*
 * Plays the spreadsheet through IRtdServer and is its own IRTDUpdateEvent, counting UpdateNotify
 * calls. Topic records each topic it creates; Dispose terminates the server before disposing those
 * topics, so cells still connected are disconnected first. Connect wraps ConnectData's by-ref
 * arguments. Refresh turns the 2-by-count array from RefreshData into a map from topic id to
 * value.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using ObroVik.RTD;
using Xunit;

namespace ObroVik.Tests
{
	/// <summary>
	/// Plays the spreadsheet against the RTD server module through IRtdServer.
	/// </summary>
	public class RtdServerTests : IDisposable, IRTDUpdateEvent
	{
		private readonly IRtdServer server = new OBDELIXRTDServerModule();
		private readonly List<ADXRTDTopic> topics = new List<ADXRTDTopic>();
		/// <summary>
		/// Incremented with Interlocked because the server's timer calls UpdateNotify from another
		/// thread.
		/// </summary>
		private int notified;

		public int HeartbeatInterval { get; set; }
		public void UpdateNotify() { Interlocked.Increment(ref notified); }
		public void Disconnect() { }

		public void Dispose()
		{
			server.ServerTerminate();
			topics.ForEach(t => t.Dispose());
		}

		private ADXRTDTopic Topic(string first, string second)
		{
			// "default" is what ConnectData returns when the strings match this topic.
			ADXRTDTopic topic = new ADXRTDTopic { String01 = first, String02 = second, DefaultValue = "default" };
			topics.Add(topic);
			return topic;
		}

		private object Connect(int topicID, params object[] strings)
		{
			bool getNewValues = true;
			Array array = strings;
			return server.ConnectData(topicID, ref array, ref getNewValues);
		}

		private Dictionary<int, object> Refresh()
		{
			int count = 0;
			object[,] data = (object[,])server.RefreshData(ref count);
			Dictionary<int, object> values = new Dictionary<int, object>();
			for (int i = 0; i < count; i++)
			{
				// Row 0 holds topic ids and row 1 their values; Add throws if an id is reported
				// twice.
				values.Add((int)data[0, i], data[1, i]);
			}
			Assert.Equal(count, values.Count);
			return values;
		}

		[Fact]
		public void ConnectRefreshAndDisconnectACell()
		{
			ADXRTDTopic topic = Topic("Prices", "ACME");
			// Starting at 40, the first refresh gives 41 and the second 42.
			int connectedAs = 0, disconnected = 0, value = 40;
			topic.Connect += delegate { connectedAs = topic.TopicID; };
			topic.Disconnect += delegate { disconnected++; };
			topic.RefreshData += delegate { return ++value; };
			Assert.Equal(1, server.ServerStart(this));

			Assert.Equal("default", Connect(7, "Prices", "ACME"));
			// The topic already has id 7 when its Connect handler runs.
			Assert.Equal(7, connectedAs);
			Assert.Equal(41, Refresh()[7]);
			Assert.Equal(42, Refresh()[7]);

			server.DisconnectData(7);
			Assert.Equal(1, disconnected);
			// A topic of its own goes back to -1 after disconnecting, and RefreshData no longer
			// lists it.
			Assert.Equal(-1, topic.TopicID);
			Assert.Empty(Refresh());
		}

		[Fact]
		public void UseStoredValueKeepsTheSpreadsheetsValue()
		{
			ADXRTDTopic topic = Topic("Stored", "");
			topic.UseStoredValue = true;
			bool getNewValues = true;
			Array strings = new object[] { "Stored" };
			Assert.Equal("default", server.ConnectData(1, ref strings, ref getNewValues));
			// UseStoredValue clears getNewValues but still returns the DefaultValue.
			Assert.False(getNewValues);
		}

		[Fact]
		public void CheckOldValueLeavesOutAnUnchangedValue()
		{
			ADXRTDTopic steady = Topic("Steady", "");
			steady.CheckOldValue = true;
			steady.RefreshData += delegate { return "same"; };
			ADXRTDTopic always = Topic("Always", "");
			always.RefreshData += delegate { return "same"; };
			Connect(1, "Steady");
			Connect(2, "Always");

			Assert.Equal(new Dictionary<int, object> { { 1, "same" }, { 2, "same" } }, Refresh());
			// Steady's second value equals its first, so only Always is reported.
			Assert.Equal(new Dictionary<int, object> { { 2, "same" } }, Refresh());
		}

		[Fact]
		public void ASecondCellOnTheSameStringsIsServedByAClone()
		{
			ADXRTDTopic topic = Topic("Shared", "X");
			List<object> disconnected = new List<object>();
			topic.Disconnect += (sender, e) => disconnected.Add(sender);
			topic.RefreshData += sender => ((ADXRTDTopic)sender).TopicID * 10;
			Connect(1, "Shared", "X");
			// Topic 1 already serves a cell (its id is not -1), so cell 2 gets a clone held in
			// NestedTopics. The clone runs the same handlers with itself as sender, which gives
			// 20.
			Connect(2, "Shared", "X");

			ADXRTDTopic clone = Assert.IsType<ADXRTDTopic>(Assert.Single(topic.NestedTopics));
			Assert.Equal(1, topic.TopicID);
			Assert.Equal(2, clone.TopicID);
			Assert.Equal(new Dictionary<int, object> { { 1, 10 }, { 2, 20 } }, Refresh());

			// Disconnecting the clone fires Disconnect with the clone as sender, removes it from
			// NestedTopics and leaves the original on cell 1.
			server.DisconnectData(2);
			Assert.Equal(new object[] { clone }, disconnected);
			Assert.Empty(topic.NestedTopics);
			Assert.Equal(1, topic.TopicID);
			Assert.Equal(new Dictionary<int, object> { { 1, 10 } }, Refresh());
		}

		[Fact]
		public void DisabledUnknownAndUnhandledTopicsAnswerUnrecognized()
		{
			ADXRTDTopic disabled = Topic("Disabled", "");
			disabled.Enabled = false;
			bool connected = false;
			disabled.Connect += delegate { connected = true; };
			Topic("NoHandler", "");

			Assert.Equal("Unrecognized", Connect(1, "Disabled"));
			Assert.Equal("Unrecognized", Connect(2, "Nobody"));
			Assert.Equal("default", Connect(3, "NoHandler"));
			Assert.False(connected);
			Assert.Equal(-1, disabled.TopicID);
			// A disabled topic is never matched, so it fires no Connect and keeps -1. NoHandler
			// connects with its default value, but without a RefreshData handler it refreshes as
			// "Unrecognized".
			Assert.Equal(new Dictionary<int, object> { { 3, "Unrecognized" } }, Refresh());
		}

		[Fact]
		public void ServerStartNotifiesOnATimerAndServerTerminateDisconnectsEveryTopic()
		{
			ADXRTDTopic topic = Topic("Timed", "");
			int disconnected = 0;
			topic.Disconnect += delegate { disconnected++; };
			server.ServerStart(this);
			Connect(1, "Timed");
			Connect(2, "Timed");
			// The timer first fires after 2000 ms; polling waits up to 50 × 100 ms = 5 s.
			for (int i = 0; i < 50 && notified == 0; i++)
			{
				Thread.Sleep(100);
			}
			Assert.True(notified > 0);

			server.ServerTerminate();
			// Both the original and its clone fire Disconnect, giving 2, and the clone leaves
			// NestedTopics.
			Assert.Equal(2, disconnected);
			Assert.Equal(-1, topic.TopicID);
			Assert.Empty(topic.NestedTopics);
		}
	}
}

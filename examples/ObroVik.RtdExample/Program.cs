/*
 * Plays the spreadsheet against OBDELIXRTDServerModule and prints each answer. Main sets up two
 * topics, Counter and Clock. It then starts the server with a Program instance as the callback,
 * connects cell 1 to Counter and cell 2 to Clock, refreshes twice, and disconnects both cells
 * before terminating the server.
 */
using System;
using ObroVik.RTD;

namespace ObroVik.RtdExample
{
	/// <summary>
	/// Plays the spreadsheet's part: it starts the RTD server, connects two cells, refreshes them
	/// twice and disconnects them, printing what the server answers.
	/// </summary>
	internal class Program : IRTDUpdateEvent
	{
		public int HeartbeatInterval { get; set; }
		/// <summary>
		/// The server's timer first fires 2000 ms after ServerStart, so a run as short as Main's
		/// may end before this prints.
		/// </summary>
		public void UpdateNotify() { Console.WriteLine("UpdateNotify: the server asks for RefreshData."); }
		public void Disconnect() { }

		private static void Main()
		{
			int ticks = 0;
			// ConnectData returns this DefaultValue, so cell 1 prints "waiting"; each refresh then
			// returns 1, then 2.
			ADXRTDTopic counter = new ADXRTDTopic { String01 = "Counter", DefaultValue = "waiting" };
			counter.RefreshData += delegate { return ++ticks; };
			// With CheckOldValue, RefreshData leaves Clock out when its value has not changed, so
			// the second refresh may list only Counter.
			ADXRTDTopic clock = new ADXRTDTopic { String01 = "Clock", String02 = "UTC", CheckOldValue = true };
			clock.RefreshData += delegate { return DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm"); };
			// ConnectData sets the topic id before it calls DoConnect, so this prints 1.
			counter.Connect += delegate { Console.WriteLine("Counter connected as topic " + counter.TopicID); };
			clock.Disconnect += delegate { Console.WriteLine("Clock disconnected"); };

			IRtdServer server = new OBDELIXRTDServerModule();
			server.ServerStart(new Program());
			bool getNewValues = true;
			// ConnectData pads this one string with empty strings to 28 parts before it looks for
			// a matching topic.
			Array strings = new object[] { "Counter" };
			Console.WriteLine("ConnectData(1, Counter) = " + server.ConnectData(1, ref strings, ref getNewValues));
			strings = new object[] { "Clock", "UTC" };
			Console.WriteLine("ConnectData(2, Clock, UTC) = " + server.ConnectData(2, ref strings, ref getNewValues));
			for (int refresh = 1; refresh <= 2; refresh++)
			{
				int count = 0;
				object[,] data = (object[,])server.RefreshData(ref count);
				Console.WriteLine("RefreshData #" + refresh + ": " + count + " topic(s)");
				for (int i = 0; i < count; i++)
				{
					Console.WriteLine("  topic " + data[0, i] + " = " + data[1, i]);
				}
			}
			// DisconnectData fires Clock's Disconnect handler and hands a topic of its own back
			// the id -1; ServerTerminate then stops the timer and finds no cells left.
			server.DisconnectData(1);
			server.DisconnectData(2);
			server.ServerTerminate();
		}
	}
}

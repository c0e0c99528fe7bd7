using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace ObroVik.RTD
{
	/// <summary>
	/// The RTD server over the registered topics (OBDELIXTopicCollection.Topics): the spreadsheet
	/// connects a cell to the topic whose strings it gives, and refreshes the connected topics when
	/// the server's timer has asked it to.
	/// </summary>
	[ComVisible(true), ClassInterface(ClassInterfaceType.None)]
	public class OBDELIXRTDServerModule : System.ComponentModel.Component, IRtdServer
	{
		private const int UpdateInterval = 2000;
		private IRTDUpdateEvent callback;
		private System.Threading.Timer timer;

		public int ServerStart(IRTDUpdateEvent callback)
		{
			this.callback = callback;
			timer = new System.Threading.Timer(delegate { this.callback.UpdateNotify(); }, null, UpdateInterval, UpdateInterval);
			return 1;
		}

		/// <summary>
		/// Serves the cell with the enabled topic whose 28 parts equal the strings given; a clone
		/// serves it when that topic already serves another cell.
		/// </summary>
		public object ConnectData(int topicID, ref Array strings, ref bool getNewValues)
		{
			string[] parts = new string[28];
			int count = 0;
			foreach (object s in strings)
			{
				if (count < 28)
				{
					parts[count++] = Convert.ToString(s) ?? string.Empty;
				}
			}
			for (; count < 28; count++)
			{
				parts[count] = string.Empty;
			}
			ADXRTDTopic topic = FindTopic(parts);
			if (topic == null)
			{
				return ADXRTDTopic.UnrecognizedValue;
			}
			if (topic.TopicID != -1)
			{
				ADXRTDTopic clone = (ADXRTDTopic)topic.Clone();
				topic.NestedTopics.Add(clone);
				topic = clone;
			}
			topic.InternalTopicID = topicID;
			OBDELIXTopicCollection.TopicsID[topicID] = topic;
			topic.DoConnect();
			if (topic.UseStoredValue)
			{
				getNewValues = false;
			}
			return topic.DefaultValue;
		}

		private static ADXRTDTopic FindTopic(string[] parts)
		{
			foreach (ADXRTDTopic topic in OBDELIXTopicCollection.Topics)
			{
				if (topic.Enabled && FindParent(topic) == null)
				{
					int i = 0;
					while (i < 28 && topic[i] == parts[i])
					{
						i++;
					}
					if (i == 28)
					{
						return topic;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// The topic whose NestedTopics hold this clone, or null for a topic of its own.
		/// </summary>
		private static ADXRTDTopic FindParent(ADXRTDTopic topic)
		{
			foreach (ADXRTDTopic parent in OBDELIXTopicCollection.Topics)
			{
				if (parent.NestedTopics.Contains(topic))
				{
					return parent;
				}
			}
			return null;
		}

		/// <summary>
		/// Topic ids in the first row, values in the second; with CheckOldValue a value that did
		/// not change is left out.
		/// </summary>
		public Array RefreshData(ref int topicCount)
		{
			ArrayList ids = new ArrayList();
			ArrayList values = new ArrayList();
			foreach (DictionaryEntry entry in OBDELIXTopicCollection.TopicsID)
			{
				ADXRTDTopic topic = (ADXRTDTopic)entry.Value;
				if (topic.Enabled)
				{
					object value = topic.DoRefreshData();
					if (!topic.CheckOldValue || topic.IsValueChanged)
					{
						ids.Add(entry.Key);
						values.Add(value);
					}
				}
			}
			topicCount = ids.Count;
			object[,] data = new object[2, topicCount];
			for (int i = 0; i < topicCount; i++)
			{
				data[0, i] = ids[i];
				data[1, i] = values[i];
			}
			return data;
		}

		public void DisconnectData(int topicID)
		{
			ADXRTDTopic topic = (ADXRTDTopic)OBDELIXTopicCollection.TopicsID[topicID];
			if (topic == null)
			{
				return;
			}
			OBDELIXTopicCollection.TopicsID.Remove(topicID);
			topic.DoDisconnect();
			ADXRTDTopic parent = FindParent(topic);
			if (parent != null)
			{
				parent.NestedTopics.Remove(topic);
				topic.Dispose();
			}
			else
			{
				topic.InternalTopicID = -1;
			}
		}

		public int Heartbeat()
		{
			return 1;
		}

		public void ServerTerminate()
		{
			if (timer != null)
			{
				timer.Dispose();
				timer = null;
			}
			foreach (int topicID in new ArrayList(OBDELIXTopicCollection.TopicsID.Keys))
			{
				DisconnectData(topicID);
			}
			callback = null;
		}
	}
}

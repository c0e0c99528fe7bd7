using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using Microsoft.Win32;

namespace ObroVik.RTD
{
	/// <summary>
	/// Process-wide registries shared by every topic instance. Topics gets an entry in each
	/// constructor and loses it in Dispose, so an instance that is never disposed stays reachable
	/// from here for the life of the process.
	/// </summary>
	internal class OBDELIXTopicCollection
	{
		public static readonly System.Collections.ArrayList Topics = new System.Collections.ArrayList();
		/// <summary>
		/// The connected topics, keyed by the spreadsheet's topic ID; OBDELIXRTDServerModule keeps it.
		/// </summary>
		public static readonly System.Collections.SortedList TopicsID = new System.Collections.SortedList();
	}

	/// <summary>
	/// ObroVik Real-Time Data Topic.
	/// </summary>
	[ToolboxBitmap(typeof(ADXRTDTopic), "RTDTopic.bmp"), DesignTimeVisible(true), System.ComponentModel.Designer("ObroVik.Design.ADXRTDTopicDesigner, ObroVik.Design.2005"), ToolboxItem(false), System.Runtime.InteropServices.ComVisible(false)]	
	public sealed class ADXRTDTopic : System.ComponentModel.Component, ICloneable
	{
		private System.ComponentModel.Container components;
		/// <summary>
		/// Keys 0 to 27 are filled in InitializeComponent and are never removed until Dispose.
		/// Because of this, strings.Count is 28 for a live topic, and Text and DoConnect join all
		/// 28 parts in key order.
		/// </summary>
		private System.Collections.SortedList strings;
		private bool enabled = true;
		private bool useStoredValue;
		private string defaultValue = "";
		private int topicID = -1;
		private string tag = "";
		private System.Collections.ArrayList nestedTopics;
		/// <summary>
		/// The value returned by the previous RefreshData call. It is null until the first refresh,
		/// and DoRefreshData compares each new value against it.
		/// </summary>
		private object oldValue;
		/// <summary>
		/// Concatenated parts, cached. It is rebuilt only in DoConnect, or lazily when it is empty,
		/// so editing a part after connect leaves Text stale until the next connect or disconnect.
		/// </summary>
		private string fullString = string.Empty;
		private bool valueChanged;
		private bool checkOldValue;
		/// <summary>
		/// The answer for a topic no RefreshData handler serves; the RTD server gives it for strings no topic matches.
		/// </summary>
		internal const string UnrecognizedValue = "Unrecognized";
		/// <summary>
		/// This event fires on refreshing data of the RTD topic.
		/// </summary>
		[Description("This event fires on refreshing data of the RTD topic.")]
		public event OBDELIXRefreshData_EventHandler RefreshData;
		/// <summary>
		/// This event fires before the RTD topic is disconnected.
		/// </summary>
		[Description("This event fires before the RTD topic is disconnected.")]
		public event EventHandler Disconnect;
		/// <summary>
		/// This event fires after the RTD topic is connected.
		/// </summary>
		[Description("This event fires after the RTD topic is connected.")]
		public event EventHandler Connect;

		/// <summary>
		/// Registering with the container first lets the designer dispose this topic together with
		/// its owner.
		/// </summary>
		public ADXRTDTopic(System.ComponentModel.IContainer container)
		{
			// Required for Windows.Forms Class Composition Designer support
			container.Add(this);
			InitializeComponent();
		}

		public ADXRTDTopic()
		{
			// Required for Windows.Forms Class Composition Designer support
			InitializeComponent();
		}

		/// <param name="disposing">
		/// true if managed resources should be disposed; otherwise, false.
		/// </param>
		protected override void Dispose(bool disposing)
		{
			// The global Topics list and nested topics are handled only when disposing is true. A
			// finalizer-only path leaves this topic registered in Topics.
			if (disposing)
			{
				int index = OBDELIXTopicCollection.Topics.IndexOf(this);
				if (index >= 0)
				{
					OBDELIXTopicCollection.Topics.RemoveAt(index);
				}
				// Nested topics are disposed along with their parent and then forgotten, so their
				// lifetime is owned by this topic.
				for (int i = 0; i < nestedTopics.Count ; i++)
				{
                    (nestedTopics[i] as ADXRTDTopic).Dispose();
				}
				nestedTopics.Clear();
				strings.Clear();
			}
			base.Dispose(disposing);
		}

		/// <returns>
		/// A new Object instance that is a copy of this instance.
		/// </returns>
		public object Clone()
		{
			// Creating the copy with the default constructor also registers it in the global
			// Topics list.
			ADXRTDTopic newItem = new ADXRTDTopic();
			newItem.Tag = Tag;
			// The copy keeps the same TopicID, so two registered topics can report one ID.
			newItem.InternalTopicID = TopicID;
			newItem.Enabled = Enabled;
			newItem.UseStoredValue = this.UseStoredValue;
			newItem.DefaultValue = DefaultValue;
			// Event delegates are immutable, so the copy shares the current subscribers but not
			// any subscriptions made later on either object. Nested topics and the last value are
			// not copied.
			newItem.RefreshData = this.RefreshData;
			newItem.Disconnect = this.Disconnect;
			newItem.Connect = this.Connect;
			newItem.CheckOldValue = CheckOldValue;
			// Each part goes through the indexer, so null parts become empty strings and indexes
			// outside 0 to 27 are never touched.
			for (int i = 0 ; i < 28 ; i++)
			{
				newItem[i] = this[i];
			}
			return newItem;
		}

		/// <summary>
		/// Pre-fills all 28 parts with empty strings. The getters cast to string and Text
		/// concatenates by key, so both rely on every key existing.
		/// </summary>
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			this.strings = new System.Collections.SortedList();
			for (int i = 0; i < 28; i++)
			{
				strings[i] = string.Empty;
			}
			nestedTopics = new System.Collections.ArrayList();
			/* Register topic */
			OBDELIXTopicCollection.Topics.Add(this);
		}

		// properties
		/// <summary>
		/// Enables or disables the RTD topic.
		/// </summary>
		[Description("Enables or disables the RTD topic."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue(true)]		
		public bool Enabled
		{
			get
			{
				return enabled;
			}
			set
			{
				enabled = value;
			}
		}

		/// <summary>
		/// Specifies the default value of the RTD topic.
		/// </summary>
		[Description("Specifies the default value of the RTD topic."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string DefaultValue
		{
			get
			{
				return defaultValue;
			}
			set
			{
				defaultValue = value;
			}
		}

		/// <summary>
		/// If false, the RTD topic returns the default value when Excel starts. If true, the RTD topic returns the last value shown in the previous session.
		/// </summary>
		[Description("If false, the RTD topic returns the default value when Excel starts. If true, the RTD topic returns the last value shown in the previous session."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue(false)]		
		public bool UseStoredValue
		{
			get
			{
				return useStoredValue;
			}
			set
			{
				useStoredValue = value;
			}
		}

		/// <summary>
		/// ObroVik uses this property to decide if the cell contents should berefreshed when the new topic value is equal to the currently displayed one.
		/// </summary>
		[Description("ObroVik uses this property to decide if the cell contents should berefreshed when the new topic value is equal to the currently displayed one."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue(false)]		
		public bool CheckOldValue
		{
			get
			{
				return checkOldValue;
			}
			set
			{
				checkOldValue = value;
			}
		}

		[System.ComponentModel.Browsable(false)]
		public int TopicID
		{
			get
			{
				return topicID;
			}
		}
		/// <summary>
		/// Write-only setter for internal code, which keeps the public TopicID read-only. The
		/// default -1 marks a topic that has not yet been assigned an ID.
		/// </summary>
		internal int InternalTopicID
		{
			set
			{
				topicID = value;
			}
		}
		internal object OldValue
		{
			get
			{
				return oldValue;
			}
		}

		/// <summary>
		/// Returns or sets a custom string value associated with the component. 
		/// </summary>
		[Description("Returns or sets a custom string value associated with the component."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string Tag
		{
			get
			{
				return tag;
			}
			set
			{
				tag = value;
			}
		}

		[System.ComponentModel.Browsable(false)]
		public string Text
		{
			get
			{
				// An empty cache cannot tell "not built yet" apart from "every part is empty".
				// When all parts are empty, the loop simply runs again and produces an empty
				// string once more.
				if (fullString == string.Empty)
				{
					for (int i = 0; i < strings.Count; i++)
					{
						fullString += strings[i];
					}
				}
				return fullString;
			}
		}

		[System.ComponentModel.Browsable(false)]
		public string this[int index]
		{
			get
			{
				// Valid range is 0 to 27, matching the 28 pre-created keys. For example, index 28
				// throws here instead of adding a new key.
				if ((index < 0) || (index > 27))
				{
					throw new Exception(string.Format("List index out of bounds ({0}).", index));
				}
				return (string)strings[index];
			}
			set
			{
				if ((index < 0) || (index > 27))
				{
					throw new Exception(string.Format("List index out of bounds ({0}).", index));
				}
				// Null is stored as an empty string, so readers never see null and concatenation
				// stays well defined.
				if (value == null)
				{
					strings[index] = string.Empty;
				}
				else
				{
					strings[index] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String01
		{
			get
			{
				return (string)strings[0];
			}
			set
			{
				if (value == null)
				{
					strings[0] = string.Empty;
				}
				else
				{
					strings[0] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String02
		{
			get
			{
				return (string)strings[1];
			}
			set
			{
				if (value == null)
				{
					strings[1] = string.Empty;
				}
				else
				{
					strings[1] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String03
		{
			get
			{
				return (string)strings[2];
			}
			set
			{
				if (value == null)
				{
					strings[2] = string.Empty;
				}
				else
				{
					strings[2] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String04
		{
			get
			{
				return (string)strings[3];
			}
			set
			{
				if (value == null)
				{
					strings[3] = string.Empty;
				}
				else
				{
					strings[3] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String05
		{
			get
			{
				return (string)strings[4];
			}
			set
			{
				if (value == null)
				{
					strings[4] = string.Empty;
				}
				else
				{
					strings[4] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String06
		{
			get
			{
				return (string)strings[5];
			}
			set
			{
				if (value == null)
				{
					strings[5] = string.Empty;
				}
				else
				{
					strings[5] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String07
		{
			get
			{
				return (string)strings[6];
			}
			set
			{
				if (value == null)
				{
					strings[6] = string.Empty;
				}
				else
				{
					strings[6] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String08
		{
			get
			{
				return (string)strings[7];
			}
			set
			{
				if (value == null)
				{
					strings[7] = string.Empty;
				}
				else
				{
					strings[7] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String09
		{
			get
			{
				return (string)strings[8];
			}
			set
			{
				if (value == null)
				{
					strings[8] = string.Empty;
				}
				else
				{
					strings[8] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String10
		{
			get
			{
				return (string)strings[9];
			}
			set
			{
				if (value == null)
				{
					strings[9] = string.Empty;
				}
				else
				{
					strings[9] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String11
		{
			get
			{
				return (string)strings[10];
			}
			set
			{
				if (value == null)
				{
					strings[10] = string.Empty;
				}
				else
				{
					strings[10] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String12
		{
			get
			{
				return (string)strings[11];
			}
			set
			{
				if (value == null)
				{
					strings[11] = string.Empty;
				}
				else
				{
					strings[11] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String13
		{
			get
			{
				return (string)strings[12];
			}
			set
			{
				if (value == null)
				{
					strings[12] = string.Empty;
				}
				else
				{
					strings[12] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String14
		{
			get
			{
				return (string)strings[13];
			}
			set
			{
				if (value == null)
				{
					strings[13] = string.Empty;
				}
				else
				{
					strings[13] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String15
		{
			get
			{
				return (string)strings[14];
			}
			set
			{
				if (value == null)
				{
					strings[14] = string.Empty;
				}
				else
				{
					strings[14] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String16
		{
			get
			{
				return (string)strings[15];
			}
			set
			{
				if (value == null)
				{
					strings[15] = string.Empty;
				}
				else
				{
					strings[15] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String17
		{
			get
			{
				return (string)strings[16];
			}
			set
			{
				if (value == null)
				{
					strings[16] = string.Empty;
				}
				else
				{
					strings[16] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String18
		{
			get
			{
				return (string)strings[17];
			}
			set
			{
				if (value == null)
				{
					strings[17] = string.Empty;
				}
				else
				{
					strings[17] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String19
		{
			get
			{
				return (string)strings[18];
			}
			set
			{
				if (value == null)
				{
					strings[18] = string.Empty;
				}
				else
				{
					strings[18] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String20
		{
			get
			{
				return (string)strings[19];
			}
			set
			{
				if (value == null)
				{
					strings[19] = string.Empty;
				}
				else
				{
					strings[19] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String21
		{
			get
			{
				return (string)strings[20];
			}
			set
			{
				if (value == null)
				{
					strings[20] = string.Empty;
				}
				else
				{
					strings[20] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String22
		{
			get
			{
				return (string)strings[21];
			}
			set
			{
				if (value == null)
				{
					strings[21] = string.Empty;
				}
				else
				{
					strings[21] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String23
		{
			get
			{
				return (string)strings[22];
			}
			set
			{
				if (value == null)
				{
					strings[22] = string.Empty;
				}
				else
				{
					strings[22] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String24
		{
			get
			{
				return (string)strings[23];
			}
			set
			{
				if (value == null)
				{
					strings[23] = string.Empty;
				}
				else
				{
					strings[23] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String25
		{
			get
			{
				return (string)strings[24];
			}
			set
			{
				if (value == null)
				{
					strings[24] = string.Empty;
				}
				else
				{
					strings[24] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String26
		{
			get
			{
				return (string)strings[25];
			}
			set
			{
				if (value == null)
				{
					strings[25] = string.Empty;
				}
				else
				{
					strings[25] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String27
		{
			get
			{
				return (string)strings[26];
			}
			set
			{
				if (value == null)
				{
					strings[26] = string.Empty;
				}
				else
				{
					strings[26] = value;
				}
			}
		}
		/// <summary>
		/// Returns or sets the topic's string.
		/// </summary>
		[Description("Returns or sets the topic's string."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]		
		public string String28
		{
			get
			{
				return (string)strings[27];
			}
			set
			{
				if (value == null)
				{
					strings[27] = string.Empty;
				}
				else
				{
					strings[27] = value;
				}
			}
		}

		internal ArrayList NestedTopics
		{
			get
			{
				return nestedTopics;
			}
		}
		internal bool IsValueChanged
		{
			get
			{
				return valueChanged;
			}
			set
			{
				valueChanged = value;
			}
		}
		/// <summary>
		/// Calls RefreshData and records whether its result differs from the previous one. If there
		/// are no subscribers, it returns the literal "Unrecognized" and leaves oldValue untouched.
		/// </summary>
		internal object DoRefreshData()
		{
			// Reset before the handler runs, so a handler that throws leaves the flag false and
			// oldValue unchanged.
			valueChanged = false;
			if (RefreshData != null)
			{
                object ret = RefreshData(this);
				// Null and non-null count as different. Two nulls count as unchanged.
				if (oldValue == null)
				{
					if (ret != null)
					{
						valueChanged = true; 
					}
				}
				else
				{
					if (ret == null)
					{
						valueChanged = true;
					}
					else
					{
						// A type change counts as a change even when Equals would say otherwise.
						// For example, int 1 followed by double 1.0 is flagged as changed.
						if (!ret.GetType().Equals(oldValue.GetType()))
						{
							valueChanged = true;
						}
						else
						{
							if (!ret.Equals(oldValue))
							{
								valueChanged = true;
							}
						}
					}
				}
				// Stored on every call, whether or not the value changed, so the next comparison
				// is always against the latest result.
				oldValue = ret;
				return ret;
			}
			else
			{
				return UnrecognizedValue;
			}
		}

		internal void DoDisconnect()
		{
			// Clearing the cache makes Text recompute lazily after a disconnect.
			fullString = string.Empty;
            if (Disconnect != null)
            {
                Disconnect(this, EventArgs.Empty);
            }
		}
		/// <summary>
		/// Rebuilds the cached text from the current parts before Connect handlers run, so those
		/// handlers read an up-to-date Text.
		/// </summary>
		internal void DoConnect()
		{
			fullString = string.Empty;
			for (int i = 0; i < strings.Count; i++)
			{
				fullString += strings[i];
			}
            if (Connect != null)
            {
                Connect(this, EventArgs.Empty);
            }
		}
	}
}

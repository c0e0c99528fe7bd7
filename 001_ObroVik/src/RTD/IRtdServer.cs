using System;
using System.Runtime.InteropServices;
using ObroVik.Projects.Common;

namespace ObroVik.RTD
{
	/// <summary>
	/// The real-time data server that the spreadsheet calls.
	/// </summary>
	[ComVisible(true), Guid(OBDELIXConstants.RtdServerID), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface IRtdServer
	{
		int ServerStart(IRTDUpdateEvent callback);
		object ConnectData(int topicID, ref Array strings, ref bool getNewValues);
		Array RefreshData(ref int topicCount);
		void DisconnectData(int topicID);
		int Heartbeat();
		void ServerTerminate();
	}

	/// <summary>
	/// The spreadsheet's callback: UpdateNotify asks it to call IRtdServer.RefreshData.
	/// </summary>
	[ComVisible(true), Guid(OBDELIXConstants.RTDUpdateEventID), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface IRTDUpdateEvent
	{
		void UpdateNotify();
		int HeartbeatInterval { get; set; }
		void Disconnect();
	}
}

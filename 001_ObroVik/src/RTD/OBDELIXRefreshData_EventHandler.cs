namespace ObroVik.RTD
{
	/// <summary>
	/// Handles ADXRTDTopic.RefreshData; the sender is the topic, and the result is its new value.
	/// </summary>
	public delegate object OBDELIXRefreshData_EventHandler(object sender);
}

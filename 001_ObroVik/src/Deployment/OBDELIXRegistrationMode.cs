namespace ObroVik.Deployment
{
	/// <summary>
	/// What OBDELIXRegistrator.Run did with the add-in: registered or unregistered it.
	/// </summary>
	public enum OBDELIXRegistrationMode
	{
		Install,
		Uninstall
	}
}

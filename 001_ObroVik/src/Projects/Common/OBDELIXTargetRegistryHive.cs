namespace ObroVik.Projects.Common
{
	/// <summary>
	/// The registry view a registration pass writes: the 32-bit one, or the 64-bit one beside it.
	/// </summary>
	public enum OBDELIXTargetRegistryHive
	{
		trh32Bits,
		trh64Bits
	}
}

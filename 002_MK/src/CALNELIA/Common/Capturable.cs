namespace CALNELIA.Common
{
	/// <summary>
	/// Capability interface for objects that report whether they are captured.
	/// </summary>
	public interface Capturable
	{
		bool IsCaptured{ get; }
	}
} // End of namespace CALNELIA.Common

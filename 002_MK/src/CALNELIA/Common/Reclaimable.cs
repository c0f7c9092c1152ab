namespace CALNELIA.Common
{
	/// <summary>
	/// Capability interface reporting whether the object can currently be reclaimed.
	/// </summary>
	public interface Reclaimable
	{
		bool CanReclaim
		{
			get;
		}
	}
} // End of namespace CALNELIA.Common

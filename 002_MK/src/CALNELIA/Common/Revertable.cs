namespace CALNELIA.Common
{
	/// <summary>
	/// Capability interface reporting whether the object is in its reverted state.
	/// </summary>
	public interface Revertable
	{
		bool IsReverted
		{
			get;
		}

	}
} // End of namespace CALNELIA.Common

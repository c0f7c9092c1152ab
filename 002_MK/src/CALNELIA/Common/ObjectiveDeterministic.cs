namespace CALNELIA.Common
{
	/// <summary>
	/// Implementers supply the captions shown for surviving and for losing a level.
	/// </summary>
	public interface ObjectiveDeterministic
	{
		string CAPTION_LEVEL_SURVIVED{get;}
		string CAPTION_LEVEL_LOSE{get;}
	}
} // End of namespace CALNELIA.Common

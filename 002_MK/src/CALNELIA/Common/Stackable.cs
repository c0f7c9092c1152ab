using CALNELIA.Items;

namespace CALNELIA.Common
{
	/// <summary>
	/// Two checks an item must pass, one before use and one at use.
	/// </summary>
	public interface Stackable
	{
		bool CheckBeforeUse(GameItem item);
		bool CanUse(GameItem item);
	}
} // End of namespace CALNELIA.Common

using CALNELIA.World;

namespace CALNELIA.Common
{
	/// <summary>
	/// Anything that can be attacked, identified by an integer id.
	/// </summary>
	public interface Attackable
	{
		int Id { get; }
	}
} // End of namespace CALNELIA.Common

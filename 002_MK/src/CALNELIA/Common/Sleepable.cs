using System.Collections.Generic;
using CALNELIA.World;

namespace CALNELIA.Common
{
	/// <summary>
	/// Implementers expose the integer ids of their sleepers as a mutable list.
	/// </summary>
	public interface Sleepable
	{
		List<int> Sleepers {get;}
	}
} // End of namespace CALNELIA.Common

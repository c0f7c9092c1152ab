using System.Collections.Generic;
using CALNELIA.World;

namespace CALNELIA.Common
{
	/// <summary>
	/// Implementers expose the integer ids of their eaters as a mutable list.
	/// </summary>
	public interface Edible
	{
		List<int> Eaters {get;}
	}
} // End of namespace CALNELIA.Common

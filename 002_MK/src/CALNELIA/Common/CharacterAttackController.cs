/*
 * Declares a single lookup that implementers answer: given an integer id, return a GameMarker for
 * its line position.
 */
using CALNELIA.World;
using Microsoft.Xna.Framework;
using CALNELIA.Common;
using CALNELIA.Items;
using CALNELIA.Storage;
using CALNELIA.Views;
using CALNELIA.Managers;

namespace CALNELIA.Common
{
	public interface CharacterAttackController
	{
		GameMarker GetLinePosition(int id);
	}
} // End of namespace CALNELIA.Common

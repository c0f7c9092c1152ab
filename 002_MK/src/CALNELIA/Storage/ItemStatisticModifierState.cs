using System.Xml;
using System.Xml.Serialization;
using Microsoft.Xna.Framework;
using CALNELIA.Common;

namespace CALNELIA.Storage
{
	/// <summary>
	/// Save state for an item modifier; every member has an empty body, so it stores and restores
	/// nothing.
	/// </summary>
	public class ItemStatisticModifierState
	{
		public ItemStatisticModifierState ()
		{
		}

		public void Resume ()
		{
		}

		// This method does nothing.
		public void Save (XmlWriter xmlWriter)
		{
		}

		// This method does nothing
		public void Load (XmlReader xmlReader)
		{
		}
	}
} // End of namespace CALNELIA.Storage

using System;
using Microsoft.Xna.Framework;
using CALNELIA.Managers;

namespace CALNELIA.Common
{
	/// <summary>
	/// Event data carrying a value held in a field named for an XML document.
	/// </summary>
	public class StorageManagerEventArgs<T> : EventArgs
	{
		private T xmlDocument ;
	}
} // End of namespace CALNELIA.Common

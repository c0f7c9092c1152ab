using System;
using Microsoft.Xna.Framework;
using CALNELIA.Managers;

namespace CALNELIA.Common
{
	/// <summary>
	/// This class parameterizes an EventArg instance with a data item.
	/// </summary>
	public class CharacterManagerEventArgs<T,C> : EventArgs
	{
		/// <summary>
		/// Generic event data pairing a value with a character; both fields are private.
		/// </summary>
		private T fieldValue ;
		private C characterValue ;
	}
} // End of namespace CALNELIA.Common

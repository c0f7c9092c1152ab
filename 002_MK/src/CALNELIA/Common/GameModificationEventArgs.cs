using System;
using Microsoft.Xna.Framework;
using CALNELIA.Managers;

namespace CALNELIA.Common
{
	/// <summary>
	/// Event data pairing a changed value with an amount of a separate type.
	/// </summary>
	public class GameModificationEventArgs<T,I> : EventArgs
	{
		private T fieldValue ;
		private I amountValue;
	}
} // End of namespace CALNELIA.Common

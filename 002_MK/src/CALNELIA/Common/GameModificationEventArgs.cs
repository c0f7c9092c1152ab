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

		public GameModificationEventArgs(T value, I amount)
		{
			fieldValue = value;
			amountValue = amount;
		}

		/// <summary>
		/// The changed value.
		/// </summary>
		public T Value
		{
			get { return fieldValue; }
		}

		/// <summary>
		/// The amount that goes with the value.
		/// </summary>
		public I Amount
		{
			get { return amountValue; }
		}
	}
} // End of namespace CALNELIA.Common

/*
 * Event arguments carrying a value of any type together with an integer card ID.
 */
using System;
using Microsoft.Xna.Framework;
using CALNELIA.Managers;

namespace CALNELIA.Common
{
	public class CardEventArgs<T> : EventArgs
	{
		private T fieldValue ;
		private int cardID;
	}
} // End of namespace CALNELIA.Common

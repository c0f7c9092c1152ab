using System;
using Microsoft.Xna.Framework;
using CALNELIA.Managers;
using CALNELIA.Common;

namespace CALNELIA.World
{
    /// <summary>
    /// This class parameterizes an EventArg instance with a data item.
    /// </summary>
	public class GameMapEventArgs<M, P> : EventArgs
    {
        /// <summary>
        /// Event data pairing a map value with a player of a separate type.
        /// </summary>
        private M fieldValue ;
		private P player;
    }
} // End of namespace CALNELIA.World

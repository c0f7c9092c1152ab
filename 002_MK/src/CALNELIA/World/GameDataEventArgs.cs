using System;
using Microsoft.Xna.Framework;
using CALNELIA.Managers;
using CALNELIA.Common;

namespace CALNELIA.World
{
    /// <summary>
    /// This class parameterizes an EventArg instance with a data item.
    /// </summary>
	public class GameDataEventArgs<T,D> : EventArgs
    {
        /// <summary>
        /// Event data pairing a value with map data of a separate type.
        /// </summary>
        private T fieldValue ;
		private D mapDataValue;
    }
} // End of namespace CALNELIA.World

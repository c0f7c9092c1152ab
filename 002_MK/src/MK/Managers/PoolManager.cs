using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input;

using MK.Common;
using MK.Storage;

using RALLARIO.Common.Define.Content;

namespace MK.Managers
{
    /// <summary>
    /// Pool manager
    /// </summary>
    public static partial class PoolManager
    {
        /// <summary>
        /// Allocated and Contained item types for the pool
        /// </summary>
        enum PoolType
        {
            String = 1,
            MarkerPosition, 
            GameCharacter,
            GameItem,
            ItemEncounter,
            AnimatingSprite,
            Projectile,
        }

        /// <summary>
        /// Ids are handed out by pre-increment, so the first id after a reset is 1 and 0 is never
        /// returned.
        /// </summary>
        private static int nextId = 0;

        /// <summary>
        /// Reset
        /// </summary>
        public static void Reset()
        {
            // Pools are freed before they are re-initialized; the id counter is reset last, so ids
            // restart at 1.
            PoolManager.FreeAll();
            PoolManager.Initialize();
            nextId = 0;
        }

        /// <summary>
        /// Access method to get the next unique Id value, for use in your code, 
        /// basically to replace the use of Id generator. Its unique number in the pool manager
        /// </summary>
        /// <returns>A value that uniquely identifies a use captured at the time of capture</returns>
        public static int GetNextId()
        {
            // Not thread-safe; the increment and the read are separate steps. An int counter wraps
            // to negative after int.MaxValue calls.
            nextId++;
            return nextId;
        }
    }
}

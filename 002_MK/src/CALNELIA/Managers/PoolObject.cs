/*
 * Declares a pool slot record, with an Id, a free flag that starts true and the pooled IPoolable.
 * It also declares part of TypePool, which keeps a list of these slots along with counts and
 * growth settings. Update grows the pool through stretch whenever no slot is free.
 */
using CALNELIA.Common;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Audio;

namespace CALNELIA.Managers
{

    public class PoolObject
    {
        public int Id;
        public bool IsFree = true;
        public IPoolable Poolable;
    }

    /// <summary>
    /// 
    /// A Type pool maintains a pool of some managed entity.  Such as Projectiles or Sprites.
    /// 
    /// </summary>
    public partial class TypePool
    {
        private const int DefaultPoolCreateIncrement = 30;
        private const int DefaultPoolStretchIncrement = 5;
        private int createIncrement;
        private int stretchIncrement;
        private int highWaterMark;
        private int currentFree;
        private float rateOfIncrease;
        private System.Collections.Generic.List<PoolObject> typePool;
        public int CurrentFree
        {
            get { return currentFree; }
        }

        public void Update(Microsoft.Xna.Framework.GameTime gameTime)
        {
            // Uses <= rather than ==, so the pool also stretches if the count has fallen below
            // zero.
            if (currentFree <= 0) stretch();
        }

  }
}

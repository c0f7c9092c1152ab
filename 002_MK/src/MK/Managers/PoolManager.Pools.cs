using System.Collections.Generic;

namespace MK.Managers
{
    public static partial class PoolManager
    {
        private static Dictionary<PoolType, TypePool> pools = new Dictionary<PoolType, TypePool>();

        /// <summary>
        /// Creates the pools of the poolable types: the projectiles.
        /// </summary>
        public static void Initialize()
        {
            pools.Clear();
            pools.Add(PoolType.Projectile, new TypePool(delegate { return new Projectile(); }));
        }

        /// <summary>
        /// Takes back everything the pools handed out.
        /// </summary>
        public static void FreeAll()
        {
            foreach (TypePool pool in pools.Values)
            {
                pool.FreeAll();
            }
        }
    }
}

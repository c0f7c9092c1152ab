using System;
using System.Collections.Generic;
using CALNELIA.Common;

namespace CALNELIA.Managers
{
    public partial class TypePool
    {
        private Func<IPoolable> create;

        /// <summary>
        /// A pool of the entities create makes, filled with createIncrement of them.
        /// </summary>
        public TypePool(Func<IPoolable> create)
            : this(create, DefaultPoolCreateIncrement, DefaultPoolStretchIncrement)
        {
        }

        public TypePool(Func<IPoolable> create, int createIncrement, int stretchIncrement)
        {
            this.create = create;
            this.createIncrement = createIncrement;
            this.stretchIncrement = stretchIncrement;
            typePool = new List<PoolObject>();
            add(createIncrement);
        }

        /// <summary>
        /// Grows the pool by stretchIncrement entities.
        /// </summary>
        private void stretch()
        {
            add(stretchIncrement);
        }

        private void add(int count)
        {
            for (int i = 0; i < count; i++)
            {
                IPoolable poolable = create();
                typePool.Add(new PoolObject { Id = poolable.GetID(), Poolable = poolable });
            }
            currentFree += count;
        }

        /// <summary>
        /// Hands out a free entity, stretching the pool when none is free.
        /// </summary>
        public IPoolable Get()
        {
            PoolObject entry = typePool.Find(delegate(PoolObject item) { return item.IsFree; });
            if (entry == null)
            {
                stretch();
                entry = typePool.Find(delegate(PoolObject item) { return item.IsFree; });
            }
            entry.IsFree = false;
            currentFree--;
            highWaterMark = Math.Max(highWaterMark, typePool.Count - currentFree);
            return entry.Poolable;
        }

        /// <summary>
        /// Takes an entity back: it is freed (IPoolable.Free) and may be handed out again.
        /// </summary>
        public void Free(IPoolable poolable)
        {
            PoolObject entry = typePool.Find(delegate(PoolObject item) { return item.Poolable == poolable; });
            if (entry != null && !entry.IsFree)
            {
                poolable.Free();
                entry.IsFree = true;
                currentFree++;
            }
        }

        /// <summary>
        /// Takes back every entity handed out.
        /// </summary>
        public void FreeAll()
        {
            foreach (PoolObject entry in typePool)
            {
                Free(entry.Poolable);
            }
        }
    }
}

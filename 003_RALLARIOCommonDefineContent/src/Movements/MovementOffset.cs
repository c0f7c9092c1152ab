/*
 * Wraps one Vector2 offset behind a read-write property that content loading can fill.
 */
using Microsoft.Xna.Framework;

namespace RALLARIO.Common.Define.Content.Movements
{
    public class MovementOffset
    {
        protected Vector2 _offset;

        public Vector2 Offset
        {
            get { return _offset; }
            set { _offset = value; }
        }
    }
}

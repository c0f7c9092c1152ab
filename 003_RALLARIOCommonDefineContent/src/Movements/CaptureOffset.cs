/*
 * Keeps an offset both as a Vector2 and as a space-separated string. SetOffset fills both, e.g.
 * (3, 4) gives "3 4", while setting Offset changes only the string.
 */
using Microsoft.Xna.Framework;

namespace RALLARIO.Common.Define.Content.Movements
{
    public class CaptureOffset
    {
        protected Vector2 _offset;
        protected string _offsetStr;

        public void SetOffset(Vector2 offset)
        {
            _offset = offset;
            _offsetStr = offset.X + " " + offset.Y;
        }

        public string Offset
        {
            get { return _offsetStr; }
            set { _offsetStr = value; }
        }
    }
}

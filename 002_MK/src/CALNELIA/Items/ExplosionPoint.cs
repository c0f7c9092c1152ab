using Microsoft.Xna.Framework;

namespace CALNELIA.Items
{
    /// <summary>
    /// One tile an explosion hits, and whether it has exploded yet.
    /// </summary>
    public class ExplosionPoint
    {
        public Point GameTile;
        public bool HasExploded;

        public ExplosionPoint(Point gameTile)
        {
            GameTile = gameTile;
        }
    }
}

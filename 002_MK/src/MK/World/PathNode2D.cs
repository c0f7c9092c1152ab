/*
 * One grid node for a path search.
 */
using Microsoft.Xna.Framework;

namespace MK.World
{
    public class PathNode2D
    {
        public int Score
        {
            // GScore plus HScore, e.g. 10 and 14 give 24.
            get { return GScore + HScore; }
        }

        public bool IsWalkable;
        public bool CanCutCorners;
        public int DistanceSteps;

        public int GScore;
        public int HScore;
    }
}

/*
 * Enumerations for compass facing, movement pattern and movement alignment.
 */
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;

namespace RALLARIO.Common.Define.Content
{
    public enum Direction
    {
        /// <summary>
        /// The compass points take 0 to 7, from South through East and North to SouthWest; None is
        /// 9 and Reverse is -1.
        /// </summary>
        NorthWest = 5, North = 4, NorthEast = 3, West = 6, None = 9, East = 2, SouthWest = 7, South = 0, SouthEast = 1, Reverse = -1
    }

    public enum MovementDirection
    {
        None = 0,
        Forward = 1,
        StrafeLeft = 2,
        StrafeRight = 3,
        StrafeLeftRight = 4,
        ForwardBackward = 5,
        Surround = 6,
        Reverse = -1
    }

    public enum MovementAlignment
    {
        None = 0,
        FrontToBack = 1,
        SideToSide = 2,
        Reverse = -1
    }
}

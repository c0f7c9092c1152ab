/*
 * Holds a location in a named world space as a four-component coordinate plus an optional facing
 * direction, and can be loaded through the XNA content pipeline. Equality and hashing use only the
 * coordinate and the facing, so two positions in differently named world spaces still compare
 * equal.
 */
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework;

namespace RALLARIO.Common.Define.Content
{
    public class WorldPosition
    {
        private Vector4 coordinate;
        private Vector4 direction;
        private string worldSpaceContentName;

        public Vector4 Coordinate
        {
            get { return coordinate; }
            set { coordinate = value; }
        }

        [ContentSerializer(Optional = true)]
        public Vector4 FaceDirection
        {
            get { return direction; }
            set { direction = value; }
        }

        public string WorldSpaceContentName
        {
            get { return worldSpaceContentName; }
            set { worldSpaceContentName = value; }
        }

        public override bool Equals(object obj)
        {
            WorldPosition worldPosition = obj as WorldPosition;
            if (worldPosition != null)
            {
                return (worldPosition.FaceDirection == direction && worldPosition.Coordinate == coordinate);
            }
            return false;
        }

        public override int GetHashCode()
        {
            // Combines the same two fields that Equals compares, so equal positions always produce
            // equal hash codes.
            return System.HashCode.Combine(direction, coordinate);
        }
    }
}

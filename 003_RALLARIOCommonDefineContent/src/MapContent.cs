/*
 * Places one piece of content on a map by name, map, position and optional facing. It defines
 * equality over the content name, position and direction, so lists and hash sets match placements
 * by those fields.
 */
using System.Xml.Serialization;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework;

namespace RALLARIO.Common.Define.Content
{
    public class MapContent
    {
        private string name;
        [ContentSerializer(Optional = true)]
        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        private string contentName;
        [ContentSerializer(Optional = true)]
        public string ContentName
        {
            get { return contentName; }
            set { contentName = value; }
        }

        private string mapContentName;
        public string MapContentName
        {
            get { return mapContentName; }
            set { mapContentName = value; }
        }

        private Point mapPosition;
        public Point MapPosition
        {
            get { return mapPosition; }
            set { mapPosition = value; }
        }

        private Direction direction;
        [ContentSerializer(Optional = true)]
        public Direction Direction
        {
            get { return direction; }
            set { direction = value; }
        }

        /// <summary>
        /// Name and MapContentName are not compared. Two entries on different maps with the same
        /// content, position and facing therefore count as equal. A null or non-MapContent argument
        /// returns false.
        /// </summary>
        public override bool Equals(object obj)
        {
            MapContent content = obj as MapContent;
            return content != null &&
                content.ContentName == ContentName && 
                content.mapPosition == mapPosition &&
                content.Direction == Direction;
        }

        /// <summary>
        /// Hashes the fields Equals compares, so equal entries give equal hashes.
        /// </summary>
        public override int GetHashCode()
        {
            // HashCode.Combine is seeded per process, so these hashes must not be stored or
            // compared across runs.
            return System.HashCode.Combine(contentName, mapPosition, direction);
        }
    }
}

/*
 * Describes a map portal: its name, its map and position, its facing, and where it leads. The
 * destination is given as a map, a portal on that map and a landing position.
 */
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;

namespace RALLARIO.Common.Define.Content
{
        /// <summary>
        /// A Portal is a selectable piece of content for map functionality.
        /// </summary>
    public class Portal : ContentObject
    {
        #region Public Members

        private string name;
        public string Name
        {
            get { return name; }
            set { name = value; }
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

        private Point landingMapPosition;
        public Point LandingMapPosition
        {
            get { return landingMapPosition; }
            set { landingMapPosition = value; }
        }

        private string destinationMapContentName;
        public string DestinationMapContentName
        {
            get { return destinationMapContentName; }
            set { destinationMapContentName = value; }
        }

        private string destinationMapPortalName;
        public string DestinationMapPortalName
        {
            get { return destinationMapPortalName; }
            set { destinationMapPortalName = value; }
        }

        /// <summary>
        /// Copies only AssetName, the name, LandingMapPosition and both destination names.
        /// MapContentName, MapPosition, Direction and AssetType keep their defaults in the copy, so
        /// a portal at (3, 4) clones to one at (0, 0). The result is returned as object, so callers
        /// cast it to Portal.
        /// </summary>
        public object Clone()
        {
            Portal newPortal = new Portal
            {
                AssetName = AssetName,
                name = Name,
                LandingMapPosition = LandingMapPosition,
                DestinationMapContentName = DestinationMapContentName,
                DestinationMapPortalName = DestinationMapPortalName
            };

            return newPortal;

        }

        #endregion
    }
}

using Microsoft.Xna.Framework;
using RALLARIO.Common.Define.Content;

namespace CALNELIA.World
{
    public partial class GameMap
    {
        private Map _mapData;
        private Point _scaledtileSize;
        private Point _scaledGameTileSize;

        /// <summary>
        /// The map in play over its content: its tiles and game tiles at their own size.
        /// </summary>
        public GameMap(Map mapData)
        {
            _mapData = mapData;
            _gameTileDimensions = new Vector2(mapData.MapDimensions.X, mapData.MapDimensions.Y);
            _scaledtileSize = mapData.TileSize;
            _scaledGameTileSize = mapData.GameTileSize;
        }
    }
}

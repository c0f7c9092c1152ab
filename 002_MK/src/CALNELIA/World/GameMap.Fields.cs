using Microsoft.Xna.Framework;
using RALLARIO.Common.Define.Content;

namespace CALNELIA.World
{
    public partial class GameMap
    {
        private Map _mapData;
        private Point _scaledtileSize;
        private Point _scaledGameTileSize;
    }
}

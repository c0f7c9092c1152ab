using System;
using System.Collections.Generic;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;

using RALLARIO.Common.Define.Content;
using CALNELIA.World;

namespace CALNELIA.Managers
{
    /// <summary>
    /// Raised before the maps change, with the map that comes in.
    /// </summary>
    public delegate void ChangeMapBeginHandler(GameMap map);

    /// <summary>
    /// Raised once the map that came in is the current one.
    /// </summary>
    public delegate void ChangeMapCompleteHandler(GameMap map);

    /// <summary>
    /// The loading, the drawing and the ways of the current map.
    /// </summary>
    public partial class MapManager
    {
        private static string _Textures_Prefix = "Content\\Textures\\";

        /// <summary>
        /// Shades of the base, fringe and object layers; the placeholder tile sheet is plain white.
        /// </summary>
        private static readonly Color[] _LayerColors = { Color.DarkOliveGreen, Color.OliveDrab, Color.SlateGray };

        private static event ChangeMapBeginHandler ChangeMapBegin;
        private static event ChangeMapCompleteHandler ChangeMapComplete;

        /// <summary>
        /// The maps of a game and their textures; unloaded at End.
        /// </summary>
        private static ContentManager _content;

        /// <summary>
        /// Loads the map of that content name and makes it the current one of the tile manager.
        /// The map loads through the content manager given, or through the manager's own when none
        /// is given.
        /// </summary>
        public static void LoadContent(string mapContentName, ContentManager contentManager)
        {
            if (_content == null)
                _content = new ContentManager(SessionManager.ScreenManager.Game.Services, "");
            if (contentManager == null)
                contentManager = _content;
            if (mapKeyList == null)
                mapKeyList = new Dictionary<string, GameMap>();

            GameMap map;
            if (!mapKeyList.TryGetValue(mapContentName, out map))
            {
                map = new GameMap(contentManager.Load<Map>(_Maps_Prefix + mapContentName));
                map.SetId(mapKeyList.Count);
                mapKeyList.Add(mapContentName, map);
            }

            if (ChangeMapBegin != null)
                ChangeMapBegin(map);

            foreach (SpawnPoint point in map.MapData.SpawnMapPositions)
                resetSpawnPoint(point, map.MapData);
            _gameItems = new List<GameItem>();
            gameInteractives = new List<GameInteractive>();
            map.GameItems = _gameItems;

            TileManager.SetMap(map);
            LoadGraphics();

            if (ChangeMapComplete != null)
                ChangeMapComplete(map);
        }

        /// <summary>
        /// Loads the tile sheet of the current map; the tiles per row follow from its width.
        /// </summary>
        public static void LoadGraphics()
        {
            Map map = TileManager.Map.MapData;
            map.Texture = _content.Load<Texture2D>(_Textures_Prefix + map.TextureName);
            map.TilesPerRow = Math.Max(1, map.Texture.Width / map.TileSize.X);
        }

        /// <summary>
        /// The background and the foreground start from where they were laid out.
        /// </summary>
        public static void Start()
        {
            bkgPosition = Vector2.Zero;
            for (int i = 0; i < foregroundPosition.Count; i++)
            {
                foregroundPosition[i] = Vector2.Zero;
                foregroundSpeed[i] = 0;
            }
            foregroundSpeedDuration = 0;
        }

        /// <summary>
        /// Forgets the maps of the game and unloads them.
        /// </summary>
        public static void End()
        {
            if (mapKeyList != null)
                mapKeyList.Clear();
            _gameItems = null;
            gameInteractives = null;
            if (_content != null)
                _content.Unload();
        }

        /// <summary>
        /// Moves the foreground by its speeds until their time runs out, then stops it.
        /// </summary>
        private static void updateBackground(GameTime gameTime)
        {
            if (foregroundSpeedDuration <= 0)
                return;

            foregroundSpeedDuration -= (int)gameTime.ElapsedGameTime.TotalMilliseconds;
            for (int i = 0; i < foregroundPosition.Count; i++)
            {
                foregroundPosition[i] += new Vector2(foregroundSpeed[i] * FOREGROUND_SPEED_THRESHOLD, 0);
                if (foregroundSpeedDuration <= 0)
                    foregroundSpeed[i] = 0;
            }
        }

        /// <summary>
        /// Draws the base, fringe and object layers of the current map, a game tile for each of
        /// its tiles, in map space.
        /// </summary>
        public static void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            GameMap gameMap = TileManager.Map;
            Map map = gameMap.MapData;
            for (int y = 0; y < map.MapDimensions.Y; y++)
            {
                for (int x = 0; x < map.MapDimensions.X; x++)
                {
                    Point tile = new Point(x, y);
                    Rectangle destination = new Rectangle(x * gameMap.ScaledGameTileSize.X, y * gameMap.ScaledGameTileSize.Y,
                        gameMap.ScaledGameTileSize.X, gameMap.ScaledGameTileSize.Y);
                    Rectangle[] sources = { map.GetBaseLayerSourceRectangle(tile), map.GetFringeLayerSourceRectangle(tile), map.GetObjectLayerSourceRectangle(tile) };
                    for (int layer = 0; layer < sources.Length; layer++)
                    {
                        if (sources[layer] != Rectangle.Empty)
                            spriteBatch.Draw(map.Texture, destination, sources[layer], _LayerColors[layer]);
                    }
                }
            }
        }

        public static SpawnPoint GetSpawnPoint(string assetName, GameMap map, bool pickFirst)
        {
            // No map given means the current one.
            return (map ?? TileManager.Map).MapData.GetSpawnPoint(assetName, pickFirst);
        }

        public static List<AssetQualifiedPoint> GetDropPoints(string assetName, GameMap map, bool excludeInUse)
        {
            return (map ?? TileManager.Map).MapData.GetDropPoints(assetName, excludeInUse);
        }

        /// <summary>
        /// The path from the start marker's tile to the end marker's on the tile grid of that
        /// level: a marker a tile, the start left out. Null when there is none.
        /// </summary>
        public static Queue<GameMarker> GetMapPath(GameMarker startMarker, GameMarker endMarker, int mapLevelIndex)
        {
            List<Point> tiles = TileManager.FindPath(TileManager.GetGameTile(startMarker.Position), TileManager.GetGameTile(endMarker.Position), mapLevelIndex);
            if (tiles == null)
                return null;

            Queue<GameMarker> path = new Queue<GameMarker>();
            foreach (Point tile in tiles)
                path.Enqueue(new GameMarker(TileManager.GetPosition(tile)));
            return path;
        }
    }
}

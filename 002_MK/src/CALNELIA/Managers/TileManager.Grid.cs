using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using CALNELIA.World;
using RALLARIO.Common.Define.Content;

namespace CALNELIA.Managers
{
    /// <summary>
    /// Raised before a map becomes the tile manager's, with that map.
    /// </summary>
    public delegate void TileManagerSetMapBeginHandler(GameMap map);

    /// <summary>
    /// Raised once the map is the tile manager's and its grid is laid out.
    /// </summary>
    public delegate void TileManagerSetMapCompleteHandler(GameMap map);

    /// <summary>
    /// The tile grid of the current map: where a tile lies, which tiles are open, and the paths
    /// over them.
    /// </summary>
    public partial class TileManager
    {
        private static event TileManagerSetMapBeginHandler TileManagerSetMapBegin;
        private static event TileManagerSetMapCompleteHandler TileManagerSetMapComplete;

        /// <summary>
        /// Makes the map the current one: its origin on the screen, and the grid of its walkable
        /// tiles (those its collision layer leaves open) under its level index.
        /// </summary>
        public static void SetMap(GameMap gameMap)
        {
            if (TileManagerSetMapBegin != null)
                TileManagerSetMapBegin(gameMap);

            if (!maps.Contains(gameMap))
                maps.Add(gameMap);
            map = gameMap;
            mapLevelIndex = maps.IndexOf(gameMap);

            Map mapData = gameMap.MapData;
            mapOriginOffset = mapData.MapOffset;
            gameAreaMapOriginPosition = new Vector2(mapData.GameArea.X, mapData.GameArea.Y);
            mapOriginPosition = gameAreaMapOriginPosition + mapOriginOffset;
            viewport = new Viewport(mapData.GameArea);
            viewportCenter = new Vector2(mapData.GameArea.Center.X, mapData.GameArea.Center.Y);

            PathNode2D[,] nodes = new PathNode2D[mapData.MapDimensions.X, mapData.MapDimensions.Y];
            for (int x = 0; x < mapData.MapDimensions.X; x++)
            {
                for (int y = 0; y < mapData.MapDimensions.Y; y++)
                {
                    nodes[x, y] = new PathNode2D();
                    nodes[x, y].IsWalkable = !mapData.IsBlocked(new Point(x, y));
                }
            }
            MapNodes[mapLevelIndex] = nodes;

            if (TileManagerSetMapComplete != null)
                TileManagerSetMapComplete(gameMap);
        }

        /// <summary>
        /// Forgets the maps, their grids and the blocked tiles.
        /// </summary>
        public static void Reset()
        {
            map = null;
            maps.Clear();
            MapNodes.Clear();
            blockedPositions.Clear();
            blockedPositionIds.Clear();
            mapLevelIndex = -1;
            mapOriginOffset = Vector2.Zero;
            mapOriginPosition = Vector2.Zero;
            gameAreaMapOriginPosition = Vector2.Zero;
        }

        /// <summary>
        /// The top left corner of a game tile of the current map, in map space.
        /// </summary>
        public static Vector2 GetPosition(Point gameTile)
        {
            return new Vector2(gameTile.X * map.ScaledGameTileSize.X, gameTile.Y * map.ScaledGameTileSize.Y);
        }

        /// <summary>
        /// The game tile of the current map a point in map space lies on.
        /// </summary>
        public static Point GetGameTile(Vector2 position)
        {
            return new Point((int)Math.Floor(position.X / map.ScaledGameTileSize.X), (int)Math.Floor(position.Y / map.ScaledGameTileSize.Y));
        }

        /// <summary>
        /// BlockedPositions is keyed "X,Y" by tile.
        /// </summary>
        private static string tileKey(Point tile)
        {
            return tile.X + "," + tile.Y;
        }

        /// <summary>
        /// The open tile nearest the centroid, ring by ring out to the radius: one the map does not
        /// block, no item stands on and that is not among the tiles excluded (which may be null).
        /// (-1, -1) when there is none.
        /// </summary>
        static public Point FindOpenTile(GameMap map, Point centroid, int radius, bool excludeCentroid, List<Point> excludedTiles)
        {
            for (int ring = excludeCentroid ? 1 : 0; ring <= radius; ring++)
            {
                for (int dy = -ring; dy <= ring; dy++)
                {
                    for (int dx = -ring; dx <= ring; dx++)
                    {
                        if (Math.Max(Math.Abs(dx), Math.Abs(dy)) != ring)
                            continue;
                        Point tile = new Point(centroid.X + dx, centroid.Y + dy);
                        if (!map.MapData.IsBlocked(tile) && !blockedPositions.ContainsKey(tileKey(tile))
                            && (excludedTiles == null || !excludedTiles.Contains(tile)))
                            return tile;
                    }
                }
            }
            return new Point(-1, -1);
        }

        private static bool isWalkable(PathNode2D[,] nodes, Point tile)
        {
            return tile.X >= 0 && tile.Y >= 0 && tile.X < nodes.GetLength(0) && tile.Y < nodes.GetLength(1)
                && nodes[tile.X, tile.Y].IsWalkable && !blockedPositions.ContainsKey(tileKey(tile));
        }

        private static readonly Point[] _Steps = { new Point(-1, 0), new Point(1, 0), new Point(0, -1), new Point(0, 1) };

        /// <summary>
        /// The tiles from start to end over the walkable tiles of that level's grid, a step at a
        /// time across or along; the start left out. Every tile's DistanceSteps is first counted
        /// from the end; the path then takes the shortest way back, keeping to the end's row where
        /// it can. Null when the start or the end is blocked or no way joins them.
        /// </summary>
        public static List<Point> FindPath(Point start, Point end, int levelIndex)
        {
            PathNode2D[,] nodes;
            if (!MapNodes.TryGetValue(levelIndex, out nodes) || !isWalkable(nodes, start) || !isWalkable(nodes, end))
                return null;

            foreach (PathNode2D node in nodes)
                node.DistanceSteps = -1;
            nodes[end.X, end.Y].DistanceSteps = 0;
            Queue<Point> open = new Queue<Point>();
            open.Enqueue(end);
            while (open.Count > 0)
            {
                Point tile = open.Dequeue();
                foreach (Point step in _Steps)
                {
                    Point next = new Point(tile.X + step.X, tile.Y + step.Y);
                    if (isWalkable(nodes, next) && nodes[next.X, next.Y].DistanceSteps < 0)
                    {
                        nodes[next.X, next.Y].DistanceSteps = nodes[tile.X, tile.Y].DistanceSteps + 1;
                        open.Enqueue(next);
                    }
                }
            }
            if (nodes[start.X, start.Y].DistanceSteps < 0)
                return null;

            List<Point> path = new List<Point>();
            Point at = start;
            while (at != end)
            {
                Point best = at;
                foreach (Point step in _Steps)
                {
                    Point next = new Point(at.X + step.X, at.Y + step.Y);
                    if (!isWalkable(nodes, next) || nodes[next.X, next.Y].DistanceSteps != nodes[at.X, at.Y].DistanceSteps - 1)
                        continue;
                    if (best == at || Math.Abs(next.Y - end.Y) < Math.Abs(best.Y - end.Y))
                        best = next;
                }
                path.Add(best);
                at = best;
            }
            return path;
        }
    }
}

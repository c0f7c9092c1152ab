#define DEBUG
using System;
using System.Collections.Generic;
using System.Xml;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Graphics;
using CALNELIA.Characters;
using CALNELIA.Common;
using CALNELIA.Items;
using CALNELIA.Storage;
using CALNELIA.Views;
using CALNELIA.World;
using RALLARIO.Common.Define.Content;

namespace CALNELIA.Managers
{
    public partial class TileManager
    {
        #region Constants


        /// <summary>
        /// The number of ticks before an object can move again
        /// </summary>
        private const int movementCollisionTolerance = 20;

        #endregion 


        #region Fields 
        /// <summary>
        /// Random seed
        /// </summary>
        static Random random = new Random(unchecked((int)DateTime.Now.Ticks));

        /// <summary>
        /// A dictionary holding an id for any blocked locations
        /// </summary>
        static Dictionary<string, GameItem> blockedPositions = new Dictionary<string, GameItem>();

        /// <summary>
        /// holds the list of available maps
        /// </summary>
        static List<GameMap> maps = new List<GameMap>();

        /// <summary>
        /// the currently selected map
        /// </summary>
        static GameMap map;

        /// <summary>
        /// Holds the origin of the currently selected map
        /// </summary>
        static Vector2 mapOriginOffset = Vector2.Zero;

        /// <summary>
        /// Holds the origin of the currently selected map
        /// </summary>
        static Vector2 mapOriginPosition = Vector2.Zero;

        /// <summary>
        /// Holds the origin of the currently selected map
        /// </summary>
        static Vector2 gameAreaMapOriginPosition = Vector2.Zero;

        /// <summary>
        /// The index of the selected level
        /// </summary>
        protected static int mapLevelIndex = -1;

        /// <summary>
        /// A dictionary map to the various paths
        /// </summary>
        public static Dictionary<int, PathNode2D[,]> MapNodes = new Dictionary<int, PathNode2D[,]>();

        static Viewport viewport;

        public static Vector2 viewportCenter = Vector2.Zero;

        /// <summary>
        /// player to holds ids
        /// </summary>
        static Dictionary<string, int> blockedPositionIds = new Dictionary<string, int>();
        #endregion

        #region Properties

        /// <summary>
        /// This Random is separate from the one in TowerManager but is seeded the same way.
        /// </summary>
        public static Random Random
        {
            get { return random; }
        }

        /// <summary>
        /// Provides a way to access the tiles taht have been blocked 
        /// </summary>
        public static Dictionary<string, GameItem> BlockedPositions
        {
            // Returns the live dictionary, keyed by string. Calling Dictionary.Add on an existing
            // key throws, so callers have to check for the key first.
            get { return blockedPositions; }
        }

        public static List<GameMap> Maps
        {
            get { return maps; }
            // Replaces the whole list. The current Map is not changed or checked against the new
            // list.
            set { maps = value; }
        }

        public static GameMap Map
        {
            get { return map; }
        }

        /// <summary>
        /// Accessor for the current portals
        /// </summary>
        public static RALLARIO.Common.Define.Content.Portal Portal
        {
            // Always returns null, so every caller must handle a null portal.
            get{ return null; }//if there is no portals... return null
        }

        public static Vector2 MapOriginOffset
        {
            get { return mapOriginOffset; }
            set
            {
                // Only stores the value. Nothing that was positioned from the old offset is
                // recomputed.
                mapOriginOffset = value;
            }
        }

        public static Vector2 MapOriginPosition
        {
            get { return mapOriginPosition; }
            set
            {
                mapOriginPosition = value;
            }
        }


        public static Vector2 GameAreaMapOriginPosition
        {
            get { return gameAreaMapOriginPosition; }
            set
            {
                gameAreaMapOriginPosition = value;

            }
        }

        public static int MapLevelIndex
        {
            get { return mapLevelIndex; }
        }

        /// <summary>
        /// Sets the current level on the level
        /// </summary>
        /// <param name="index">The index of the level</param>
        public static void SetMapLevelIndex(int index)
        {
            // No range check is done. -1 is the initial value, so readers should treat a negative
            // index as no level.
            mapLevelIndex = index;
        }

        public static Viewport Viewport
        {
            get { return viewport; }
        }
        #endregion

        #region Map Info code

        /// <summary>
        /// Finds an open tile on the map.
        /// </summary>
        /// <param name="map"></param>
        /// <param name="centroid"></param>
        /// <param name="radius"></param>
        /// <param name="excludeCentroid"></param>
        /// <returns></returns>
        static public Point FindOpenTile(GameMap map, Point centroid, int radius, bool excludeCentroid)
        {
            // A null last argument is passed to the five-argument overload.
            return FindOpenTile(map, centroid, radius, excludeCentroid, null);
        }


        static public Point FindOpenTile(GameMap map, Point centroid, int radius)
        {
            // Defaults to excluding the centroid tile itself from the search.
            return FindOpenTile(map, centroid, radius, true);
        }


        #endregion

        #region Events
        /// <summary>
        /// Subscribe to event <c>TileManagerSetMapComplete</c>
        /// </summary>
        /// <param name="handler">Event handler to subscribe</param>
        public static void SubscribeTileManagerSetMapComplete(TileManagerSetMapCompleteHandler handler)
        {
            // The event is static, so a handler stays subscribed, and keeps its owner alive, until
            // it is unsubscribed.
            TileManagerSetMapComplete += handler;
        }
        /// <summary>
        /// Unsubscribe to event <c>TileManagerSetMapComplete</c>
        /// </summary>
        /// <param name="handler">Event handler to unsubscribe</param>
        public static void UnsubscribeTileManagerSetMapComplete(TileManagerSetMapCompleteHandler handler)
        {
            TileManagerSetMapComplete -= handler;
        }

        /// <summary>
        /// Subscribe to event <c>TileManagerSetMapBegin</c>
        /// </summary>
        /// <param name="handler">Event handler to subscribe</param>
        public static void SubscribeTileManagerSetMapBegin(TileManagerSetMapBeginHandler handler)
        {
            TileManagerSetMapBegin += handler;
        }
        /// <summary>
        /// Unsubscribe to event <c>TileManagerSetMapBegin</c>
        /// </summary>
        /// <param name="handler">Event handler to unsubscribe</param>
        public static void UnsubscribeTileManagerSetMapBegin(TileManagerSetMapBeginHandler handler)
        {
            TileManagerSetMapBegin -= handler;
        }
        #endregion

        #region Update and Draw
        private static void handleInput(GameTime gameTime)
        { 


        }



        /// <summary>
        /// Updates the tile manager.
        /// </summary>
        /// <param name="gameTime"></param>
        public static void Update(GameTime gameTime)
        {
            // Update only forwards to input handling.
            handleInput(gameTime);
        }


        #endregion

        #region Misc code

        public static void Load(XmlReader xmlReader)
        {
        }

        #endregion
    }
}

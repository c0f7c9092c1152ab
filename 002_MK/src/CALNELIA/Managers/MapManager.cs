using System;
using System.Xml;
using System.Collections.Generic;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Content;

using RALLARIO.Common.Define.Content;
using CALNELIA.World;
using CALNELIA.Items;
using CALNELIA.Characters;
using CALNELIA.Storage;
using CALNELIA.Common;

namespace CALNELIA.Managers
{
    public partial class MapManager
    {
        /// <summary>
        /// The factor that the map speed will be multiplied with when the foreground speed is set to absolute '1'. 
        /// </summary>
        protected const int FOREGROUND_SPEED_THRESHOLD = 5;
               
        #region Constants

        public enum MapCondition
        {
            Random,
            LeastActive,
            MostActive,
            NoPlayer,
            NoOpponnent,
            NoNPC,
            FarthestFromPlayer,
            FarthestFromOpponent,
            ClosestToPlayer,
            ClosestToOpponent
        }
        #endregion

        #region private fields

        /// <summary>
        /// Keyed by a string name per entry and holding a double for each.
        /// </summary>
        public static Dictionary<string, double> _NE_SinceMapVisited;
        ContentManager content;


        public static string _Maps_Prefix = "Content\\Screens\\";
        
        /// <summary>
        /// Backing store for Maps; the setter replaces the whole dictionary, so callers holding the
        /// old reference keep the old contents.
        /// </summary>
        private static Dictionary<string, GameMap> mapKeyList;
        protected static List<GameItem> _gameItems;
        private static List<GameInteractive> gameInteractives;
        protected static List<GameMarker> wayPoints = new List<GameMarker>();
        /// <summary>
        /// One list of waypoint queues per map name; each queue is a path an NPC follows in order.
        /// </summary>
        protected static Dictionary<string, List<Queue<GameMarker>>> mapPaths = new Dictionary<string,List<Queue<GameMarker>>>();
        private static Random random;

        /// <summary>
        /// The positions of the objects in the background.
        /// </summary>
        protected static Vector2 bkgPosition = new Vector2(0);

        /// <summary>
        /// The position of the Foreground. (There can only be two ForeGround objects).
        /// </summary>
        protected static List<Vector2> foregroundPosition = new List<Vector2>() { new Vector2(0), new Vector2(0) };
        /// <summary>
        /// The speeds of the foreground objects.
        /// </summary>
        protected static List<int> foregroundSpeed = new List<int>() { 0, 0 };

        /// <summary>
        /// The amount of time until the foreground objects are resumed to their regular speeds.
        /// </summary>
        protected static int foregroundSpeedDuration = 0;
        #endregion


        #region Properties

        public static Dictionary<string, GameMap> Maps
        {
            get { return mapKeyList; }
            set { mapKeyList = value; }
        }

        public static List<GameItem> GameItems
        {
            get { return _gameItems; }
            set { _gameItems = value; }
        }

        public static List<GameInteractive> GameInteractives { get { return gameInteractives; } }
        #endregion

        #region Map functions

        /// <summary>
        /// Rebinds a spawn point to a map and clears its use count, so it can be reused as if new.
        /// </summary>
        private static void resetSpawnPoint(SpawnPoint point, Map map)
        {
            point.Map = map;
            point.TimesUsed = 0;
        }

        public static SpawnPoint GetSpawnPoint(string assetName)
        {
            // Passes a null map and true to the three-argument overload.
            return GetSpawnPoint(assetName, null, true);
        }

        /// <summary>
        /// Gets the globle list of waypoint to be used for paths
        /// </summary>
        public static List<GameMarker> WayPoints
        {
	        get { return wayPoints; }
        }

        /// <summary>
        /// Gets the list of possible paths for all maps, these are paths that NPCs take as they move
        /// around a map by following the way points. Each MapPath will have a named map associated
        /// wth it, one name per map.
        /// </summary>
        public static Dictionary<string, List<Queue<GameMarker>>> MapPaths
        {
	        get { return mapPaths; }
        }

        /// <summary>
        /// Based on the two way points, a start and an end, finds a path to be
        /// followed from one to the other.
        /// Return: No path is returned if the start point or end point is blocked.
        ///     Some start and ends may not have paths to each other.
        /// </summary>
        /// <param name="endMarker">The end point on the path</param>
        /// <param name="startMarker">The start point on the path</param>
        public static Queue<GameMarker> GetMapPath(GameMarker startMarker, GameMarker endMarker)
        {
            // Delegates to the three-argument overload with 0 as the last argument.
            return GetMapPath(startMarker, endMarker, 0);
        }


        public static List<AssetQualifiedPoint> GetDropPoints(string assetName, GameMap map)
        {
            // Delegates to the three-argument overload with false as the last argument.
            return GetDropPoints(assetName, map, false);
        }      

        public static Random Random { get { return random; } }


        /// <summary>
        /// Subscribe casters to the map change complete delegate.
        /// </summary>

        public static void SubscribeChangeMapComplete(ChangeMapCompleteHandler handler)
        {
            // Handlers stay attached until UnsubscribeChangeMapComplete is called with the same
            // delegate; removing one that was never added has no effect.
            ChangeMapComplete += handler;
        }

        /// <summary>
        /// Unsubscribe casters to the map change complete delegate.
        /// </summary>
        public static void UnsubscribeChangeMapComplete(ChangeMapCompleteHandler handler)
        {
            ChangeMapComplete -= handler;
        }

        /// <summary>
        /// Subscribe casters to the map change begin delegate.
        /// </summary>
        public static void SubscribeChangeMapBegin(ChangeMapBeginHandler handler)
        {
            // Same subscription rule as ChangeMapComplete applies to the begin event.
            ChangeMapBegin += handler;
        }

        /// <summary>
        /// Unsubscribe casters to the map change begin delegate.
        /// </summary>
        public static void UnsubscribeChangeMapBegin(ChangeMapBeginHandler handler)
        {
            ChangeMapBegin -= handler;
        }
        
        #endregion


        public static void Update(GameTime gameTime)
        {
            //Reduce the time it should take for background and foreground animations
            updateBackground(gameTime);
        }

        private static void DrawEffects(GameTime gameTime)
        {
        }




        #region Serialization


        /// <summary>
        /// Resuming reloads graphics, so they must be loadable again after a pause.
        /// </summary>
        public static void Resume()
        {
            LoadGraphics();
        }

        public static void Load(XmlReader xmlReader)
        {
        }
        #endregion
        
    }
}

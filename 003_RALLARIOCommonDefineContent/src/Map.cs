/*
 * Holds one tile map loaded as content: dimensions, tile sizes, six flattened integer layers,
 * spawn points, portals, map paths and drop points, with lookups over them. Each layer array is
 * indexed row-major as Y * MapDimensions.X + X. The source-rectangle methods map a tile value onto
 * a tileset that is TilesPerRow tiles wide. IsBlocked and AdjustInBounds build movement checks
 * from the height and collision layers, and AdjustInBounds falls back to GetSpawnPoint when it
 * finds no free tile. Spawn and drop lookups filter by usage limits and asset-name qualifiers, and
 * random spawn picks use the static seeded Random.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;


namespace RALLARIO.Common.Define.Content
{
    public class Map : ContentObject
    {
        public Map()
        {}
        private List<SpawnPoint> spawnMapPositions = new List<SpawnPoint>();
        private List<Portal> portals = new List<Portal>();
        /// <summary>
        /// mapPaths is protected, so derived classes can read and replace the path list directly.
        /// </summary>
        protected List<MapPath> mapPaths = new List<MapPath>();
        private List<AssetQualifiedPoint> dropPoints = new List<AssetQualifiedPoint>();

        #region Conventional Variables

        #region Set Fields

        /// <summary>
        /// Id is not serialized, so it stays 0 after loading until code assigns it. Clone copies
        /// it.
        /// </summary>
        private int id;
        [ContentSerializerIgnore]
        public int Id {
          get { return id; }
          set { id = value; }
        }

        private string name;
        public string Name {
          get { return name; }
          set { name = value; }
        }
        
        private string title;
        public string Title {
          get { return title; }
          set { title = value; }
        }
        
        private string premise;
        [ContentSerializer(Optional = true)]
        public string Premise {
          get { return premise; }
          set { premise = value; }
        }
        
        private string floor;
        [ContentSerializer(Optional = true)]
        public string Floor {
          get { return floor; }
          set { floor = value; }
        }

        private string section;
        [ContentSerializer(Optional = true)]
        public string Section {
          get { return section; }
          set { section = value; }
        }
        
        private Vector2 mapOffset;
        [ContentSerializer(Optional = true)]
        public Vector2 MapOffset {
          get { return mapOffset; }
          set { mapOffset = value; }
        }
        
        /// <summary>
        /// MapDimensions.X is the row width used in every layer index, and X and Y bound every
        /// position check. Each layer array therefore needs at least X * Y entries.
        /// </summary>
        private Point mapDimensions;
        public Point MapDimensions {
          get { return mapDimensions; }
          set { mapDimensions = value; }
        }

        private Point tileSize;
        public Point TileSize {
          get { return tileSize; }
          set { tileSize = value; }
        }

        private Point gameTileSize;
        public Point GameTileSize {
          get { return gameTileSize; }
          set { gameTileSize = value; }
        }

        private Rectangle homeArea;
        [ContentSerializer(Optional = true)]
        public Rectangle HomeArea {
          get { return homeArea; }
          set { homeArea = value; }
        }

        private Rectangle gameArea;
        [ContentSerializer(Optional = true)]
        public Rectangle GameArea {
          get { return gameArea; }
          set { gameArea = value; }
        }

        /// <summary>
        /// TilesPerRow is excluded from content, so it must be set at run time before any
        /// source-rectangle call. Those methods divide by it, and a value of 0 throws
        /// DivideByZeroException wherever no catch surrounds the division.
        /// </summary>
        private int tilesPerRow;
        [ContentSerializerIgnore]
        public int TilesPerRow {
          get { return tilesPerRow; }
          set { tilesPerRow = value; }
        }
        
        [XmlArray("SpawnMapPositions"), XmlArrayItem("Item", typeof(SpawnPoint))]
        [ContentSerializer(Optional = true)]
        public List<SpawnPoint> SpawnMapPositions {
          get { return spawnMapPositions; }
          set { spawnMapPositions = value; }
        }

        /// <summary>
        /// Filters the spawn points by usage limit and asset qualifiers, then takes either the
        /// first match or a random one. The chosen point counts as used: its TimesUsed goes up by
        /// one. Returns null when nothing qualifies.
        /// </summary>
        public SpawnPoint GetSpawnPoint(string assetName, bool pickFirst)
        {
          SpawnPoint rv = null;
          List<SpawnPoint> validPoints = new List<SpawnPoint>();
          spawnMapPositions.ForEach(item => {
            bool isUsedUp = false;
            if(item.MaxTimesUsed != null)
            {
              // The limit is drawn from MaxTimesUsed on every call, and Pin is invoked afterwards
              // when the range allows it. A point is used up once TimesUsed reaches the limit; for
              // example, with a limit of 2 and TimesUsed of 2 the point is skipped. This step runs
              // for every point, whether or not it later qualifies.
              int maxTimesUsed = item.MaxTimesUsed.GenerateValue(null);
              if(item.MaxTimesUsed.IsPinnable) item.MaxTimesUsed .Pin();
              if(item.TimesUsed >= maxTimesUsed) isUsedUp = true;
            }

            bool isQualified = false;
            if(!isUsedUp)
            { 
              // A point with no qualifiers accepts any asset name, including null.
              if(item.AssetQualifiers == null || item.AssetQualifiers.Count == 0)
                isQualified = true;
              else
              {
                List<AssetQualifier> qualifiers = new List<AssetQualifier>();
                item.AssetQualifiers.ForEach(qualifier => {
                  bool qualify = false;
                  // With a null or empty name, only qualifiers of type None pass. Otherwise
                  // Include passes when Filter contains the name, Exclude passes when it does not,
                  // and None always passes. Matching here is case-sensitive, unlike in
                  // GetDropPoints.
                  if(assetName == null || assetName.Length == 0)
                  { qualify = qualifier.Qualification == AssetQualifier.QualifierType.None; }
                  else
                  {
                    qualify =
                      (qualifier.Qualification == AssetQualifier.QualifierType.Include && qualifier.Filter.Contains(assetName)) ||
                      (qualifier.Qualification == AssetQualifier.QualifierType.Exclude && !qualifier.Filter.Contains(assetName)) ||
                      (qualifier.Qualification == AssetQualifier.QualifierType.None);
                  }
                  if(qualify)qualifiers.Add(qualifier);
                });
                // One passing qualifier is enough to accept the point.
                if(qualifiers != null && qualifiers.Count > 0) 
                  isQualified = true;
              }
            }

            if(isQualified)
              validPoints.Add(item);
          });
          if(validPoints != null && validPoints.Count > 0) {
            if(pickFirst) {
              rv = validPoints[0];
            }
            else {
              // The integer division happens before the conversion to double, so the result is
              // already a whole index in 0..Count-1 and Ceiling leaves it unchanged. For example,
              // with 3 points, Next(0, 3000) returning 2999 gives index 2.
              double doubleResult = (Random.Next(0,validPoints.Count * 1000)) / 1000;
              rv = validPoints[(int) Math.Ceiling(doubleResult)];
            }
          }
          // The increment changes the SpawnPoint object held in the list, so later calls see the
          // new count and move on once a point reaches its limit.
          if(rv != null)
            rv.TimesUsed = rv.TimesUsed + 1;
          return rv;
        }
        /// <summary>
        /// This overload always takes the first qualifying point, so its result is repeatable and
        /// it never draws from the shared Random.
        /// </summary>
        public SpawnPoint GetSpawnPoint(string assetName)
        {
          return GetSpawnPoint(assetName, true);
        }
        /// <summary>
        /// A single generator is shared by all maps and seeded with a constant, so on the same
        /// runtime the sequence of random spawn picks repeats for the same order of calls.
        /// </summary>
        private static System.Random random = new System.Random(100000);
        public static System.Random Random {
          get { return random; }
        }

        private string textureName;
        public string TextureName {
          get { return textureName; }
          set { textureName = value; }
        }

        private Texture2D texture;
        /// <summary>
        /// The texture is not part of serialized content, so it must be assigned separately. Clone
        /// hands the same instance to the copy.
        /// </summary>
        [ContentSerializerIgnore]
        public Texture2D Texture {
          get { return texture; }
          set { texture = value; }
        }

        private string musicCueName;
        public string MusicCueName {
          get { return musicCueName; }
          set { musicCueName = value; }
        }

        #endregion

        #region Layers

        private int[] heightLayer;
        public int[] HeightLayer {
          get { return heightLayer; }
          set { heightLayer = value; }
        }
        /// <summary>
        /// Returns -1 for positions outside MapDimensions instead of throwing. For example, with
        /// 10x5 dimensions, position (3,2) reads index 2*10+3 = 23.
        /// </summary>
        public int GetHeightLayerValue(Point mapPosition)
        {
          if(mapPosition.X < 0 || mapPosition.X >= mapDimensions.X || mapPosition.Y < 0 || mapPosition.Y >= mapDimensions.Y) return -1;
          return heightLayer[mapPosition.Y * mapDimensions.X + mapPosition.X];
        }
        public Rectangle GetHeightLayerSourceRectangle(Point mapPosition)
        {
          if(mapPosition.X < 0 || mapPosition.X >= mapDimensions.X || mapPosition.Y < 0 || mapPosition.Y >= mapDimensions.Y) return Rectangle.Empty;
          int layerValue = GetHeightLayerValue(mapPosition);
          if(layerValue < 0) return Rectangle.Empty;
          // The height value is used directly as the tile index, so 0 maps to the top-left tile.
          // For example, value 10 with TilesPerRow 8 and 32x32 tiles gives column 2, row 1, and
          // rectangle (64, 32, 32, 32).
          return new Rectangle((layerValue % tilesPerRow) * tileSize.X , (layerValue / tilesPerRow) * tileSize.Y , tileSize.X, tileSize.Y);
        }
        
        private int[] baseLayer;
        public int[] BaseLayer {
          get { return baseLayer; }
          set { baseLayer = value; }
        }
        public int GetBaseLayerValue(Point mapPosition)
        {
          // Unlike the height, fringe and object getters, this getter throws
          // ArgumentOutOfRangeException for off-map positions.
          if(mapPosition.X < 0 || mapPosition.X >= mapDimensions.X || mapPosition.Y < 0 || mapPosition.Y >= mapDimensions.Y) throw new ArgumentOutOfRangeException("mapPosition");
          return baseLayer[mapPosition.Y * mapDimensions.X + mapPosition.X];
        }
        public Rectangle GetBaseLayerSourceRectangle(Point mapPosition)
        {
          if(mapPosition.X < 0 || mapPosition.X >= mapDimensions.X || mapPosition.Y < 0 || mapPosition.Y >= mapDimensions.Y) return Rectangle.Empty;
          // Subtracting 1 makes 0 mean no tile: a value of 0 yields Rectangle.Empty, and 11
          // becomes tile index 10.
          int layerValue = GetBaseLayerValue(mapPosition) - 1;
          if(layerValue < 0) return Rectangle.Empty;
          return new Rectangle((layerValue % tilesPerRow) * tileSize.X , (layerValue / tilesPerRow) * tileSize.Y , tileSize.X, tileSize.Y);
        }

        private int[] fringeLayer;
        public int[] FringeLayer {
          get { return fringeLayer; }
          set { fringeLayer = value; }
        }
        public int GetFringeLayerValue(Point mapPosition)
        {
          if(mapPosition.X < 0 || mapPosition.X >= mapDimensions.X || mapPosition.Y < 0 || mapPosition.Y >= mapDimensions.Y) return -1;
          return fringeLayer[mapPosition.Y * mapDimensions.X + mapPosition.X];
        }
        public Rectangle GetFringeLayerSourceRectangle(Point mapPosition)
        {
          if(mapPosition.X < 0 || mapPosition.X >= mapDimensions.X || mapPosition.Y < 0 || mapPosition.Y >= mapDimensions.Y) return Rectangle.Empty;
          // Fringe values follow the same rule as the base layer: 0 draws nothing, and any other
          // value n selects tile n - 1.
          int layerValue = GetFringeLayerValue(mapPosition) - 1;
          if(layerValue < 0) return Rectangle.Empty;
          return new Rectangle((layerValue % tilesPerRow) * tileSize.X , (layerValue / tilesPerRow) * tileSize.Y , tileSize.X, tileSize.Y);
        }
        
        private int[] objectLayer;
        public int[] ObjectLayer {
          get { return objectLayer; }
          set { objectLayer = value; }
        }
        public int GetObjectLayerValue(Point mapPosition)
        {
          if(mapPosition.X < 0 || mapPosition.X >= mapDimensions.X || mapPosition.Y < 0 || mapPosition.Y >= mapDimensions.Y) return -1;
          return objectLayer[mapPosition.Y * mapDimensions.X + mapPosition.X];
        }
        public Rectangle GetObjectLayerSourceRectangle(Point mapPosition)
        {
          if(mapPosition.X < 0 || mapPosition.X >= mapDimensions.X || mapPosition.Y < 0 || mapPosition.Y >= mapDimensions.Y) return Rectangle.Empty;
          // Object values also subtract 1, so an empty cell (0) returns Rectangle.Empty.
          int layerValue = GetObjectLayerValue(mapPosition) - 1;
          if(layerValue < 0) return Rectangle.Empty;
          return new Rectangle((layerValue % tilesPerRow) * tileSize.X , (layerValue / tilesPerRow) * tileSize.Y , tileSize.X, tileSize.Y);
        }

        private int[] collisionLayer;
        public int[] CollisionLayer {
          get { return collisionLayer; }
          set { collisionLayer = value; }
        }
        /// <summary>
        /// Off-map positions report 1, so the map edge acts like a solid tile. A failing lookup,
        /// such as a null or too-short array, is swallowed and reported as 0, which reads as open.
        /// </summary>
        public int GetCollisionLayerValue(Point mapPosition)
        {
          int result = 0;
          if(mapPosition.X < 0 || mapPosition.X >= mapDimensions.X || mapPosition.Y < 0 || mapPosition.Y >= mapDimensions.Y) 
            result = 1;
          else try 
          {
            result = collisionLayer[mapPosition.Y * mapDimensions.X + mapPosition.X];
          } catch(Exception) { }
          return result;
        }
        /// <summary>
        /// Only endPosition is examined. An off-map endPosition counts as blocked; otherwise it is
        /// blocked when its height value is at least height. The loop ends after one pass in either
        /// branch because cnt and cntY stay at 0.
        /// </summary>
        public bool IsBlocked(Point startPosition, Point endPosition, int height)
        {
          bool rv = false;
          if(
            endPosition.X < 0 || endPosition.X >= mapDimensions.X || 
            endPosition.Y < 0 || endPosition.Y >= mapDimensions.Y
          ) rv = true;
          else
          {
            bool check = true;
            int cnt = 0;
            int cntY = 0;
            while(!rv && check != false)
            {
              Point point = new Point(endPosition.X + cnt,endPosition.Y + cntY);
              int val = GetHeightLayerValue(point);
              if(val >= height) rv = true;
              else check = false;
            }
          }
          return rv;
        }
        /// <summary>
        /// Blocked when the position is off-map or its height value is at least height. For
        /// example, a tile of height 3 blocks height 3 but not height 4.
        /// </summary>
        public bool IsBlocked(Point mapPosition, int height)
        {
          bool rv = false;
          if(mapPosition.X < 0 || mapPosition.X >= mapDimensions.X || mapPosition.Y < 0 || mapPosition.Y >= mapDimensions.Y) 
            return true;
          int val = GetHeightLayerValue(mapPosition);
          if(val >= height) rv = true;
          return rv;
        }
        /// <summary>
        /// Uses only the collision layer: any nonzero value blocks. Off-map positions are rejected
        /// before the lookup.
        /// </summary>
        public bool IsBlocked(Point mapPosition)
        {
          if(mapPosition.X < 0 || mapPosition.X >= mapDimensions.X || mapPosition.Y < 0 || mapPosition.Y >= mapDimensions.Y) 
            return true;
          int value = GetCollisionLayerValue(mapPosition);
          return !(value == 0);
        }
        /// <summary>
        /// Reports every move as blocked, whatever the vector's components are.
        /// </summary>
        public bool IsBlocked(Vector4 move)
        {return true;}
        /// <summary>
        /// Searches for a position that IsBlocked(Point) accepts, starting with mapPosition itself.
        /// Each pass walks the eight offsets in order, testing the current point before each step.
        /// Because the offsets sum to zero, pass n traces a closed loop back to the start with
        /// steps scaled by n. For example, from (5,5), pass 1 tests (5,5), (5,6), (6,7), (7,7),
        /// (8,6), (8,5), (7,4) and (6,4). After 10 passes without a free point, it falls back to a
        /// spawn point.
        /// </summary>
        public Point AdjustInBounds(Point mapPosition)
        {
          Point[] shiftCoordinates = new Point[]{
            new Point(0,1),new Point(1,1),new Point(1,0),new Point(1,-1),
            new Point(0,-1),new Point(-1,-1),new Point(-1,0),new Point(-1,1)
          };
          Point pointOn = mapPosition;
          int zoom = 0;
          bool outOfBounds = true;
          while(outOfBounds && zoom < 10)
          {
            zoom++;
            for(int cnt = 0;cnt < shiftCoordinates.Length;cnt++)
            {
              if(!IsBlocked(pointOn)) 
              {
                outOfBounds = false;
                break;
              }
              pointOn = new Point(pointOn.X + (shiftCoordinates[cnt].X * zoom),pointOn.Y + (shiftCoordinates[cnt].Y * zoom));
            }
          }
          if(outOfBounds)
          {
            // The fallback is the first spawn point that qualifies for an empty asset name. Going
            // through GetSpawnPoint also increments that point's TimesUsed. If no spawn point
            // qualifies, the start position comes back unchanged.
            SpawnPoint randomSpawn = GetSpawnPoint(null);
            if(randomSpawn != null) pointOn = randomSpawn.Position;
          }
          return pointOn;
        }

        private int[] nonInteractiveLayer;
        public int[] NonInteractiveLayer {
          get { return nonInteractiveLayer; }
          set { nonInteractiveLayer = value; }
        }
        /// <summary>
        /// Throws for off-map positions, but a failing array access, such as a null layer, returns
        /// 0.
        /// </summary>
        public int GetNonInteractiveLayerValue(Point mapPosition)
        {
          if(mapPosition.X < 0 || mapPosition.X >= mapDimensions.X || mapPosition.Y < 0 || mapPosition.Y >= mapDimensions.Y) 
            throw new ArgumentOutOfRangeException("mapPosition");
          int result = 0;
          try 
          {
            result = nonInteractiveLayer[mapPosition.Y * mapDimensions.X + mapPosition.X];
          } catch(Exception) { }
          return result;
        }
        public Rectangle GetNonInteractiveLayerSourceRectangle(Point mapPosition)
        {
          Rectangle rv = Rectangle.Empty;
          if(mapPosition.X < 0 || mapPosition.X >= mapDimensions.X || mapPosition.Y < 0 || mapPosition.Y >= mapDimensions.Y)
          {return Rectangle.Empty;}
          try
          {
            int layerValue = GetNonInteractiveLayerValue(mapPosition);
            // Here the stored value is used without subtracting 1, and only values above 0 produce
            // a rectangle. The catch turns any exception, including a division by a zero
            // TilesPerRow, into Rectangle.Empty.
            if(layerValue > 0) rv = new Rectangle((layerValue % tilesPerRow) * tileSize.X , (layerValue / tilesPerRow) * tileSize.Y , tileSize.X, tileSize.Y);
          }
          catch(Exception) {}
          return rv;
        }
        #endregion

        #region Portals
        
        public List<Portal> Portals {
          get { return portals; }
          set { portals = value; }
        }

        [ContentSerializer(Optional = true)]
        public List<MapPath> MapPaths
        {
          get { return mapPaths; }
          set { mapPaths = value;}
        }
        /// <summary>
        /// Compares map names case-insensitively through ToUpper. When several paths match, the
        /// last one in the list wins, and null comes back when none match. A null path list is
        /// first replaced by an empty one.
        /// </summary>
        public MapPath GetMapPath(Map map)
        {
          MapPath path = null;
          if(mapPaths == null) mapPaths = new List<MapPath>();
          mapPaths.ForEach(mapPath => {
            if(mapPath.MapName.ToUpper().Equals(map.Name.ToUpper())) path = mapPath;
          });
          return path;
        }
        /// <summary>
        /// Names must match exactly, including case. When several portals share a name, the last
        /// one in the list is returned.
        /// </summary>
        public Portal FindPortal(string name)
        {
          Portal rv = null;
          if (string.IsNullOrEmpty(name))
          {
              throw new ArgumentNullException("name");
          }
          portals.ForEach(item => {
            if(item.Name == name)
              rv = item;
          });
          return rv;
        }
        #endregion

        [ContentSerializer(Optional = true)]
        [XmlArray("DropPoints"), XmlArrayItem("Item", typeof(AssetQualifiedPoint))]
        public List<AssetQualifiedPoint> DropPoints
        {
          get { return dropPoints; }
          set { dropPoints = value; }
        }
        /// <summary>
        /// Returns every drop point that is available and qualifies for assetName, without marking
        /// any as used. Updating TimesUsed and InUse is left to the caller.
        /// </summary>
        public List<AssetQualifiedPoint> GetDropPoints(string assetName, bool excludeInUse){
          List<AssetQualifiedPoint> validPoints = new List<AssetQualifiedPoint>();
          dropPoints.ForEach(item => {
            bool okToAdd = true;
            bool isQualified = false;
            // With excludeInUse set, an in-use point is dropped before its usage limit is
            // evaluated.
            if(excludeInUse && item.InUse)
              { okToAdd = false; }
            else if(item.MaxTimesUsed != null)
            {
              // A point is excluded only when the drawn limit is below TimesUsed, so with a limit
              // of 2 a point whose TimesUsed is 2 is still returned. Pin is skipped when the range
              // already reports IsPinned.
              if(item.MaxTimesUsed.GenerateValue(null) < item.TimesUsed)
                { okToAdd = false; }
              if(item.MaxTimesUsed.IsPinnable && !item.MaxTimesUsed.IsPinned)
              { item.MaxTimesUsed.Pin(); }
            }
            if(okToAdd)
            {
              if(item.AssetQualifiers == null || item.AssetQualifiers.Count == 0)
                isQualified = true;
              else
              {
                List<AssetQualifier> qualifiers = new List<AssetQualifier>();
                item.AssetQualifiers.ForEach(qualifier => {
                  bool qualify = false;
                  if(assetName == null || assetName.Length == 0)
                  { qualify = qualifier.Qualification == AssetQualifier.QualifierType.None; }
                  else
                  {
                    // Both sides are upper-cased, so matching ignores case. The lambda reassigns
                    // the captured assetName, so the upper-case value carries over to the
                    // remaining qualifiers and points.
                    string qualifierName = qualifier.Filter.ToUpper();
                    assetName = assetName.ToUpper();
                    qualify =
                      (qualifier.Qualification == AssetQualifier.QualifierType.Include && qualifierName.Contains(assetName.ToUpper())) ||
                      (qualifier.Qualification == AssetQualifier.QualifierType.Exclude && !qualifierName.Contains(assetName)) ||
                      (qualifier.Qualification == AssetQualifier.QualifierType.None);
                  }
                  if(qualify)qualifiers.Add(qualifier);
                });
                if(qualifiers != null && qualifiers.Count > 0) 
                  isQualified = true;
              }
            }
            if(isQualified)
              validPoints.Add(item);
          });
          return validPoints;
        }
        /// <summary>
        /// Returns the first qualifying point that is not in use, or null. Like GetDropPoints, it
        /// does not mark the point as used.
        /// </summary>
        public AssetQualifiedPoint GetDropPoint(string assetName)
        {
          AssetQualifiedPoint rv = null;
          List<AssetQualifiedPoint> points = GetDropPoints(assetName,true);
          if(points != null && points.Count > 0)
          { rv = points[0]; }
          return rv;
        }
        #region Copying
        /// <summary>
        /// The layer arrays are copied, so editing a clone's tiles leaves the original alone. The
        /// portal, path, drop-point and spawn-point lists are new lists that hold the same objects,
        /// so counters such as TimesUsed are shared, and so is the texture. All six layer arrays
        /// and the four lists must be set, because Clone and AddRange are called on them directly.
        /// </summary>
        public object Clone()
        {
          Map clone = new Map();
          clone.id = this.Id;
          clone.premise = this.Premise;
          clone.floor = this.Floor;
          clone.section = this.Section;
          clone.AssetName = this.AssetName;
          clone.heightLayer = this.HeightLayer.Clone() as int[];
          clone.baseLayer = this.BaseLayer.Clone() as int[];
          clone.collisionLayer = this.CollisionLayer.Clone() as int[];
          clone.nonInteractiveLayer = this.NonInteractiveLayer.Clone() as int[];
          clone.fringeLayer = this.FringeLayer.Clone() as int[];
          clone.mapDimensions = this.MapDimensions;
          clone.musicCueName = this.MusicCueName;
          clone.name = this.Name;
          clone.title = this.Title;
          clone.objectLayer = this.ObjectLayer.Clone() as int[];
          clone.portals.AddRange(this.Portals);
          clone.mapPaths.AddRange(this.MapPaths);
          clone.dropPoints.AddRange(this.DropPoints);
          clone.mapOffset = new Vector2(this.mapOffset.X, this.mapOffset.Y);
          clone.gameArea = new Rectangle(this.GameArea.X, this.GameArea.Y, this.GameArea.Width, this.GameArea.Height);
          clone.gameTileSize = new Point(this.GameTileSize.X, this.GameTileSize.Y);
          clone.homeArea = this.HomeArea;
          clone.spawnMapPositions.AddRange(this.SpawnMapPositions);
          clone.texture = this.Texture;
          clone.textureName = this.TextureName;
          clone.tileSize = this.TileSize;
          clone.tilesPerRow = this.tilesPerRow;
          return clone;
        }
        #endregion
        #endregion
        #region Custom Variables

        #endregion
        #region Custom Functions

        #endregion
        #region Extra Functions
        #endregion
    }
}

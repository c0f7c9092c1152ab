/*
 * Part of a game map. It holds an id set through SetId, the game-tile dimensions, an orientation
 * that starts as None and the list of items on the map. It also exposes the map data and the
 * scaled tile sizes.
 */
using System;
using System.Collections.Generic;

using System.Xml;

using RALLARIO.Common.Define.Content;
using CALNELIA.Characters;
using CALNELIA.Common;
using CALNELIA.Items;
using CALNELIA.Managers;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

namespace CALNELIA.World
{
    public partial class GameMap
    {
        #region private Fields
        int _id;
                
        protected Vector2 _gameTileDimensions;
        MapOrientation _orientation = MapOrientation.None;
        #endregion
        #region General Fields
        protected List<GameItem> _gameItems;
        #endregion
        #region Properties
        public int Id { get { return _id; } }
        /// <summary>
        /// Id has no setter, so this method is the only way shown to change it.
        /// </summary>
        public void SetId(int id)
        {
            _id = id;
        }

        public Vector2 GameTileDimensions { get { return _gameTileDimensions; } }
        public Map MapData { get { return _mapData; } }
        public MapOrientation Orientation { get { return _orientation; } }

        public Point ScaledTileSize { get { return _scaledtileSize; } set { _scaledtileSize = value; } }
        public Point ScaledGameTileSize { get { return _scaledGameTileSize; } set { _scaledGameTileSize = value; } }
        /// <summary>
        /// The setter replaces the whole list reference instead of copying its items.
        /// </summary>
        public List<GameItem> GameItems { get { return _gameItems; } set { _gameItems = value; } }


        #endregion
        #region Enum Values

        /// <summary>
        /// The values are written out, so casting to or from int always gives 0, 1 and 2.
        /// </summary>
        public enum MapOrientation
        {
            None = 0,
            Horizontal = 1,
            Vertical = 2,
        }
        #endregion
        
        #region Serialization
        public void Resume()
        {
        }
        public void Save(XmlWriter xmlWriter)
        {
        }
        public void Load(XmlReader xmlReader)
        {
        }
        #endregion
    }
}

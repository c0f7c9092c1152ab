using System.IO;
using System.Xml;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using RALLARIO.Common.Define.Content;
using MK.Common;
using MK.Managers;
using MK.World;
using MK.Characters;
using MK.Storage;
using MK.Views;


namespace MK.Items
{
    /// <summary>
    /// Wind can glide or just appear and disappear to indicate it's state; Wind is a spirit, has Hp value that supports disperse
    /// </summary>
    public class Wind : GameItem
    {
        #region Initialization

        /// <summary>
        /// Game item constructor; assumes new map with no items defined
        /// </summary>
        public Wind()
        {
            _glideSpeed = 5;
            _originalGameTile = Point.Zero;
            _glideToPosition = Vector2.Zero;
        }

        /// <summary>
        /// New game item; using passed in base item for content information
        /// </summary>
        public Wind(BaseItem baseItem)
            : base(baseItem)
        {
            _glideSpeed = 5;
            movePositionThreshold = _MOVE_TIME;
            _originalGameTile = Point.Zero;
            _glideToPosition = Vector2.Zero;
        }

        protected int _glideSpeed;
        protected Vector2 _glideToPosition;
        protected bool _isRestarting;

        /// <summary>
        /// IsRestarting
        /// </summary>
        public bool IsRestarting
        {
            get { return _isRestarting; }
        }
        #endregion

        #region Update and Draw

        protected bool _isDropped;
        protected bool _isCaptured;
        protected bool _autoCapture;

        protected static string COUNTER_NAME_RESTART_WAIT = "RESTART_WAIT";
        static string COUNTER_NAME_CAPTURE_WAIT = "CAPTURE_WAIT";
        protected static string COUNTER_NAME_MOVE_WAIT = "MOVE_WAIT";
        protected int movePositionThreshold;

        /// <summary>
        /// Milliseconds between two of the wind's glide steps.
        /// </summary>
        private const int _MOVE_TIME = 50;

        public bool IsCaptured
        {
            get { return _isCaptured; }
        }

        public bool IsDropped
        {
            get { return _isDropped; }
        }

        /// <summary>
        /// The wind glides toward the position, _glideSpeed pixels a step.
        /// </summary>
        public void StartGlide(GameTime gameTime, Vector2 position)
        {
            _isGliding = true;
            _glideToPosition = position;
            _counters.Start(COUNTER_NAME_MOVE_WAIT, gameTime, movePositionThreshold);
        }

        /// <summary>
        /// A step of the glide while the wind is not captured; wind that got where it glides to
        /// has flown by and is done.
        /// </summary>
        public override void handleMoveWaitStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
            if (!_isGliding || _isCaptured)
                return;
            Vector2 toGo = _glideToPosition - _position;
            if (toGo.Length() <= _glideSpeed)
            {
                _position = _glideToPosition;
                _isGliding = false;
                _canTerm = true;
                return;
            }
            _position += Vector2.Normalize(toGo) * _glideSpeed;
            Point tileSize = TileManager.Map.ScaledGameTileSize;
            _gameTile = TileManager.GetGameTile(_position + new Vector2(tileSize.X / 2, tileSize.Y / 2));
            _counters.Start(COUNTER_NAME_MOVE_WAIT, gameModificationArgs.Value, movePositionThreshold);
        }

        /// <summary>
        /// The captured wind dropped on a tile, a wind mill's, where it turns the mill while its
        /// Durability lasts.
        /// </summary>
        public void Drop(GameTime gameTime, Point gameTile)
        {
            _isCaptured = false;
            _isGliding = false;
            _isDropped = true;
            SetGameTile(gameTile);
            SetPosition(TileManager.GetPosition(gameTile));
        }

        /// <summary>
        /// Use the wind aka "Capture" wind in Game world as user grabs
        /// </summary>
        /// <param name="gameTime"></param>
        public void Capture(GameTime gameTime)
        {
            // The captured flag is set even when there is no using sprite; the animation switch
            // happens only if that sprite exists.
            _isCaptured = true;
            if (usingSprite != null)
            {
                drawSprite = usingSprite;
                // Play animation
                drawSprite.PlayAnimation("UseNormal");
            }
        }

        /// <summary>
        /// Fields are read in exactly the order Save writes them; adding or reordering a field
        /// breaks existing save files.
        /// </summary>
        public override void Load(BinaryReader reader)
        {
            base.Load(reader);
            _isRestarting = reader.ReadBoolean();
            _isGliding = reader.ReadBoolean();
            _isDropped = reader.ReadBoolean();
            _isCaptured = reader.ReadBoolean();
            _autoCapture = reader.ReadBoolean();
            _glideToPosition = Vector2State.Load(reader);
            _originalGameTile = PointState.Load(reader);
        }

        public override void Save(BinaryWriter writer)
        {
            base.Save(writer);
            writer.Write(_isRestarting);
            writer.Write(_isGliding);
            writer.Write(_isDropped);
            writer.Write(_isCaptured);
            writer.Write(_autoCapture);
            Vector2State.Save(_glideToPosition, writer);
            PointState.Save(_originalGameTile, writer);
        }

        /// <summary>
        /// The XML form stores only the base item state, so the glide, capture and drop flags are
        /// lost in an XML round trip.
        /// </summary>
        public override void Save(XmlWriter xmlWriter)
        {
            base.Save(xmlWriter);
        }

        public override void Load(XmlReader xmlReader)
        {
            base.Load(xmlReader);
        }
        #endregion
    }
}

#define DEBUG
using CALNELIA.Common;
using CALNELIA.Managers;
using Microsoft.Xna.Framework;
using RALLARIO.Common.Define.Content;

namespace CALNELIA.Items
{
    public partial class Explosion : Persistable
    {
        /// <summary>
        /// NONE is the default for explosionType when no type is given.
        /// </summary>
        public enum ExplosionTypeOptions
        {
            NONE,
            SURROUND,
            CARPET,


        }

        #region Fields

        protected ExplosionTypeOptions explosionType = ExplosionTypeOptions.NONE;
        /// <summary>
        /// Unique id for this explosion
        /// </summary>
        protected int _id;

        /// <summary>
        /// Determines if the explosion has exploded
        /// </summary>
        bool hasExploded;

        /// <summary>
        /// Determines if the impact sound has been played
        /// </summary>
        bool hasSoundedImpact;

        /// <summary>
        /// determines if all of the explosion points have been completed
        /// </summary>
        bool isComplete = false;
        #endregion

        #region Variables
        /// <summary>
        /// Holds the index of the explosion point the explosion point is currently using
        /// </summary>
        protected int currentExplodeIndex;


        #endregion

        /// <summary>
        /// EventHandler for the <see cref="Explosion"/> Exploded event.
        /// </summary>
        /// <param name="sender">The source of the event</param>
        /// <param name="e">Additional information for the event</param>
        public event System.EventHandler<System.EventArgs> Exploded;

        #region Properties
        public int LauncherId;
        
        /// <summary>
        /// Setting and getting Id
        /// </summary>
        public int Id
        {
            get { return _id; }
        }



        /// <summary>
        /// Gets a value indicating if the explosion has exploded or not
        /// </summary>
        public bool HasExploded
        {
            get { return hasExploded; }
        }


        /// <summary>
        /// determines if all of the explosion points have been completed and are finished exploding
        /// </summary>
        public bool IsComplete
        {
            get { return isComplete; }
        }


        public System.Collections.Generic.List<ExplosionPoint> ExplodePoints
        {
            get { return explodePoints; }
        
        }
        #endregion

        #region Constructor
        /// <summary>
        /// Default constructor
        /// </summary>
        public Explosion()
        {
            this.gameTilePoint = Point.Zero;
            // The second constructor chains to this one, so every explosion takes exactly one new
            // session id.
            _id = SessionManager.GetNextId();
        }

        /// <summary>
        /// Constructs an explosion of the given type at the given tile.
        /// </summary>
        /// <param name="gameTilePoint"></param>
        public Explosion (BaseItem item, Point gameTilePoint, ExplosionTypeOptions explosionType) : this()
        {
            this.itemContent = item;
            this.gameTilePoint = gameTilePoint;
            // The sprite is cloned so each explosion animates on its own copy rather than the
            // item's shared sprite. The cast throws InvalidCastException if the clone is not an
            // AnimatingSpriteContent.
            this.sprite = (AnimatingSpriteContent)item.UsingSprite.Clone();
            this.explosionType = explosionType;

        }

        #endregion

        #region Initialization

        /// <summary>
        /// Initializes the explosion from its item, tile and type.
        /// </summary>
        public void Init()
        {
            // Re-runs initialization from the stored fields. This overload works only after
            // itemContent has been set.
            Init(itemContent, gameTilePoint, explosionType);
        }


        #region Graphics and Audio code

        /// <summary>
        /// Initializes the explosion for graphical content after being loaded from xml.
        /// </summary>
        public void InitGraphics()
        {

        }

        /// <summary>
        /// Releases the explosion's audio cues.
        /// </summary>
        public void TermAudio()
        {
            // Each cue is disposed and nulled, so calling TermAudio again does nothing.
            if (projectileCue != null)
            {
                projectileCue.Dispose();
                projectileCue = null;
            }
            if (impactCue != null)
            {
                impactCue.Dispose();
                impactCue = null;
            }


        }

        public void TermGraphics()
        { }

        #endregion

        #endregion
        protected bool _isTargetingTowers;
        public bool IsTargetingTowers
        {
            get { return _isTargetingTowers; }
            set { _isTargetingTowers = value; }
        }
        /// <summary>
        /// Starts the explosion by resetting its completion state.
        /// </summary>
        public void Start()
        {
            
            // Only the completion state is reset. hasExploded and currentExplodeIndex keep their
            // values.
            isComplete = false;
           
        }


        private int[] targetsToLoad = null;

        #region State Code

        public void Resume()
        {
        }
        #endregion

        #region Misc Code

            /// <summary>
        /// Saves the explosion for later use.
        /// </summary>
        /// <param name="xmlWriter">The writer to use to save the explosion.</param>
        public void Save(System.Xml.XmlWriter xmlWriter)
        {



        }

        /// <summary>
        /// Loads the explosion.
        /// </summary>
        /// <param name="xmlReader">The reader to use to load the explosion.</param>
        public void Load(System.Xml.XmlReader xmlReader)
        {
        }

        #endregion
    }
}

using System;

using CALNELIA.Common;
using CALNELIA.Characters;
using CALNELIA.Managers;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Audio;

using RALLARIO.Common.Define.Content;

using System.Xml;
using CALNELIA.World;


namespace CALNELIA.Items
{
    public partial class Projectile : Persistable, IPoolable
    {
        /// <summary>
        /// Public field; holds an int id for the launcher.
        /// </summary>
        public int LauncherId;


        #region Variables

        /// <summary>
        /// Unique sequential ID
        /// </summary>
        protected int _id;

        /// <summary>
        /// True if the disc is currently flying.
        /// </summary>
        bool isMoving = false;
        
        /// <summary>
        /// True when the disc has made physical contact with its target.
        /// </summary>
        bool hasHitTarget = false;

        /// <summary>
        /// True when the disc has completed targetting and is displaying its impact animation.
        /// </summary>
        bool hasImpacted = false;

        /// <summary>
        /// True when the disc has fulfilled its purpose.
        /// </summary>
        bool hasSoundedImpact = false;

        /// <summary>
        /// True as soon as the ThrowAniamtion has completed.  No more updates of the
        /// disc will occur once it has reached this state.
        /// </summary>
        bool isComplete = false;

        /// <summary>
        /// The direction the disc is heading.
        /// </summary>
        Direction _movementDirection = Direction.North;

        /// <summary>
        /// The maximum range of the disc, after which it will be removed
        /// from the screen without attempting to target anything.
        /// </summary>
        int maximumRange = 1;

        /// <summary>
        /// Defaults to 9.81 and velocityFactor to 1; they are used elsewhere in the flight
        /// calculation.
        /// </summary>
        float gravity = 9.81f;
        int velocityFactor = 1;
        Vector2 initialVelocity = Vector2.Zero;
        Vector2 initialPosition = Vector2.Zero;
        Vector2 currentPosition = Vector2.Zero;
        float projectedAngleRadians;
        float projectedAngle;
        protected int effectiveTargetAffect;
        protected Object target;
        protected Vector2 projectedTargetPosition = Vector2.Zero;
        protected Vector2 _transportPosition = Vector2.Zero;
        protected Vector2 _transportOffset = Vector2.Zero;

        #endregion
        #region helper methods

        #region iPoolable
        /// <summary>
        /// IPoolable members: the pool may reassign the id given by the constructor.
        /// </summary>
        public void SetID(int id)
        {
            _id = id;
        }

        public int GetID()
        {
            return _id;
        }

        /// <summary>
        /// Releasing to the pool tears down graphics and audio, so Init must run again before
        /// reuse.
        /// </summary>
        public void Free()
        {
            Term();
        }
        #endregion


        /// <summary>
        /// Sets the source offset for the drawsprite object.  Generally not to be used by the app because the source rect should be determined by the player performing a gesture.
        /// </summary>
        public void SetSourceOffset(Vector2 offset)
        {
            // Does nothing while no draw sprite exists.
            if (drawSprite != null)
                drawSprite.SourceOffset = offset;
        }

        /// <summary>
        /// Sets the source offset for the impactSprite object.  Generally not to be used by the app because the source rect should be determined by the player performing a gesture.
        /// </summary>
        public void SetImpactSourceOffset(Vector2 offset)
        {
            if (impactSprite != null)
                impactSprite.SourceOffset = offset;
        }

        /// <summary>
        /// Gets the loaded item content in the frame content.
        /// </summary>
        public BaseItem ItemContent { get { return itemContent; } }

        /// <summary>
        /// Sets the loaded item content in the frame content.
        /// </summary>
        public void SetItemContent(BaseItem item)
        {
            itemContent = item;
        }


        #endregion

        #region Properties

        public Projectile()
            : base()
        {
            // Each new projectile takes a fresh id from SessionManager on every construction.
            totalTimeOfFlight = TimeSpan.Zero;
            projectedTargetPosition = Vector2.Zero;
            impactBound = Rectangle.Empty;
            _id = SessionManager.GetNextId();
        }
        /// <summary>
        /// Runs the parameterless constructor first, so the id is taken before the content is
        /// stored.
        /// </summary>
        public Projectile(BaseItem item)
            : this()
        {
            itemContent = item;
        }

        public int Id
        {
            get { return _id; }
        }
        /// <summary>
        /// True if the disc is currently flying.
        /// </summary>
        public bool IsMoving { get { return isMoving; } }

        /// <summary>
        /// True when the disc has made physical contact with its target.
        /// </summary>
        public bool HasHitTarget { get { return hasHitTarget; } }
        /// <summary>
        /// True when the disc has completed targetting and is displaying its impact animation.
        /// </summary>
        public bool HasImpacted { get { return hasImpacted; } }

        /// <summary>
        /// True as soon as the ThrowAniamtion has completed.  No more updates of the
        /// disc will occur once it has reached this state.
        /// </summary>
        public bool IsComplete { get { return isComplete; } }

        /// <summary>
        /// The direction the disc is heading.
        /// </summary>
        public Direction MovementDirection { get { return _movementDirection; } }

        /// <summary>
        /// The maximum range of the disc, after which it will be removed
        /// from the screen without attempting to target anything.
        /// </summary>
        public int MaximumRange { get { return maximumRange; } }

        /// <summary>
        /// The acceleration due to gravity.
        /// </summary>
        public float Gravity { get { return gravity; } }

        public Vector2 InitialVelocity { get { return initialVelocity; } }
        public Vector2 InitialPosition { get { return initialPosition; } }
        public Point InitialGameTile{ get { return initialGameTile; } }
        
        
        public Vector2 CurrentPosition { get { return currentPosition; } }
        
        public float ProjectedAngle { get { return projectedAngle; } }
        public virtual Object Target { get { return target; } }
        

        #endregion
        #region Construction and Initialization
        /// <summary>
        /// Resets the completion and impact flags, target and start tile for reuse, then reloads
        /// graphics and audio. isMoving, hasHitTarget and hasSoundedImpact are not reset here.
        /// </summary>
        public void Init()
        {
            isComplete = false;
            hasImpacted = false;
            target = null;
            initialGameTile = Point.Zero;
            InitGraphics();
            InitAudio();
        }
        public void Term()
        {
            TermGraphics();
            TermAudio();
        }

        public void TermAudio()
        {
            // Each cue is disposed and nulled, so calling TermAudio twice does nothing more.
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
        public void  TermGraphics()
        {
            // Textures are detached and sprites nulled, so repeated calls are harmless.
            if (idleSprite != null)
            {
                idleSprite.Texture = null;
                idleSprite = null;
            }
            if (usingSprite != null)
            {
                usingSprite.Texture = null;
                usingSprite = null;
            }
            if (destroySprite != null)
            {
                destroySprite.Texture = null;
                destroySprite = null;
            }
        }
        
        #endregion

        #region Action methods
        
        public virtual void Pause(GameTime gameTime)
        {
        }
        
        public virtual void Continue(GameTime gameTime)
        {
        }

        public bool IsTargetingTowers
        {
            get { return _isTargetingTowers; }
            set { _isTargetingTowers = value; }
        }
        protected Boolean _isTargetingTowers = false;


        #endregion
        #region Serialization

        /// <summary>
        /// Only a GameCharacter can be set here, though Target is typed as Object.
        /// </summary>
        public void SetTarget(GameCharacter target)
        {
            this.target = target;
        }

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

/*
 * Part of a map marker: per-instance id, a random source, a centre-of-mass offset, the map, speed
 * modifier, orientation and wander direction, with two value types for movement and relative
 * position.
 */
using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MK.Managers;
using RALLARIO.Common.Define.Content;

namespace MK.World
{
    public partial class GameMarker
    {
        public struct MovementInfo
        {
            public float Speed;
            public Vector2 Velocity;
            public Vector2 Direction;
            public float DistanceCovered;
            public float DistanceToCover;
        }

        /// <summary>
        /// Distance and height each come as a whole ordinal and as a float.
        /// </summary>
        public struct RelativePosition
        {
            public Vector2 Direction;
            public Direction FaceDirection;

            public int OrdinalDistance;
            public int OrdinalHeight;
            public float Distance;
            public float Height;
        }

        #region Fields and Properties

        private int _id;

        private Random random = new Random();

        protected Vector2 _centerMassOffset;


        private GameMap _map;
        public float SpeedModifier;
        public float Orientation;

        public Vector2 WanderDirection;
        bool _isMoving;

        public int Id
        {
            get { return _id; }
            
        }

        /// <summary>
        /// Virtual so a subtype can react when the offset changes.
        /// </summary>
        public virtual void SetCenterMassOffset(Vector2 offset)
        {
            _centerMassOffset = offset;
        }

        public bool IsMoving
        {
            // True only when the moving flag is set and CurrentSpeed is above zero, so a marker
            // flagged as moving at speed 0 reports false.
            get { return _isMoving && CurrentSpeed > 0; }
        }

        /// <summary>
        /// Get-only auto property, so only a constructor can set it.
        /// </summary>
        public bool IsVisible { get; }


        #endregion Fields and Properties

        #region Update and Draw

        /// <summary>
        /// Called when the game should draw itself.
        /// </summary>
        /// <param name="gameTime">Provides a snapshot of timing values.</param>
        public void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
        }




        #endregion Update and Draw

    
    
    }
}

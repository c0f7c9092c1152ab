using System;
using Microsoft.Xna.Framework;

namespace MK.World
{
    public partial class GameMarker
    {
        protected Vector2 _position;
        protected MovementInfo _movement;

        public GameMarker()
        {
            SpeedModifier = 1f;
        }

        public GameMarker(Vector2 position)
            : this()
        {
            _position = position;
        }

        public void SetId(int id)
        {
            _id = id;
        }

        /// <summary>
        /// The marker's place in map space, in pixels.
        /// </summary>
        public Vector2 Position
        {
            get { return _position; }
        }

        public void SetPosition(Vector2 position)
        {
            _position = position;
        }

        public MovementInfo Movement
        {
            get { return _movement; }
        }

        /// <summary>
        /// Base speed in pixels a second; SpeedModifier scales it.
        /// </summary>
        public void SetSpeed(float speed)
        {
            _movement.Speed = speed;
        }

        /// <summary>
        /// Pixels a second: the movement's speed scaled by SpeedModifier.
        /// </summary>
        public int CurrentSpeed
        {
            get { return (int)(_movement.Speed * SpeedModifier); }
        }

        /// <summary>
        /// Moves the marker at CurrentSpeed toward the destination for the time of this frame,
        /// stopping on it. Returns true once the marker stands on the destination.
        /// </summary>
        protected bool MoveToward(GameTime gameTime, Vector2 destination)
        {
            Vector2 offset = destination - _position;
            float distance = offset.Length();
            float step = CurrentSpeed * (float)gameTime.ElapsedGameTime.TotalSeconds;

            _movement.DistanceToCover = distance;
            if (distance <= step)
            {
                _position = destination;
                _movement.DistanceCovered += distance;
                _movement.Velocity = Vector2.Zero;
                _isMoving = false;
                return true;
            }

            _movement.Direction = offset / distance;
            _movement.Velocity = _movement.Direction * CurrentSpeed;
            _position += _movement.Direction * step;
            _movement.DistanceCovered += step;
            _isMoving = step > 0;
            return false;
        }
    }
}

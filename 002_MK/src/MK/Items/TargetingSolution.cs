/*
 * Holds the figures of one shot: what is aimed at, a marker, the distance, the launch angle in
 * radians, the initial velocity and position, the maximum range, gravity, a movement direction and
 * two portals. Values go in through Set methods and come out through properties exactly as given;
 * nothing is checked or derived here.
 */
using Microsoft.Xna.Framework;
using MK.Characters;
using MK.Managers;
using MK.World;
using RALLARIO.Common.Define.Content;

namespace MK.Items
{
    public class TargetingSolution
    {
        /// <summary>
        /// Typed object so it can hold either a character or an item; a reader must test which
        /// before using it.
        /// </summary>
        protected object _target;
        protected GameMarker _marker;
        protected float _targetDistance;
        protected float _projectedAngleRadians;
        protected Vector2 _initialVelocity;
        protected Vector2 _initialPosition;
        /// <summary>
        /// Whole units, while distance and gravity are floats.
        /// </summary>
        protected int _maximumRange;
        protected float _gravity;
        protected Direction _movementDirection;
        protected PortalItem _portal;
        /// <summary>
        /// Second portal stored beside the first; nothing here links the two.
        /// </summary>
        protected PortalItem _companionPortal;
        

        public object Target
        {
            get { return _target; }
        }

        /// <summary>
        /// Each overload stores its argument as the target; the property hands it back as object.
        /// </summary>
        public void SetTarget(GameCharacter target)
        {
            _target = target;
        }

        public void SetTarget(GameItem target)
        {
            _target = target;
        }


        public GameMarker Marker
        {
            get { return _marker; }
        }

        public float TargetDistance
        {
            get { return _targetDistance; }
        }

        /// <summary>
        /// Stored as given, with no check against MaximumRange.
        /// </summary>
        public void SetTargetDistance(float targetDistance)
        {
            _targetDistance = targetDistance;
        }

        public float ProjectedAngleRadians
        {
            get { return _projectedAngleRadians; }
        }

        public void SetProjectedAngleRadians(float projectedAngleRadians)
        {
            _projectedAngleRadians = projectedAngleRadians;
        }

        public Vector2 InitialVelocity
        {
            get { return _initialVelocity; }
        }

        public void SetInitialVelocity(Vector2 initialVelocity)
        {
            _initialVelocity = initialVelocity;
        }

        public Vector2 InitialPosition
        {
            get { return _initialPosition; }
        }

        public void SetInitialPosition(Vector2 initialPosition)
        {
            _initialPosition = initialPosition;
        }

        public int MaximumRange
        {
            get { return _maximumRange; }
        }

        public void SetMaximumRange(int maximumRange)
        {
            _maximumRange = maximumRange;
        }

        public float Gravity
        {
            get { return _gravity; }
        }

        public void SetGravity(float gravity)
        {
            _gravity = gravity;
        }

        public Direction MovementDirection
        {
            get { return _movementDirection; }
        }


        public PortalItem Portal
        {
            get { return _portal; }
        }

        public void SetPortal(PortalItem portal)
        {
            _portal = portal;
        }

        public PortalItem CompanionPortal
        {
            get { return _companionPortal; }
        }

        public void SetCompanionPortal(PortalItem companionPortal)
        {
            _companionPortal = companionPortal;
        }

    }
}

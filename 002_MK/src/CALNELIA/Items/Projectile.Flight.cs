using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Graphics;
using RALLARIO.Common.Define.Content;

namespace CALNELIA.Items
{
    public partial class Projectile
    {
        private BaseItem itemContent;
        private AnimatingSpriteContent idleSprite;
        private AnimatingSpriteContent usingSprite;
        private AnimatingSpriteContent impactSprite;
        private AnimatingSpriteContent destroySprite;
        private AnimatingSpriteContent drawSprite;
        private Cue projectileCue;
        private Cue impactCue;
        private Point initialGameTile;
        /// <summary>
        /// Time flown since the launch.
        /// </summary>
        private TimeSpan totalTimeOfFlight;
        /// <summary>
        /// The content's ImpactBounding placed at the impact point; a target inside it is hit.
        /// </summary>
        private Rectangle impactBound;

        /// <summary>
        /// Copies of the content's sprites with their textures: the item sprite flies, the hit
        /// sprite shows the impact.
        /// </summary>
        private void InitGraphics()
        {
            idleSprite = copySprite(itemContent.ItemSprite);
            usingSprite = copySprite(itemContent.UsingSprite);
            impactSprite = copySprite(itemContent.HitSprite);
            destroySprite = copySprite(itemContent.DestroySprite);
            drawSprite = idleSprite;
        }

        private static AnimatingSpriteContent copySprite(AnimatingSpriteContent sprite)
        {
            if (sprite == null)
                return null;
            AnimatingSpriteContent copy = (AnimatingSpriteContent)sprite.Clone();
            copy.Texture = ContentCacheManager.GetTexture(copy.TextureName, false);
            return copy;
        }

        /// <summary>
        /// No sound bank is built here, so the cues stay null; the sounds play by their cue names
        /// through the AudioManager.
        /// </summary>
        private void InitAudio()
        {
            projectileCue = null;
            impactCue = null;
        }

        public void SetInitialGameTile(Point gameTile)
        {
            initialGameTile = gameTile;
        }

        public Rectangle ImpactBound
        {
            get { return impactBound; }
        }

        /// <summary>
        /// Throws the projectile as the solution says: from its initial position, at its initial
        /// velocity, under its gravity, at most its maximum range far, at its target (a character,
        /// when it has one) standing at the target position. Init comes first.
        /// </summary>
        public void Launch(GameTime gameTime, TargetingSolution solution, Vector2 targetPosition)
        {
            initialPosition = solution.InitialPosition;
            currentPosition = initialPosition;
            initialVelocity = solution.InitialVelocity;
            gravity = solution.Gravity;
            maximumRange = solution.MaximumRange;
            projectedAngleRadians = solution.ProjectedAngleRadians;
            projectedAngle = MathHelper.ToDegrees(projectedAngleRadians);
            _movementDirection = solution.MovementDirection;
            target = solution.Target as GameCharacter;
            projectedTargetPosition = targetPosition;
            totalTimeOfFlight = TimeSpan.Zero;
            impactBound = Rectangle.Empty;
            isMoving = true;
            hasHitTarget = false;
            hasSoundedImpact = false;
            if (itemContent.TravelingCueName != null)
                AudioManager.PlayCue(itemContent.TravelingCueName);
        }

        /// <summary>
        /// Flies the projectile on its ballistic path, the position at time t (seconds times the
        /// velocity factor) being initial position + initial velocity * t + (0, gravity * t² / 2),
        /// y growing downward. It impacts once it comes down to the height of the target position;
        /// it is complete when it has gone past its maximum range without impact, or when the
        /// impact sprite has played.
        /// </summary>
        public void Update(GameTime gameTime)
        {
            if (isComplete)
                return;

            if (isMoving)
            {
                totalTimeOfFlight += gameTime.ElapsedGameTime;
                float time = (float)totalTimeOfFlight.TotalSeconds * velocityFactor;
                currentPosition = initialPosition + initialVelocity * time + new Vector2(0, gravity * time * time / 2);

                if (initialVelocity.Y + gravity * time >= 0 && currentPosition.Y >= projectedTargetPosition.Y)
                {
                    impact();
                }
                else if (Vector2.Distance(initialPosition, currentPosition) > maximumRange)
                {
                    isMoving = false;
                    isComplete = true;
                }
            }
            else if (hasImpacted && (drawSprite == null || drawSprite.IsPlaybackComplete))
            {
                isComplete = true;
            }

            if (drawSprite != null)
                drawSprite.Update(gameTime);
        }

        private void impact()
        {
            isMoving = false;
            hasImpacted = true;
            Rectangle bounding = itemContent.ImpactBounding;
            impactBound = new Rectangle((int)currentPosition.X + bounding.X, (int)currentPosition.Y + bounding.Y, bounding.Width, bounding.Height);
            GameCharacter character = target as GameCharacter;
            hasHitTarget = character != null && impactBound.Contains(character.Position);

            drawSprite = impactSprite;
            if (drawSprite != null)
                drawSprite.PlayAnimation("UseNormal");
            if (!hasSoundedImpact)
            {
                hasSoundedImpact = true;
                if (itemContent.ImpactCueName != null)
                    AudioManager.PlayCue(itemContent.ImpactCueName);
            }
        }

        public void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            if (drawSprite != null)
                drawSprite.Draw(spriteBatch, currentPosition);
        }
    }
}

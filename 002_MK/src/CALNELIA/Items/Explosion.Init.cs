using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using RALLARIO.Common.Define.Content;

namespace CALNELIA.Items
{
    public partial class Explosion
    {
        private Point gameTilePoint;
        private BaseItem itemContent;
        private AnimatingSpriteContent sprite;
        private List<ExplosionPoint> explodePoints = new List<ExplosionPoint>();
        private Cue projectileCue;
        private Cue impactCue;

        /// <summary>
        /// Sets the explosion up at the tile and works out the tiles it hits, each taken from the
        /// tile outward. The reach is the item's EffectiveRange attribute (1 when it has none):
        /// NONE hits the tile alone, SURROUND every tile within the reach around it, CARPET the
        /// tiles of its row (the lane) within the reach on either side. Tiles with a negative
        /// coordinate are left out.
        /// </summary>
        public void Init(BaseItem item, Point gameTilePoint, ExplosionTypeOptions explosionType)
        {
            this.itemContent = item;
            this.gameTilePoint = gameTilePoint;
            this.explosionType = explosionType;
            if (sprite == null)
                sprite = (AnimatingSpriteContent)item.UsingSprite.Clone();
            sprite.Texture = ContentCacheManager.GetTexture(sprite.TextureName, false);

            ItemAttributeRange effectiveRange = item.GetItemAttribute(ItemAttribute.ItemAttributeType.EffectiveRange);
            int reach = effectiveRange == null ? 1 : effectiveRange.Range.GenerateValue();

            explodePoints = new List<ExplosionPoint>();
            addExplodePoint(0, 0);
            for (int distance = 1; distance <= reach && explosionType != ExplosionTypeOptions.NONE; distance++)
            {
                if (explosionType == ExplosionTypeOptions.CARPET)
                {
                    addExplodePoint(-distance, 0);
                    addExplodePoint(distance, 0);
                    continue;
                }
                for (int y = -distance; y <= distance; y++)
                {
                    for (int x = -distance; x <= distance; x++)
                    {
                        if (Math.Max(Math.Abs(x), Math.Abs(y)) == distance)
                            addExplodePoint(x, y);
                    }
                }
            }

            currentExplodeIndex = 0;
            hasExploded = false;
            hasSoundedImpact = false;
            isComplete = false;
        }

        private void addExplodePoint(int x, int y)
        {
            Point point = new Point(gameTilePoint.X + x, gameTilePoint.Y + y);
            if (point.X >= 0 && point.Y >= 0)
                explodePoints.Add(new ExplosionPoint(point));
        }

        /// <summary>
        /// The first Update explodes (Exploded is raised, the impact cue plays); then the points
        /// explode one after the other, each for one play of the sprite's UseNormal animation, and
        /// the explosion is complete after the last.
        /// </summary>
        public void Update(GameTime gameTime)
        {
            if (isComplete)
                return;

            if (!hasExploded)
            {
                hasExploded = true;
                sprite.PlayAnimation("UseNormal");
                if (Exploded != null)
                    Exploded(this, EventArgs.Empty);
            }
            if (!hasSoundedImpact)
            {
                hasSoundedImpact = true;
                if (itemContent.ImpactCueName != null)
                    AudioManager.PlayCue(itemContent.ImpactCueName);
            }

            sprite.Update(gameTime);
            if (sprite.IsPlaybackComplete)
            {
                explodePoints[currentExplodeIndex].HasExploded = true;
                currentExplodeIndex++;
                if (currentExplodeIndex < explodePoints.Count)
                    sprite.PlayAnimation("UseNormal");
                else
                    isComplete = true;
            }
        }
    }
}

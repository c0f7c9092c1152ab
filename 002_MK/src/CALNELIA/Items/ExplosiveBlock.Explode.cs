using Microsoft.Xna.Framework;

namespace CALNELIA.Items
{
    public partial class ExplosiveBlock
    {
        /// <summary>
        /// The block explodes around its tile, its content giving the explosion's sprite and
        /// reach, and is spent: it may be removed.
        /// </summary>
        private void StartExplode(GameTime gameTime)
        {
            Explosion explosion = new Explosion(item, _gameTile, Explosion.ExplosionTypeOptions.SURROUND);
            explosion.LauncherId = Id;
            explosion.Init();
            TowerManager.ActiveExplosions.Add(explosion);
            _canExplode = false;
            _isExploding = true;
            _canTerm = true;
        }
    }
}

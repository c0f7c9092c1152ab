using MK.Common;
using MK.Managers;
using MK.Items;
using MK.Characters;

using RALLARIO.Common.Define.Content;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Graphics;
using MK.World;
using RALLARIO.Common.Define;

namespace MK.Managers
{
    /// <summary>
    /// GameInteractiveManager - Manages all game interactive via the HUD
    /// </summary>
    public class GameInteractiveManager
    {
        private static GameInteractiveManager instance;

        private GameInteractiveManager()
        {
            // Use GetInstance to generate a new instance
        }

        /// <summary>
        /// GetInstance - returns a new or existing instance for this class
        /// </summary>
        /// <returns></returns>
        public static GameInteractiveManager GetInstance()
        {
            if (instance == null)
            {
                instance = new GameInteractiveManager();
            }
            return instance;
        }

        /// <summary>
        /// Draw
        /// </summary>
        /// <param name="gameTime"></param>
        public static void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
        }

        /// <summary>
        /// Update - Manage state for all objects and game play items
        /// </summary>
        /// <param name="gameTime"></param>
        public static void Update(GameTime gameTime)
        {
        }
    }
}

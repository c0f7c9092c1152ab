using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using RALLARIO.Common.Define.Content;

namespace MK.Managers
{
    /// <summary>
    /// Keeps the content the screens and the game play load by name, in three pools: the lasting
    /// one, the temporary one that each change of screen flushes, and the game play's, flushed at
    /// the end of a game.
    /// </summary>
    public static class ContentCacheManager
    {
        private static string _Textures_Prefix = "Content\\Textures\\";
        private static string _Hud_Prefix = "Content\\Textures\\Hud\\";
        private static string _Items_Prefix = "Content\\Items\\";

        private static ContentManager _content;
        private static ContentManager _tempContent;
        private static ContentManager _gamePlayContent;

        /// <summary>
        /// Opens the pools over the game's services.
        /// </summary>
        public static void Start(ScreenManager screenManager)
        {
            _content = new ContentManager(screenManager.Game.Services, "");
            _tempContent = new ContentManager(screenManager.Game.Services, "");
            _gamePlayContent = new ContentManager(screenManager.Game.Services, "");
        }

        /// <summary>
        /// Releases all that is kept and closes the pools.
        /// </summary>
        public static void End()
        {
            Unload();
            _content = null;
            _tempContent = null;
            _gamePlayContent = null;
        }

        /// <summary>
        /// Releases all that is kept; the pools stay open.
        /// </summary>
        public static void Unload()
        {
            foreach (ContentManager content in new ContentManager[] { _content, _tempContent, _gamePlayContent })
            {
                if (content != null)
                    content.Unload();
            }
        }

        public static Texture2D GetTexture(string name, bool isTemp)
        {
            return (isTemp ? _tempContent : _content).Load<Texture2D>(_Textures_Prefix + name);
        }

        public static Texture2D GetHudTexture(string name)
        {
            return _content.Load<Texture2D>(_Hud_Prefix + name);
        }

        /// <summary>
        /// Loads an item with its definition, which the content keeps as an asset of its own
        /// (BaseItem.Definition is not serialized with the item).
        /// </summary>
        public static BaseItem GetItemContent(string contentName)
        {
            BaseItem item = _gamePlayContent.Load<BaseItem>(_Items_Prefix + contentName);
            item.Definition = _gamePlayContent.Load<ItemDefinition>(_Items_Prefix + contentName + "Definition");
            return item;
        }

        /// <summary>
        /// Releases the temporary pool (a screen's cards and pictures).
        /// </summary>
        public static void FlushTemp()
        {
            _tempContent.Unload();
        }

        /// <summary>
        /// Releases what a game loaded; the lasting pool stays.
        /// </summary>
        public static void FlushGamePlay()
        {
            _gamePlayContent.Unload();
        }
    }
}

#region Using Statements

using System.Collections.Generic;
using System.IO;
using System.Xml;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;

#endregion

namespace MK.Managers
{
    /// <summary>
    /// Single instance reached through GetInstance; the font indexes and colours are static.
    /// </summary>
    public class FontManager
    {
        /// <summary>
        /// Indexes into the font list, so the order here must match the order fonts are loaded.
        /// </summary>
        public static int HeaderFontIndex = 0;
        public static int SmallHeaderFontIndex = 1;
        public static int CaptionFontIndex = 2;
        public static int DescriptionFontIndex = 3;
        public static int HudDetailFontIndex = 4;

        public static readonly Color CountColor = Color.White;
        public static readonly Color TitleColor = Color.WhiteSmoke;
        public static readonly Color CaptionColor = Color.LightGoldenrodYellow;
        public static readonly Color HighlightColor = Color.White;
        public static readonly Color DisplayColor = Color.LightGoldenrodYellow;

        public static readonly Color DescriptionColor = Color.White;
        public static readonly Color RestrictionColor = Color.OrangeRed;
        public static readonly Color ModifierColor = Color.Gold;

        public static readonly Color MenuSelectedColor = Color.Gold;
        public static readonly Color MenuNotSelectedColor = Color.White;

        private static FontManager instance = null;

        private FontManager()
        { }

        private static string _Fonts_Prefix = "Content\\Fonts\\";
        private List<string> fontNames = new List<string>();
        private List<SpriteFont> fonts = new List<SpriteFont>();

        /// <summary>
        /// Loads the fonts in the order of the names given (GameConfiguration.FontNames), so the
        /// indexes above find them.
        /// </summary>
        public void LoadContent(ContentManager content, List<string> names)
        {
            fontNames = new List<string>(names);
            fonts.Clear();
            foreach (string name in fontNames)
            {
                fonts.Add(content.Load<SpriteFont>(_Fonts_Prefix + name));
            }
        }

        public static SpriteFont GetFont(int index)
        {
            return instance.fonts[index];
        }

        public static SpriteFont GetFont(string name)
        {
            return GetFont(instance.fontNames.IndexOf(name));
        }

        /// <summary>
        /// Forgets the fonts; the content manager that loaded them disposes them.
        /// </summary>
        public void Unload()
        {
            fonts.Clear();
        }

        /// <summary>
        /// Lazy creation with no locking, so the first call must come from a single thread.
        /// </summary>
        public static FontManager GetInstance()
        {
            if (instance == null)
            {
                instance = new FontManager();
            }
            return instance;
        }

        #region Load and Save Methods

        /// <summary>
        /// Restores the the font manager to its state during the last save cycle.
        /// </summary>
        /// <param name="reader"></param>
        public static void Load(BinaryReader reader)
        {
        }

        /// <summary>
        /// Saves the state of the font manager for followup play during a new session.
        /// </summary>
        /// <param name="writer"></param>
        public static void Save(BinaryWriter writer)
        {
        }

        public static void Load(XmlReader xmlReader)
        {
        }

        public static void Save(XmlWriter writer)
        {
        }

        #endregion

    }
}

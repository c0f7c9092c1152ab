/*
 * A game item that can be shown or hidden and keeps a back texture beside its front sprite. Init
 * and binary Load both end in LoadTextures, which takes the front texture name from the content's
 * item sprite and the back name from its icon, sets up the graphics and fetches the back texture
 * from the content cache. Binary saves add the shown flag and the scale after the base fields; the
 * XML methods only pass to the base.
 */
using System.IO;
using System.Xml;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MK.Common;
using RALLARIO.Common.Define.Content;

namespace MK.Items
{
    public class HiddenTower : GameItem, Revertable
    {
        protected bool _isShown;
        
        private float scale = 1f;
        private string _frontTextureName;
        private string _backTextureName;
        private Texture2D _backTexture;
        protected bool _isReverted;
        
        public HiddenTower()
        {
        }

        public HiddenTower(BaseItem baseItem) : base(baseItem)
        {
            // A tower built from content starts at full size.
            scale = 1f;
        }

        public override void Init()
        {
            LoadTextures();
            // Marked initialized only once the textures are loaded.
            isInitialized = true;
        }

        /// <summary>
        /// The card's face is the content's item sprite, its back the content's icon.
        /// </summary>
        private void LoadTextures()
        {
            // Needs the content item in place, from the base constructor or base.Load; an item
            // without a sprite throws here.
            _frontTextureName = item.ItemSprite.TextureName;
            _backTextureName = item.IconTextureName;
            InitGraphics();
            _backTexture = ContentCacheManager.GetTexture(_backTextureName, false);
        }

        #region Termination

        public override void Term()
        {
            base.Term();
        }

        #endregion Termination
        
        #region Accessors
        
        public bool IsShown
        {
            get{ return _isShown; }
        }

        #endregion Accessors
        public void SetScale(float scale)
        {
            this.scale = scale;
        }

        public Texture2D BackTexture
        {
            get{ return _backTexture; }
        }

        protected override void handleSpriteUpdate(GameTime gameTime)
        {
            //do nothing for now
        }
        #region Update and Draw

        /// <summary>
        /// Allows the game component to update itself.
        /// </summary>
        /// <param name="gameTime">Provides a snapshot of timing values.</param>
        public override void Update(GameTime gameTime)
        {
            base.Update(gameTime);
        }

        /// <summary>
        /// Only sets the flag IsShown reports; overrides may add more.
        /// </summary>
        public virtual void Show(GameTime gameTime)
        {
            _isShown = true;
        }

        public virtual void Hide(GameTime gameTime)
        {
            _isShown = false;

        }

        public virtual bool IsReverted
        {
            get { return _isReverted; }
               
        }
        #endregion Update and Draw

        #region Pause and Resume

        public override void Resume()
        {
            base.Resume();
        }

        #endregion Pause and Resume

        #region Serialization

        /// <summary>
        /// Reads in Save's order: base fields, then the shown flag, then the scale as a float.
        /// </summary>
        public override void Load(BinaryReader reader)
        {
            base.Load(reader);

            _isShown = reader.ReadBoolean();
            scale = reader.ReadSingle();

            // Textures are not in the save, so they are fetched again from the content names.
            LoadTextures();

        }

        public override void Save(BinaryWriter writer)
        {
            base.Save(writer);
            writer.Write(_isShown);
            writer.Write(scale);
        }

        public override void Save(XmlWriter xmlWriter)
        {
            base.Save(xmlWriter);

        }

        public override void Load(XmlReader xmlReader)
        {
            base.Load(xmlReader);
        }

        
        #endregion
    }
}

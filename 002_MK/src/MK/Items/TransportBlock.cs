using System;
using System.IO;
using System.Xml;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MK.Managers;
using MK.Common;
using RALLARIO.Common.Define.Content;
namespace MK.Items
{
    /// <summary>
    /// Shield item that cannot be damaged and keeps a transport count across saves.
    /// </summary>
    public class TransportBlock : Shield
    {

        protected bool _canTransport;
        protected int _transportCount;
        protected bool _canReclaim;

        public TransportBlock()
        {
        }

        /// <summary>
        /// Constructs a managed instance of a transport block.
        /// </summary>
        /// <param name="baseItem">An initialized library of requested game item attributes.</param>
        public TransportBlock(BaseItem baseItem)
            : base(baseItem)
        {
        }

        /// <summary>
        /// Must be called to create a usable represenation of this object.
        /// </summary>
        public override void Init()
        {
            base.Init();
            // Starts drawing with the idle sprite.
            drawSprite = idleSprite;
            // A new block cannot be reclaimed until something sets the flag.
            _canReclaim = false;
        }      

        

        #region Virtuals

        /// <summary>
        /// Removes all references so that the GameItem can be picked up 
        /// and re-used before it is truely removed.
        /// </summary>
        public override void Term()
        {
            base.Term();
        }

        #region Update / Draw

        public override void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            base.Draw(gameTime, spriteBatch);
        }

        #endregion

        /// <summary>
        /// Damage this block
        /// </summary>
        /// <param name="amount">Negative number lessens the Health</param>
        public override void Damage(GameTime gameTime, int amount)
        {
            // Can't damage a transporter;
        }

        public bool CanReclaim
        {
            get { return _canReclaim; }
        }

        /// <summary>
        /// Loads the state information from the supplied object.
        /// </summary>
        /// <remarks>
        /// This method works in conjunction with the SaveState() method. When you save the state
        /// of a session it is stored in this object. 
        /// </remarks>
        public override void Resume()
        {
            base.Resume();
        }

        /// <summary>
        /// Restores the state of the object during a session to the data read from disk.
        /// 
        /// Called when you preload a session either directly from a saved game or from the next
        /// game after completing a level.
        /// </summary>
        /// <param name="reader">Restores your object data to that of the file read.</param>
        public override void Load(BinaryReader reader)
        {
            base.Load(reader);
            // Read after the base data, matching the order Save writes in.
            _transportCount = reader.ReadInt32();
        }

        /// <summary>
        /// Saves the state of the object during a session. Called when you save your session
        /// directly or when completing a level.
        /// </summary>
        /// <param name="writer">Object to save the current state of the object to.</param>
        public override void Save(BinaryWriter writer)
        {
            base.Save(writer);
            // Must follow base.Save so the binary layout matches Load.
            writer.Write(_transportCount);          
        }

        /// <summary>
        /// Saves current state of GameItem to the supplied object.
        /// </summary>
        /// <param name="xmlWriter">Used to save the current state of the GameItem within the respective session.</param>
        public override void Save(XmlWriter xmlWriter)
        {
            base.Save(xmlWriter);
        }

        /// <summary>
        /// Loads any state information stored for a GameItem.  Used to resume a session to the last state.
        /// </summary>
        /// <param name="xmlReader">Active xmlReader.</param>
        public override void Load(XmlReader xmlReader)
        {
            base.Load(xmlReader);
        }
        #endregion
    }
}

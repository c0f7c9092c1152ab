using System;
using System.IO;
using System.Xml;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MK.Managers;
using MK.Common;
using MK.Characters;

using RALLARIO.Common.Define.Content;
using ItemStatisticType = RALLARIO.Common.Define.Content.ItemStatistic.ItemStatisticType;

namespace MK.Items
{
    /// <summary>
    /// Tower attack, defend or build tower.
    /// </summary>
    public class Carrier : Tower, Reclaimable
    {
        #region Fields

        /// <summary>
        /// Name of the counter that times the disappear animation.
        /// </summary>
        protected static string COUNTER_NAME_DISAPURR_WAIT = "DISAPURR_WAIT";


        // set to true if the carrier has deposited a passenger
        protected bool _canComplete;

        protected bool _hasCaptured;
        protected bool _canReclaim;

        /// <summary>
        /// Milliseconds before a disappearing carrier is removed; it is saved and loaded.
        /// </summary>
        protected int disapurrWaitDuration = 2000;

        #endregion

        #region Initialization

        public Carrier()
        {
        }

        /// <summary>
        /// Constructs a managed instance of a carrier.
        /// </summary>
        /// <param name="baseItem">An initialized library of requested game item attributes.</param>
        public Carrier(BaseItem baseItem)
            : base(baseItem)
        {
            disapurrWaitDuration = 2000;
        }

        #endregion

        #region Virtuals

        /// <summary>
        /// Removes all references so that the GameItem can be picked up 
        /// and re-used before it is truely removed.
        /// </summary>
        public override void Term()
        {
            base.Term();
        }

        #region Update/Draw

        public override void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            base.Draw(gameTime, spriteBatch);
        }

        #endregion

        #region Animation

        /// <summary>
        /// Damage is overridden with an empty body, so the -1000 has no effect here; completion
        /// relies on the flag and the animation.
        /// </summary>
        public void Disapurr(GameTime gameTime)
        {
            // make this thing dead and remove when the animation is complete
            Damage(gameTime, -1000);
            _canComplete = true;
            drawSprite.PlayAnimation("Disapurr");
        }

        /// <summary>
        /// Signal a carrier to directly destroy itself in place.
        /// </summary>
        /// <param name="gameTime"></param>
        public void SelfDestruct(GameTime gameTime)
        {
            // Lowers health directly, skipping the empty Damage override.
            ApplyStatisticModifier(ItemStatisticType.Durability, -1000);
            _canComplete = true;
            // Marks the carrier for removal without playing any animation.
            _canTerm = true;
        }

        /// <summary>
        /// Damage the health of this character.
        /// </summary>
        /// <param name="amount">Negative number to lessen Health.</param>
        public override void Damage(GameTime gameTime, int amount)
        {
        }

        #endregion

        public bool CanReclaim
        {
            get { return _canReclaim; }
        }

        #endregion

        #region Load and Save Methods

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
            // The field order here (captured, reclaim, complete, wait) must match Save exactly.
            _hasCaptured = reader.ReadBoolean();
            _canReclaim = reader.ReadBoolean();
            _canComplete = reader.ReadBoolean();
            disapurrWaitDuration = reader.ReadInt32();
        }

        /// <summary>
        /// Saves the state of the object during a session. Called when you save your session
        /// directly or when completing a level.
        /// </summary>
        /// <param name="writer">Object to save the current state of the object to.</param>
        public override void Save(BinaryWriter writer)
        {
            // Save the state of the Tower object
            base.Save(writer);
            // The same order as Load; a change here must be made there as well.
            writer.Write(_hasCaptured);
            writer.Write(_canReclaim);
            writer.Write(_canComplete);
            writer.Write(disapurrWaitDuration);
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

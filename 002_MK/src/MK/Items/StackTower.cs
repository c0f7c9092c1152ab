using System;
using System.IO;
using System.Xml;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MK.Managers;
using MK.Common;
using MK.Characters;
using System.Linq;
using RALLARIO.Common.Define.Content;

namespace MK.Items
{
    /// <summary>
    /// Generic tower attack, defend or build tower.
    /// </summary>
    public partial class StackTower : Tower, Stackable
    {
        #region Fields

        // Time until the tower calls to use/deploy items
        protected int cycleTime;
        /// <summary>
        /// Time values for each use cycle; each has a named counter below.
        /// </summary>
        protected int repeatsThisUse;
        protected int rechargeTime;

        private static string COUNTER_NAME_CYCLE_WAIT = "CYCLE_WAIT";
        private static string COUNTER_NAME_REPEAT_WAIT = "REPEAT_WAIT";
        private static string COUNTER_NAME_RECHARGE_WAIT = "RECHARGE_WAIT";

        #endregion

        #region Initialization

        public StackTower()
        {
        }

        /// <summary>
        /// Constructs a managed instance of a tower.
        /// </summary>
        /// <param name="baseItem">An initialized library of requested game item attributes.</param>
        public StackTower(BaseItem baseItem)
            : base(baseItem)
        {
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

        #endregion
        #region Stackable Methods

        /// <summary>
        /// Returns the content's list itself, so changes made by the caller reach the shared
        /// content.
        /// </summary>
        public List<ItemStatisticModifier> GetItemTargetModifiers()
        {
            return ItemContent.TargetItemStatisticModifications;
        }

        public List<CharacterStatisticModifier> GetCharacterTargetModifiers()
        {
            return ItemContent.TargetCharacterStatisticModifications;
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
        }

        /// <summary>
        /// Saves the state of the object during a session. Called when you save your session
        /// directly or when completing a level.
        /// </summary>
        /// <param name="writer">Object to save the current state of the object to.</param>
        public override void Save(BinaryWriter writer)
        {
            base.Save(writer);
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

using System.Xml;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MK.Managers;
using MK.Common;
using RALLARIO.Common.Define.Content;
using ItemStatisticType = RALLARIO.Common.Define.Content.ItemStatistic.ItemStatisticType;

namespace MK.Items
{
    /// <summary>
    /// Generic tower attack, defend or build tower.
    /// </summary>
    public class ActiveBlock : Shield
    {
        #region Fields

        protected bool _canReclaim;

        #endregion

        #region Initialization

        public ActiveBlock()
        {
        }

        /// <summary>
        /// Constructs a managed instance of a active block.
        /// </summary>
        /// <param name="baseItem">An initialized library of requested game item attributes.</param>
        public ActiveBlock(BaseItem baseItem)
            : base(baseItem)
        {
        }

        public override void Init()
        {
            base.Init();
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

        public override void Update(GameTime gameTime)
        {
            base.Update(gameTime);
        }

        /// <summary>
        /// Draws the visible sprite of the gameItem.
        /// </summary>
        /// <param name="spriteBatch">Caller's initialized spritebatch used to draw sprites.</param>
        public override void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            base.Draw(gameTime, spriteBatch);
        }
        #endregion

        /// <summary>
        /// Damage this block.
        /// </summary>
        /// <param name="amount">Negative number lessens the Health</param>
        public override void Damage(GameTime gameTime, int amount)
        {
            // Message from the building
            if (isStarting) { StopStartUp(gameTime); }

            // Forces the amount to be negative, so a positive 5 takes 5 health just as -5 does.
            if (amount > 0)
            {
                amount *= -1;
            }
            ApplyStatisticModifier(ItemStatisticType.Durability, amount);
        }

        public override bool CanReclaim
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

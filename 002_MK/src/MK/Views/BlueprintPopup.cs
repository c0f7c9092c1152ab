#region Using Statements

using System;
using System.Collections.Generic;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using MK.Managers;
using MK;
using MK.Items;

using CommonInput = MK.InputManager;
using MK.Common;

#endregion

namespace MK.Views
{
    /// <summary>
    /// Popup screen for purchasing a unit, charm or trap and add to the Building Block Menu.
    /// </summary>
    internal class BlueprintPopup : MenuScreen
    {

        #region Fields

        /// <summary>
        /// Labels for the confirmation buttons.
        /// </summary>
        string aButtonSelectionName = "Yes";
        string bButtonSelectionName = "No";

        Vector2 backgroundPosition;
        Vector2 bButtonPosition;
        Vector2 aButtonPosition;

        GameItem gameItem;

        string heading;
        string details;
        List<String> detailsLines;
        string effect;
        List<String> effectLines;

        string costText;
        int cost;

        /// <summary>
        /// The item starts locked until it is unlocked.
        /// </summary>
        bool isLocked = true;

        Vector2 itemNamePosition;
        Vector2 itemImagePosition;
        Vector2 itemDetailsPosition;
        Vector2 itemDetailsHeaderPosition;
        Vector2 itemEffectPosition;
        Vector2 itemEffectHeaderPosition;
        Vector2 itemCostHeaderPosition;
        Vector2 itemCostPosition;
        Vector2 confirmPosition;

        Vector2 acceptPosition;
        Vector2 cancelPosition;

        int detailLinesWidth;

        MenuEntry yesMenuEntry;
        MenuEntry noMenuEntry;

        private const string _BButtonText = "No";
        private const string _AButtonText = "Yes";
        private const string _ConfirmText = "Build?";
        private const string _DetailsHeaderText = "Details:";
        private const string _EffectHeaderText = "Effect:";
        private const string _RAndDCostHeaderText = "R&D Cost:";
        /// <summary>
        /// Raised for Yes; Cancelled is raised for No.
        /// </summary>
        public event EventHandler<EventArgs> Accepted;
        public event EventHandler<EventArgs> Cancelled;
        public event EventHandler<EventArgs> Selected;
        #endregion
        #region Update and Draw

        #endregion
    }
}

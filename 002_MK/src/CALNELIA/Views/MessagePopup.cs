/*
 * Part of a message popup menu screen. It shows a message with either Yes/No or a single OK
 * choice, and offers Accepted and Cancelled events to listeners. The two-argument constructor
 * first runs the message-only constructor and then sets the button choice, which defaults to
 * YES_NO.
 */
using System;
using System.Collections.Generic;

using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

using CALNELIA.Common;
using CALNELIA.Managers;
using RALLARIO.Common.Define.Content;
using CALNELIA.Storage;

namespace CALNELIA.Views
{
    partial class MessagePopup : MenuScreen
    {
        #region Constants
        public enum ButtonOptions
        {
            YES_NO, OK
        }
        /// <summary>
        /// The B button reads "No" and the A button reads "Yes".
        /// </summary>
        private const string _BButtonText = "No";
        private const string _AButtonText = "Yes";
        
        private string aButtonSelectionName = "ButtonABlueUp";
        private string bButtonSelectionName = "ButtonBBlueUp";

        private string message = "";
        private List<string> messageLines = new List<string>();
        private Vector2 backgroundPosition;        
        private Vector2 bButtonPosition;
        private Vector2 aButtonPosition;
        private Vector2 confirmPosition;
        private Vector2 messagePosition;
        public event EventHandler<EventArgs> Accepted;
        public event EventHandler<EventArgs> Cancelled;
        #endregion

        MenuEntry yesMenuEntry;
        MenuEntry noMenuEntry;

        ButtonOptions buttonOptions = ButtonOptions.YES_NO;

        public MessagePopup(String message, ButtonOptions buttonOptions)
            : this(message)
        {
            // Set after the chained constructor has run, so this value replaces whatever that
            // constructor left.
            this.buttonOptions = buttonOptions;
        }

        public void SetTransitionTimeOff(TimeSpan timeoff)
        {
            // Lets a caller change how long the popup's closing transition takes.
            TransitionOffTime = timeoff;
        }
    }
}

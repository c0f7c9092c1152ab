/*
 * Part of the profile selection menu. It keeps flags for each step of waiting for profiles,
 * entering a name, and selecting or creating a profile. It also keeps positions and labels for the
 * A, B and X buttons and the legend. The storage-load handler moves on to the challenge screen,
 * and the back-button handler returns to the menu.
 */
using System;

using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using CALNELIA.Common;
using CALNELIA.Storage;
using RALLARIO.Common.Define.Content;
using CALNELIA.Managers;

namespace CALNELIA.Views
{
    public partial class ProfilesScreen : MenuScreen
    {
        #region Constants

        private const string _BButtonText = "Continue";
        private const string _AButtonText = "Select";
        private const string _XButtonText = "Delete";
        private const string btnAText = "Play";
        private const string btnBText = "Main Menu";
        #endregion
        #region fields

        protected bool _isWaitingForProfiles = false;

        protected bool _hasNameBeenEntered = false;
        protected bool _isWaitingForName = false;
        protected bool _isProfileSelected = false;
        protected bool _autoSelect = false;
        protected bool _creatingNewProfile = false;
        private Vector2 backgroundPosition;
        private Vector2 promptPanelPosition;

        private string aButtonSelectionName = "ButtonABlueUp";
        private string bButtonSelectionName = "ButtonBBlueUp";
        private string xButtonSelectionName = "ButtonXBlueUp";
        private Vector2 bButtonPosition;
        private Vector2 bButtonTextPosition;
        private Vector2 aButtonPosition;
        private Vector2 aButtonTextPosition;
        private Vector2 xButtonPosition;
        private Vector2 xButtonTextPosition;
        private Vector2 legendPosition;
        /// <summary>
        /// The X label starts empty, unlike the A and B labels, which are constants.
        /// </summary>
        private string btnXText = "";
        private ProfileState selectedProfile;

        #endregion

        #region Event Handlers

        /// <summary>
        /// The event arguments are ignored, so every load event that reaches this handler opens the
        /// challenge screen.
        /// </summary>
        protected void HandleLoadForChallenge(StorageManagerEventArgs<Object> args)
        {
            LoadChallengeScreen();
        }


        

        /// <summary>
        /// Its arguments are also ignored, and any back press returns to the menu.
        /// </summary>
        protected void HandleBackButton(EventArgs args)
        {
            ReturnToMenu();
        }
        #endregion
    }
}

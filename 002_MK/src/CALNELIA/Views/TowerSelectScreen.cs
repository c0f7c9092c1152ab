#region using statements
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using RALLARIO.Common.Define.Content;
using System;
using System.Collections.Generic;
using CALNELIA.Managers;
using CALNELIA.Items;
#endregion

namespace CALNELIA.Views
{
    public partial class TowerSelectScreen : MenuScreen
    {      
        #region Fields

        private const string _MSG_SLOTS_AVAILABLE = "Are you sure you want to continue? You can pick more items.";
        private const string _MSG_MISSING_TAP = "Are you sure you want to continue? You have not picked a way to tap the water!";
        private const string _MSG_MISSING_TOWER = "Are you sure you want to continue? You have not picked any Kardz!";
        private const string _MSG_LOADING_CARDS = "Loading available Kardz & Katz";
        /// <summary>
        /// Focus starts at the first card. A selected index of -1 means no card is selected.
        /// </summary>
        protected int hasFocusAvailableCard = 0;
        protected int selectedAvailableCard = -1;
        protected int hasFocusChosenCard = 0;
        protected int selectedChosenCard = -1;
        private const string btnLBText = "Prev Chosen";
        private const string btnRBText = "Next Chosen";
        private const string btnYText = "Go to R & D";
        private const string btnAText = "Play";

        const string MESSAGE_CHOOSE = "Choose";
        const string MESSAGE_REMOVE = "Remove";

        protected int _maxSlots;
        protected bool areCardsUnloaded = false;
        private const string btnBText = "Main Menu";

        /// <summary>
        /// Maximum number of items the player may pick.
        /// </summary>
        private const int MAX_TOWERSTOCHOOSE = 8;

        /// <summary>
        /// Maximum number of lanes the player may pick.
        /// </summary>
        private const int MAX_LANES = 5;


        #region Chosen Towers List

        /// <summary>
        /// Together these give a grid of 7 x 5 = 35 card slots.
        /// </summary>
        private const int NUMBER_OF_CARD_COLUMNS = 7;
        private const int NUMBER_OF_CARD_ROWS = 5;
     

        /// <summary>
        /// Maximum number of columns for Katz cards
        /// </summary>
        private const int NumberOfKatzColumns = 2;

        /// <summary>
        /// Maximum number of rows for Katz cards
        /// </summary>
        private const int NumberOfKatzRows = 5;

        #endregion Chosen Towers List


        private List<Card> availableCards;
        private List<Card> availableKatz;
        private List<Card> chosenCards;

        Vector2 legendPosition;
        private bool _isBuildScreenShowing;
        string btnXText;
        #endregion Fields

        #region Properties

        static Vector2 _mapOffset = new Vector2();
        static Vector2 menuPanelPosition;
        ImageButton menuButton;
        Vector2 menuButtonPosition;
        static Vector2 towerSelectionPanelPosition;
        static Vector2 selectedTowerPosition;
        protected Vector2 descriptionPosition;
        private Vector2 backgroundPosition;


        private ImageButton buildButton;
        ImageButton continueButton;

        private Vector2 cardHolderPosition;
        private Vector2 kardzHeaderPosition;
        private Vector2 katzHeaderPosition;
        /// <summary>
        /// Available cards are drawn at half size.
        /// </summary>
        private float availableCardScale = 0.50f;
        private float chosenCardScale;
        private float _cardGap = 1;
        private bool areCardsLoaded = false;

        Vector2 _towerCardOffset = new Vector2(100, 20);
        private float _availableCardGap;
        private Vector2 kardzPosition;
        private Vector2 katzPosition;

        /// <summary>
        /// Accessor for the available cards to select
        /// </summary>
        public IList<Card> AvailableCards
        {
            get { return availableCards; }
        }

        /// <summary>
        /// Accessor for the currently selected card.
        /// </summary>
        public Card SelectedAvailableCard { get; }

        /// <summary>
        /// Accessor for the cards the player has chosen.
        /// </summary>
        public IList<Card> ChosenCards
        {
            get { return chosenCards; }
        }

        /// <summary>
        /// Position the tower selection panel
        /// </summary>
        public static Vector2 TowerSelectionPanelPosition
        {
            get { return towerSelectionPanelPosition; }
        }

        /// <summary>
        /// Accessor for the descriptionPosition
        /// </summary>
        public Vector2 DescriptionPosition
        {
            get { return descriptionPosition; }
        }

        #endregion Properties

        #region Handle Input

        /// <summary>
        /// Handles the back button
        /// </summary>
        /// <param name="args">The arguments for the handler.</param>
        protected void HandleBackButton(EventArgs args)
        {
            // Only handle the button if the build screen isn't going to handle it.
            if (!_isBuildScreenShowing)
            {
                // With a save selected, the player goes back to the main menu. With no save, the
                // restart flow runs instead.
                if (!StorageManager.IsNoSaveSelected)
                {
                    ReturnToMainMenu();
                }
                else
                {
                    HandleRestart(ConfirmRestartMessageBoxAccepted);
                }
            }            
        }

        private void ConfirmRestartMessageBoxAccepted(object sender, EventArgs e)
        {
            // The session is reset and a new one started before the screen changes, so the main
            // menu opens on a fresh session.
            _hasAskedToContinue = false;
            SessionManager.CurrentSession.ResetSession();
            SessionManager.StartNewSession(ScreenManager);
            ReturnToMainMenu();
        }

        #endregion Handle Input

        #region Update and Draw
        protected void LoadCards()
        {
            // areCardsLoaded is set only after both card sets are built, so an exception in either
            // one leaves it false.
            createTowerCards();
            createKatzCards();
            areCardsLoaded = true;
        }

        /// <summary>
        /// Event handler for the main menu entry selected.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void MenuButtonSelected(object sender, EventArgs e)
        {
            // The screen exits and the temporary content is flushed before the main menu is added,
            // so the new screen loads after that content is released.
            AudioManager.PlayCue("GoBack");
            ExitScreen();
            ContentCacheManager.FlushTemp();
            ScreenManager.AddScreen(new MainMenuScreen() { ShowWarningMessage = true });
        }

        #endregion Update and Draw
        void ContinueMenuEntrySelected(object sender, EventArgs e)
        {
            // StartChallenge runs only when the check passes. ConfirmContinueAccepted calls it
            // directly once the player confirms.
            if (checkOKToContinue())
            {
                StartChallenge();
            }
        }

        void HandleInventoryUpdated(object sender, EventArgs e)
        {
            // Only the tower cards are rebuilt. The Katz cards keep their current state.
            createTowerCards();
        }

        void CardHasFocus(object sender, EventArgs e)
        {
        }

        
        
        /// <summary>
        /// Handles the cancel event
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The arguments for the handler.</param>
        protected void OnCancel(object sender, EventArgs e)
        {
            OnCancel();           
        }


        /// <summary>
        /// Goes back to the main menu without the save check that HandleBackButton makes.
        /// </summary>
        private void ConfirmCancelAccepted(object sender, EventArgs e)
        {
            ReturnToMainMenu();
        }

        private void ConfirmContinueAccepted(object sender, EventArgs e)
        {
            StartChallenge();
        }

        MenuEntry continueMenuEntry;
        MenuEntry buildMenuEntry;
    }
}

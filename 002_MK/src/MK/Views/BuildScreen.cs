using System;
using System.Collections.Generic;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;

using MK.Managers;


namespace MK.Views
{
    public class BuildScreen : MenuScreen
    {
        #region Constants

        const string MESSAGE_SAVING = "Saving...please do not disconnect storage devices";
        const string titleText = "R&D Idea Board";
        const string MESSAGE_COMEBACKLATER = "Come back later...";
        const string MESSAGE_COMEBACKLATER_SIG = "   - the R & D guys";

        const string MESSAGE_CHECKING = "Checking for new ideas...";

        /// <summary>
        /// The master grid is 6 columns by 3 rows, giving up to 18 cards.
        /// </summary>
        const int NumberOfColumns = 6; // of the grid of cardz (master)
        const int NumberOfRows = 3;

        const string btnXText = "Choose";
        const string btnBText = "Back";

        #endregion

        #region Fields

        bool areCardsLoaded;
        protected int hasFocusAvailableCard;
        protected int selectedAvailableCard;

        protected int hasFocusChosenCard;
        protected int selectedChosenCard;

        
        Vector2 savingMessagePosition;
        ImageButton menuButton;
        Vector2 menuButtonPosition;
        ImageButton continueButton;
        ImageButton buildButton;

        static Vector2 towerSelectionPanelPosition;
        

        Vector2 backgroundPosition;
        Vector2 titlePosition;
        Vector2 cardHolderPosition;
        Vector2 coinPanelPosition;
        String coinText;
        static float availableCardScale;

        Vector2 closeMessagePosition;

        /// <summary>
        /// Static, so the value is shared by every BuildScreen instance.
        /// </summary>
        static String CLOSE_MESSAGE;
 
        
        Vector2 legendPosition;



        

        List<Card> availableCards;

        MenuEntry continueMenuEntry;

        #endregion


        #region Properties
        

        public static Vector2 TowerSelectionPanelPosition
        {
            get { return towerSelectionPanelPosition; }
        }

        public IList<Card> AvailableCards
        {
            get { return availableCards; }
        }

        public Card SelectedAvailableCard
        {
            get;
        }

        #endregion


        #region Events

        public event EventHandler<EventArgs> InventoryUpdated;
        #endregion



        private void ContinueButtonSelected(object sender, EventArgs e)
        {

            ExitScreen();
            

        }

        private void ItemCancelled(object sender, EventArgs e)
        {
        }

        private void CardHasFocus(object sender, EventArgs e)
        {

            return;
        }

        /// <summary>
        /// The order here is deliberate. The screen starts exiting, temporary cached content is
        /// flushed, and only then is the main menu added, so the new menu loads into a flushed
        /// cache.
        /// </summary>
        private void MenuButtonSelected(object sender, EventArgs e)
        {
            AudioManager.PlayCue("GoBack");
            ExitScreen();
            ContentCacheManager.FlushTemp();
            this.ScreenManager.AddScreen(new MainMenuScreen());
        }


        protected void OnCancel()
        {
            String message = string.Empty;
        }

    }
}

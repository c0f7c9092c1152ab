/*
 * Holds the layout and selection state of the help screen that browses Katz and Kardz, and drops
 * its texture references on unload. The Katz and Kardz entries reset the selection to -1 and then
 * open the matching book. OpenKardz switches the background to the Kardz book and clears the help
 * card, then either shows the kept selection again or starts at the first card. The popup accept
 * and cancel handlers only play sounds, and OnContinue leaves the screen.
 */
using System;
using System.Collections.Generic;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;

using MK.Common;
using MK.Managers;
using MK.Views;
using Microsoft.Xna.Framework.GamerServices;


namespace MK.Views
{
    public partial class HelpScreen : MenuScreen
    {

        #region Constants

        const string btnLBText = "Katz Info";
        const string btnRBText = "Kardz Info";

        const string btnAText = "Select";
        const string btnBText = "Main Menu";

        private const int MAX_TOWERSTOCHOOSE = 8;
        private const int MAX_LANES = 5;

        /// <summary>
        /// The card grid and the Katz grid are both six by six, 36 slots each.
        /// </summary>
        const int NumberOfCardColumns = 6; 
        const int NumberOfCardRows = 6;

        const int NumberOfKatzColumns = 6;
        const int NumberOfKatzRows = 6;

        const string _continueButtonText = "Next";

        const string PROMPT_KATZ_NAME= "Name:";
        const string PROMPT_KATZ_DIFFICULTY= "Difficulty:";
        const string PROMPT_KATZ_MOVEMENT= "Movement:";
        const string PROMPT_KATZ_ATTACK= "Attack(s):";
        const string PROMPT_KATZ_SPECIAL= "Special:";

        const string PROMPT_KARDZ_NAME= "Name:";
        const string PROMPT_KARDZ_AVAILABILITY= "Availability:";
        const string PROMPT_KARDZ_DEFENSE= "Defense:";
        const string PROMPT_KARDZ_DURABILITY= "Durability:";
        const string PROMPT_KARDZ_MOVEMENT= "Movement:";
        const string PROMPT_KARDZ_SPECIAL= "Special:";


        #endregion

        #region Fields

        Vector2 legendPosition;

        RALLARIO.Common.Define.Content.KatzAndKardz helpInfo;

        
        public IList<Card> AvailableCards
        {
            get { return availableCards; }
        }

        


        public Card SelectedAvailableCard
        {
            get;
        }

        public Card ChosenCard
        {
            get { return chosenCard; }
        }

        /// <summary>
        /// isOpen tells whether a book is open and isKatzOpen tells which one, so OpenKardz leaves
        /// things alone when Kardz is already open.
        /// </summary>
        bool isOpen;
        bool isKatzOpen;
        bool areCardsLoaded;
        protected int hasFocusAvailableCard;
        /// <summary>
        /// -1 means no card is selected; OpenKardz turns that into 0, or passes a real index on to
        /// OnSelectCard.
        /// </summary>
        protected int selectedAvailableCard;

        protected int hasFocusChosenCard;
        protected int selectedChosenCard;

        

        protected int _maxSlots;

        List<Card> availableCards;
        List<Card> availableKatz;

        protected bool isCardShowing;
        Card chosenCard;
        static Vector2 _mapOffset;

        static Vector2 towerSelectionPanelPosition;
        static Vector2 selectedTowerPosition;
        protected Vector2 descriptionPosition;
        Vector2 backgroundPosition;
        ImageButton continueButton;
        ImageButton menuButton;
        Vector2 menuButtonPosition;
        ImageButton buildButton;
        ImageButton katzButton;
        ImageButton kardzButton;
        

        Vector2 cardHolderPosition;
        Vector2 katzCardHolderPosition;
        Vector2 kardzCardHolderPosition;
        
        Vector2 kardzHeaderPosition;
        Vector2 katzHeaderPosition;
        float availableCardScale;
        float chosenCardScale;
        Vector2 katzPosition;
 
        /// <summary>
        /// The card shown enlarged in the open book; OpenKardz clears it when it switches books.
        /// </summary>
        Card helpCard;
        Vector2 katzHelpCardPosition;
        Vector2 kardzHelpCardPosition;
        float helpCardScale;

        Vector2 itemBackgroundPosition;
        Vector2 itemSpritePosition;
        float scaleFactor;

        MenuEntry continueMenuEntry;
        MenuEntry buildMenuEntry;

        static int dotCount;
        


        public static Vector2 TowerSelectionPanelPosition
        {
            get { return towerSelectionPanelPosition; }
        }

        
        public Vector2 DescriptionPosition
        {
            get { return descriptionPosition; }
        }

        public event EventHandler<EventArgs> ContinueSelected;
        public event EventHandler<EventArgs> BuildSelected;
        public event EventHandler<EventArgs> MenuSelected;
        public event EventHandler<EventArgs> BackSelected;
        #endregion


        /// <summary>
        /// Unloads content for the screen.
        /// </summary>
        public override void UnloadContent()
        {
            // The base unload runs first; after it, this screen drops its own texture references.
            base.UnloadContent();

            fadeTexture = null;
            bookKardz = null;
            bookKatz = null;
            backgroundTexture = null;
            itemBackground = null;

            // The sprite's texture is cleared before the sprite itself is dropped.
            if (itemSprite != null)
            {
                itemSprite.Texture = null;
                itemSprite = null;
            }


            towerSelectionPanel = null;

            // Each button is null-checked before its active, inactive and selected textures are
            // cleared.
            if (menuButton != null)
            {
                menuButton.ActiveTexture = null;
                menuButton.InactiveTexture = null;
                menuButton.SelectedTexture = null;

            }

            if (continueButton != null)
            {
                continueButton.ActiveTexture = null;
                continueButton.InactiveTexture = null;
                continueButton.SelectedTexture = null;
            }

            if (buildButton != null)
            {
                buildButton.ActiveTexture = null;
                buildButton.InactiveTexture = null;
                buildButton.SelectedTexture = null;
            }

            if (kardzButton != null)
            {
                kardzButton.ActiveTexture = null;
                kardzButton.InactiveTexture = null;
                kardzButton.SelectedTexture = null;
            }

            if (katzButton != null)
            {
                katzButton.ActiveTexture = null;
                katzButton.InactiveTexture = null;
                katzButton.SelectedTexture = null;
            }
        }

        private void KatzMenuEntrySelected(object sender, EventArgs e)
        {
            // The selection is reset to -1 before OpenKatz runs.
            selectedAvailableCard = -1;
            OpenKatz();

        }

        
        void OpenKardz()
        {
            // Kardz is already open, so the book and the selection stay as they are.
            if (!isKatzOpen && isOpen)
            {
                //close it do nothing
            }
            else 
            {
                helpCard = null;
                backgroundTexture = bookKardz;
                isKatzOpen = false;
                isOpen = true;
                // A kept selection is shown again through OnSelectCard, while -1 becomes 0, the
                // first card.
                if (selectedAvailableCard >= 0)
                {
                    OnSelectCard(selectedAvailableCard);
                }
                else
                {
                    selectedAvailableCard = 0;
                }
            }
        }

        private void KardzMenuEntrySelected(object sender, EventArgs e)
        {
            // Because the selection is reset first, opening Kardz from any other state lands on
            // card 0 (-1 fails the check in OpenKardz and becomes 0). If Kardz is already open,
            // the selection stays at -1.
            selectedAvailableCard = -1;
            OpenKardz();
        }

        private void CardSelected(object sender, EventArgs e)
        {
            
        }

        // when the user selects a card (different from choosing it)
        private void CardHasFocus(object sender, EventArgs e)
        {
           
            return;
        }

        
        /// <summary>
        /// Leaves the screen by calling ExitScreen.
        /// </summary>
        protected void OnContinue(string message)
        {
            ExitScreen();
 
        }

        void CardPopupCancelled(object sender, EventArgs e)
        {
            // Cancelling a card popup only plays the back cue, and accepting one only plays the
            // continue cue.
            AudioManager.PlayCue("GoBack");
        }

        void CardPopupAccepted(object sender, EventArgs e)
        {
            AudioManager.PlayCue("Continue");
        }
    }
}

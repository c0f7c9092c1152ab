using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Graphics;
using MK.Common;
using MK.Items;
using MK.Characters;
using MK.Managers;
using MK;
using MK.Views;

namespace MK.Views
{
    class CardDetailPopup : GameScreen
    {
        const string _continueButtonText = "Continue";
        const string HEADER_COST = "ぷ⅒歰ㆤ薸⅔侶";
        const string HEADER_DURABILITY = "Durability:";
        const string DURABILITY_EASY = "";
        const string DURABILITY_MEDIUM = "澸";
        const string DURABILITY_HARD = "堅";
        const string DURABILITY_VHARD = "";
        const string ATTACK_VHARD = "";
        const string HEADER_SPEED = "ⅇ㯆+\0戀县ㆤ薸⅔侶";
        string itemSpriteTextureName;
        private string heading;

        string description;
        List<string> descriptionLines;
        ImageButton continueButton;
        object helpContent;
        const string btnAText = "Continue";
        readonly string[] CRAWLER_MESSAGE;
        readonly string CRAWLER_MESSAGE_KARDZ;
        readonly string CRAWLER_MESSAGE_KATZ;

        #region Layout Data

        // Variables for UI Painting Locations
        private Vector2 backgroundPosition;
        Vector2 vanityPanelPosition;
        private bool showHudPanel;
        private ImageButton menuButton;
        private Vector2 menuButtonPosition;
        private static Vector2 towerSelectionPanelPosition;
        private static Vector2 inactiveBuildPanelPosition;
        GameItem gameItem;

        // item power specs
        string energyCostText;
        string levelText;
        string buildCostText;
        Vector2 costPosition;
        Vector2 costHeaderSize;
        Vector2 levelPosition;
        Vector2 levelHeaderSize;
        bool showLevelInfo;
        Vector2 buildCostPosition;
        Vector2 buildCostHeaderSize;
        bool showBuildInfo;
        Vector2 durabilityHeaderSize;
        string durabilityText;
        Vector2 attackHeaderSize;
        string attackText;
        Vector2 movementSpeedHeaderSize;
        string movementSpeedText;
        string speedText;

        // special power text
        string specialDescription;
        List<string> specialDescriptionLines;

        // crawler mutters wisdom from the sidelines
        string crawlerMessage;



        #endregion Layout Data


        #region Graphic Layout Functions


        public static Vector2 TowerSelectionPanelPosition
        {
            get { return towerSelectionPanelPosition; }
        }




        #endregion Graphic Layout Functions

        #region Text Layout Functions

        Vector2 headerPosition;
        Vector2 itemSpritePosition;
        Vector2 descriptionPosition;
        int descriptionWidth;
        Vector2 costHeaderPosition;
        Vector2 levelHeaderPosition;
        Vector2 buildCostHeaderPosition;
        Vector2 durabilityHeaderPosition;
        Vector2 attackHeaderPosition;
        Vector2 movementSpeedHeaderPosition;
        Vector2 specialDescriptionPosition;
        Vector2 crawlerPosition;

        Vector2 closeMessagePosition;
        static string CLOSE_MESSAGE = "XX";

        float scaleFactor;
        #endregion Text Layout Functions

        #region Itemization Legends and Stats
        Vector2 legendPosition;
        #endregion Itemization Legends and Stats

        #region Events

        /// <summary>
        /// Event raised when the menu entry is selected.
        /// </summary>
        public event EventHandler<EventArgs> Accepted;


        /// <summary>
        /// Event raised when the menu entry is cancelled.
        /// </summary>
        public event EventHandler<EventArgs> Cancelled;


        /// <summary>
        /// Event raised when the menu entry is selected.
        /// </summary>
        public event EventHandler<EventArgs> Selected;

        #endregion Events
    }
}

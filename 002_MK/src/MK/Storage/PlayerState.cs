using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using RALLARIO.Common.Define.Content;
using MK.Items;
using MK.Managers;

namespace MK.Storage
{
    /// <summary>
    /// Player data object for storing and loading local games
    /// </summary>
    public class PlayerState
    {
        #region Properties
        /// <summary>
        /// Public and not checked here; presumably compared on load, with a mismatch reported by
        /// InvalidDataVersionException.
        /// </summary>
        public string _dataVersion;
        protected int _extraSlots;
        protected int _extraTanks;

        /// <summary>
        /// List of objects placed in game world, includes the Opponent, Locked status, and active states for experience maps
        /// </summary>
        public List<StageState> CompletedStages;

        /// <summary>
        /// PlayerStatistics in that range
        /// </summary>
        public int GamePoints;

        /// <summary>
        /// INTERNAL - Currency of the game
        /// </summary>
        public int GameCoin;

        /// <summary>
        /// INTERNAL - Energy of the game
        /// </summary>
        public int GameEnergy;

        /// <summary>
        /// Names are stored because the XML form cannot hold object references; the lists are
        /// rebuilt from these names.
        /// </summary>
        public List<String> BuildableContentNames; // Due to lack of XML recursive references among objects this is required to preload buildables
        private List<GameItem> _buildables;
        public List<GameItem> Buildables { get { return _buildables; } }

        /// <summary>
        /// These getter-only auto-properties have backing fields separate from _extraSlots and
        /// _extraTanks, so values set in those fields do not show through here.
        /// </summary>
        public int ExtraSlots { get; }
        public int ExtraTanks { get; }


        /// <summary>
        /// Currently used skill content items
        /// </summary>
        public List<String> InventoryContentNames; // Due to lack of XML recursive references among objects this is required to preload content
        private List<GameItem> _inventory;
        public List<GameItem> Inventory { get { return _inventory; } }

        /// <summary>
        /// The user's name for this save file.
        /// </summary>
        public string PlayerName;
        #endregion
        #region Initialization
        #region State Init Load and Save

        /// <summary>
        /// Empty, so Inventory stays null after this call.
        /// </summary>
        public void LoadInventory()
        {
        }
        #endregion
        #endregion

        #region Update and Draw
        /// <summary>
        /// True if this data does not have a valid player name defined.
        /// </summary>
        public bool NeedsPlayerName
        {
            // True for both a null name and an empty name.
            get { return (PlayerName == null || PlayerName.Length == 0); }
        }

        #region Update and Draw

        /// <param name="gameTime"></param>
        public void Update (GameTime gameTime)
		{
		}

		#endregion
		#endregion
    }
}

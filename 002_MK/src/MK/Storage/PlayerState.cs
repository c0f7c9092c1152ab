using System;
using System.Collections.Generic;
using System.IO;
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
        /// Public; Load compares it with the current data version, a mismatch reported by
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

        public int ExtraSlots { get { return _extraSlots; } }
        public int ExtraTanks { get { return _extraTanks; } }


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
        /// Writes the player: the data version, the name, the counts, then the stages completed
        /// and the buildable and inventory content names.
        /// </summary>
        public void Save(BinaryWriter writer)
        {
            writer.Write(StorageVersion.CURRENT_DATA_VERSION);
            writer.Write(PlayerName ?? "");
            writer.Write(GamePoints);
            writer.Write(GameCoin);
            writer.Write(GameEnergy);
            writer.Write(_extraSlots);
            writer.Write(_extraTanks);
            List<string> stageNames = new List<string>();
            if (CompletedStages != null)
            {
                foreach (StageState stage in CompletedStages)
                    stageNames.Add(stage.LoadedStageName);
            }
            writeNames(writer, stageNames);
            writeNames(writer, BuildableContentNames);
            writeNames(writer, InventoryContentNames);
        }

        /// <summary>
        /// Reads back what Save wrote, in the same order.
        /// </summary>
        public void Load(BinaryReader reader)
        {
            _dataVersion = reader.ReadString();
            if (_dataVersion != StorageVersion.CURRENT_DATA_VERSION)
                throw new InvalidDataVersionException("Unknown player data version: " + _dataVersion);
            PlayerName = reader.ReadString();
            GamePoints = reader.ReadInt32();
            GameCoin = reader.ReadInt32();
            GameEnergy = reader.ReadInt32();
            _extraSlots = reader.ReadInt32();
            _extraTanks = reader.ReadInt32();
            CompletedStages = new List<StageState>();
            foreach (string stageName in readNames(reader))
            {
                StageState stage = new StageState();
                stage.LoadedStageName = stageName;
                CompletedStages.Add(stage);
            }
            BuildableContentNames = readNames(reader);
            InventoryContentNames = readNames(reader);
        }

        private static void writeNames(BinaryWriter writer, List<string> names)
        {
            writer.Write(names == null ? 0 : names.Count);
            if (names != null)
            {
                foreach (string name in names)
                    writer.Write(name);
            }
        }

        private static List<string> readNames(BinaryReader reader)
        {
            int count = reader.ReadInt32();
            if (count < 0)
                throw new SaveLoadException("A broken name list: " + count);
            List<string> names = new List<string>(count);
            for (int i = 0; i < count; i++)
                names.Add(reader.ReadString());
            return names;
        }

        /// <summary>
        /// Builds the inventory and the buildables from their content names.
        /// </summary>
        public void LoadInventory()
        {
            _inventory = createItems(InventoryContentNames);
            _buildables = createItems(BuildableContentNames);
        }

        private static List<GameItem> createItems(List<string> contentNames)
        {
            List<GameItem> items = new List<GameItem>();
            if (contentNames != null)
            {
                foreach (string contentName in contentNames)
                    items.Add(new GameItem(ContentCacheManager.GetItemContent(contentName)));
            }
            return items;
        }

        /// <summary>
        /// Brings the player back into play after a load: the items are made again from their
        /// names.
        /// </summary>
        public void Resume()
        {
            LoadInventory();
        }

        /// <summary>
        /// Lets go of the items; the names stay, so Resume can make them again.
        /// </summary>
        public void ReleaseResources()
        {
            _inventory = null;
            _buildables = null;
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

using Microsoft.Xna.Framework;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using RALLARIO.Common.Define.Content;
using CALNELIA.Common;
using CALNELIA.Items;
using CALNELIA.Views;
using CALNELIA.World;
using CALNELIA.Characters;
using CALNELIA.Managers;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Graphics;

namespace CALNELIA.Managers
{
    /// <summary>
    /// Manages the game resources
    /// </summary>
    public class TowerManager
    {
        #region Variables
        /// <summary>
        /// Random seed
        /// </summary>
        static Random random = new Random(unchecked((int)DateTime.Now.Ticks));

        static List<Card> _awardCards;

        #region Internal Availability of resources

        /// <summary>
        /// Determines if the Energy value needs to be updated
        /// </summary>
        static bool _availableEnergyUpdated = false;

        /// <summary>
        /// Holds the current energy text value
        /// </summary>
        static string _availableEnergyText = "0";

        /// <summary>
        /// Holds the current energy value
        /// </summary>
        static int _availableEnergy = 0;

        /// <summary>
        /// The currently captured wind
        /// </summary>
        static Wind _capturedWind;

        /// <summary>
        /// A list of actived wind
        /// </summary>
        static List<Wind> _activeWind = new List<Wind>();

        /// <summary>
        /// A list of active explosions
        /// </summary>
        static List<Explosion> _activeExplosions = new List<Explosion>();

        /// <summary>
        /// A list of active projectiles
        /// </summary>
        static List<Projectile> _activeProjectiles = new List<Projectile>();

        /// <summary>
        /// A list of activated towers
        /// </summary>
        static List<GameItem> _activeTowers = new List<GameItem>();

        static bool _isFreebieUsed = false;
        static bool _prioritizeTaps = false;
        static List<int> _availableTapIndexes = new List<int>();

        #region Available Cards

        /// <summary>
        /// Structure to hold the available card information
        /// </summary>
        public struct AvailableCard
        {
            /// <summary>
            /// Card
            /// </summary>
            public Card TheCard;

            /// <summary>
            /// Quantity
            /// </summary>
            public Int32Range Range;

            /// <summary>
            /// Selected Quantity
            /// </summary>
            public int SelectedRange;

            /// <summary>
            /// Value
            /// </summary>
            public int SelectedValue;

            /// <summary>
            /// Chosen
            /// </summary>
            public int ChosenValue;

            /// <summary>
            /// Times Selected - track times it has been selected.
            /// </summary>
            public int TimesSelected;

        }

        static int _availableRange = 1;


        /// <summary>
        /// The list of available cards to choose from
        /// </summary>
        static List<AvailableCard> _availableCards = new List<AvailableCard>();

        #endregion
        #endregion

        /// <summary>
        /// Chose taps
        /// </summary>
        static int _chosenTaps = 0;

        /// <summary>
        /// Holds the list of available cards for a level
        /// </summary>
        static List<Card> _chosenCards = new List<Card>();

        /// <summary>
        /// Chosen towers
        /// </summary>
        static List<GameItem> _chosenTowers = new List<GameItem>();

        /// <summary>
        /// The list of available towers
        /// </summary>
        static List<GameItem> _availableTowers = new List<GameItem>();

        /// <summary>
        /// List of towers activated
        /// </summary>
        static List<PortalItem> _activePortals = new List<PortalItem>();



        #region Water

        /// <summary>
        /// Startup Water
        /// </summary>
        static bool _startedWithTransports = false;


        /// <summary>
        /// Active Source Towers
        /// </summary>
        static List<TowerSource> _activeTowerSources = new List<TowerSource>();

        /// <summary>
        /// Active Source Taps
        /// </summary>
        static List<SourceTap> _availableTaps = new List<SourceTap>();


        /// <summary>
        /// Active Source Taps
        /// </summary>
        static List<SourceTap> _activeTaps = new List<SourceTap>();


        /// <summary>
        /// Startup Water
        /// </summary>
        static bool _startedWithTanks = false;

        /// <summary>
        /// Available Water
        /// </summary>
        static int _availableWater = 0;

        static int _maxTankCapacity;
        
        /// <summary>
        /// Active Source Towers
        /// </summary>
        static List<SourceContainer> _activeTanks = new List<SourceContainer>();
        #region UI

        /// <summary>
        /// default warning state.
        /// </summary>
        static bool _hasAlertedOnWaterLevel;
        #endregion
        #endregion




        #region Water - Carriers

        /// <summary>
        /// Startup Water
        /// </summary>
        static bool _startedWithCarriers = false;

        /// <summary>
        /// Active Source Towers
        /// </summary>
        static List<Carrier> _activeCarriers = new List<Carrier>();

        #endregion

        #region Selection

        /// <summary>
        /// Index of the selected tower
        /// </summary>
        static int _selectedTowerIndex;

        /// <summary>
        /// Index of the selected tower card
        /// </summary>
        static int _selectedTowerCardIndex;

        /// <summary>
        /// Index of the selected water source
        /// </summary>
        static int _selectedSourceIndex;

        /// <summary>
        /// Index of the selected tap
        /// </summary>
        static int _selectedTapIndex;

        /// <summary>
        /// Index of the selected tank
        /// </summary>
        static int _selectedTankIndex;

        /// <summary>
        /// Determines if the bomb is selected
        /// </summary>
        static bool _isBombSelected;

        /// <summary>
        /// Determines if the bomb has been dropped
        /// </summary>
        static bool _isDaBombDropped;

        /// <summary>
        /// The tower hit by the bomb
        /// </summary>
        static Tower _daBombed;

        /// <summary>
        /// The bomb
        /// </summary>
        static Reclaimer _daBomb;

        static List<GameItem> _overDraws;

        #endregion

        #region human container/kaptain

        #endregion

        #endregion

        #region Properties

        /// <summary>
        /// Accessor for the random number
        /// </summary>
        public static Random Random
        {
            // Seeded from the low 32 bits of the clock ticks. TileManager seeds its own Random the
            // same way, so two managers created within the same tick produce the same sequence.
            get { return random; }
        }

        /// <summary>
        /// Accessor for the visible energy text
        /// </summary>
        public static string AvailableEnergyText
        {
            // Returns the stored text rather than formatting AvailableEnergy on each read, so it
            // only changes when _availableEnergyText is written.
            get { return _availableEnergyText; }
        }


        /// <summary>
        /// Accessor for the hidden energy amount
        /// </summary>
        public static int AvailableEnergy
        {
            get { return _availableEnergy; }
        }

        /// <summary>
        /// The currently active wind
        /// </summary>
        public static Wind CapturedWind
        {
            get { return _capturedWind; }
        }

        /// <summary>
        /// Gets the list of currently active wind
        /// </summary>
        public static List<Wind> ActiveWind
        {
            // Returns the live list, not a copy. Adding or removing through this accessor changes
            // the manager's own state.
            get { return _activeWind; }
        }

        /// <summary>
        /// Accessor for the collection of active explosions
        /// </summary>
        public static List<Explosion> ActiveExplosions
        {
            get { return _activeExplosions; }
        }

        /// <summary>
        /// Accessor for the projectiles currently being displayed
        /// </summary>
        public static List<Projectile> ActiveProjectiles
        {
            get { return _activeProjectiles; }
        }

        /// <summary>
        /// Accessor for the list of towers that have been built
        /// </summary>
        public static List<GameItem> ActiveTowers
        {
            // Returns the live list of built towers. Callers that change it while iterating it
            // will get an enumeration exception.
            get { return _activeTowers; }
        }

        public static List<AvailableCard> AvailableCards
        {
            // Returns the live list. AvailableCard is a struct, so changing an element means
            // writing the whole element back by index.
            get { return _availableCards; }
        }

        /// <summary>
        /// Accessor for the list of available cards
        /// </summary>
        public static List<Card> ChosenCards
        {
            get { return _chosenCards; }
        }

        /// <summary>
        /// Accessor for the list of chosen towers
        /// </summary>
        public static List<GameItem> ChosenTowers
        {
            get { return _chosenTowers; }
        }

        /// <summary>
        /// Accessor for the list of available towers
        /// </summary>
        public static List<GameItem> AvailableTowers
        {
            get { return _availableTowers; }
        }



        /// <summary>
        /// Accessor for the list of active portals
        /// </summary>
        public static List<PortalItem> ActivePortals
        {
            get { return _activePortals; }
        }



        #region WATER STATES

        /// <summary>
        /// Game was started with transports
        /// </summary>
        public static bool StartedWithTransports
        {
            get { return _startedWithTransports; }
        }


        /// <summary>
        /// Active sources
        /// </summary>
        public static List<TowerSource> ActiveTowerSources
        {
            get { return _activeTowerSources; }
        }


        public static List<SourceTap> AvailableTaps
        {
            get { return _availableTaps; }
        }

        /// <summary>
        /// Active sources
        /// </summary>
        public static List<SourceTap> ActiveTaps
        {
            get { return _activeTaps; }
        }


        /// <summary>
        /// GAme was start with tanks
        /// </summary>
        public static bool StartedWithTanks
        {
            get { return _startedWithTanks; }
        }

        


        /// <summary>
        /// Active sources
        /// </summary>
        public static List<SourceContainer> ActiveTanks
        {
            get { return _activeTanks; }
        }
        #endregion

        #region WATER CARRIER states

        /// <summary>
        /// GAme was start with carriers
        /// </summary>
        public static bool StartedWithCarriers
        {
            get { return _startedWithCarriers; }
        }


        /// <summary>
        /// Active sources
        /// </summary>
        public static List<Carrier> ActiveCarriers
        {
            get { return _activeCarriers; }
        }

        #endregion



        /// <summary>
        /// Holds the index of the selected tower
        /// </summary>
        public static int SelectedTowerIndex
        {
            get { return _selectedTowerIndex; }
        }

        /// <summary>
        /// Holds the index of the selected tower card
        /// </summary>
        public static int SelectedTowerCardIndex
        {
            get { return _selectedTowerCardIndex; }
        }

        /// <summary>
        /// Holds the index of the selected Water Source
        /// </summary>
        public static int SelectedSourceIndex
        {
            get { return _selectedSourceIndex; }
        }

        /// <summary>
        /// Holds the index of the selected tap
        /// </summary>
        public static int SelectedTapIndex
        {
            get { return _selectedTapIndex; }
        }

        /// <summary>
        /// Holds the index of the selected tank
        /// </summary>
        public static int SelectedTankIndex
        {
            get { return _selectedTankIndex; }
        }

        /// <summary>
        /// Determines if the bomb is selected
        /// </summary>
        public static bool IsBombSelected
        {
            get { return _isBombSelected; }
        }


        /// <summary>
        /// Accessor for the status if a bomb is currently deployed
        /// </summary>
        public static bool IsDaBombDropped
        {
            get { return _isDaBombDropped; }
        }

        public static Reclaimer DaBomb
        {
            get { return _daBomb; }
        }

        public static bool IsDaBombAvailable
        {
            // Availability follows from whether a Reclaimer instance is held, not from a separate
            // flag. IsDaBombDropped is tracked on its own and is not tied to this value.
            get { return (_daBomb != null); }
        }

        #endregion

        /// <summary>
        /// Clears all selections.
        /// </summary>
        public static void ClearAllSelected()
        {
            // -1 means nothing is selected, so callers must check for a negative value before
            // indexing a list. The captured wind, the dropped bomb and the bombed tower are left
            // as they are.
            _selectedTankIndex = -1;
            _selectedTowerIndex = -1;
            _selectedTowerCardIndex = -1;
            _selectedTankIndex = -1;
            _selectedTapIndex = -1;
            _selectedSourceIndex = -1;
            _isBombSelected = false;
        }





        static bool _showAward;


        #region Award sshowing code

        private static void doShowAward(GameTime gameTime, SpriteBatch spriteBatch)
        { }


        /// <summary>
        /// Provides a method to show the various cards if the level was completed.
        /// </summary>
        /// <param name="gameTime"></param>
        public static void StartShowAward(GameTime gameTime)
        {
            // gameTime is ignored. This only raises the flag read by ShowAward.
            _showAward = true;
        }

        /// <summary>
        /// Provides a quick state for the show award
        /// </summary>
        public static bool ShowAward
        {
            get { return _showAward; }
        }

        #endregion

        #region player deselect code
        /// <summary>
        /// Deselect all tower cards.
        /// </summary>
        /// <param name="gameTime"></param>
        public static void DeSelectTowerCard(GameTime gameTime)
        {
            _selectedTowerCardIndex = -1;
        }


        /// <summary>
        /// Deselect all towers.
        /// </summary>
        /// <param name="gameTime"></param>
        public static void DeSelectTower(GameTime gameTime)
        {
            _selectedTowerIndex = -1;
        }


        /// <summary>
        /// Deselect the tank.
        /// </summary>
        /// <param name="gameTime"></param>
        public static void DeSelectTank(GameTime gameTime)
        {
            _selectedTankIndex = -1;
        }


        /// <summary>
        /// Check if we have capacity.
        /// </summary>
        public static bool HasTankCapacity
        {
            // The comparison is strict, so a level is full when the water equals the capacity. For
            // example, capacity 100 with 100 water gives false and 99 gives true. Both values
            // start at 0, so this is false until a capacity is set.
            get { return (_maxTankCapacity > _availableWater); }
        }

        /// <summary>
        /// Deselect the tap.
        /// </summary>
        /// <param name="gameTime"></param>
        public static void DeSelectTap(GameTime gameTime)
        {
            _selectedTapIndex = -1;
        }


        /// <summary>
        /// Captures the given wind.
        /// </summary>
        /// <param name="gameTime"></param>
        public static void CaptureWind(GameTime gameTime, Wind wind)
        {
            // Replaces any previously captured wind. The wind is not added to ActiveWind here.
            _capturedWind = wind;
        }

        /// <summary>
        /// Select the bomb.
        /// </summary>
        /// <param name="gameTime"></param>
        public static void SelectBomb(GameTime gameTime)
        {
            // Does not clear the tower, tank, tap or source selections, so several selections can
            // be live at once.
            _isBombSelected = true;
        }

        /// <summary>
        /// De-select the bomb.
        /// </summary>
        /// <param name="gameTime"></param>
        public static void DeSelectBomb(GameTime gameTime)
        {
            _isBombSelected = false;
        }


        #endregion

        protected static int _reclaimedAmount = 0;
        protected static bool _hasReclaimedResources;
        protected static int _capturedWindId;
        protected static int daBombedId;
        /// <summary>
        /// Read-only outside the class. Only code inside the class hierarchy can change
        /// _reclaimedAmount.
        /// </summary>
        public static int ReclaimedAmount
        {
            get { return _reclaimedAmount; }
        }

        #region Tower management code
        /// <summary>
        /// Constructs the selected tower on the current level in the specified Position.
        /// </summary>
        /// <param name="gameTime"></param>
        public static void Construct(GameTime gameTime, BaseItem item) 
        { }


        /// <summary>
        /// Picks up a tower and returns it back to the player's collection
        /// </summary>
        /// <param name="gameTime"></param>
        /// <param name="towerId">Id of tower to remove</param>
        public static void Pickup(GameTime gameTime, int towerId) 
        { }


        /// <summary>
        ///  Destroy the selected tower on the current level in the specified Position.
        /// </summary>
        /// <param name="gameTime"></param>
        public static void Destroy(GameTime gameTime, int towerId) 
        { }
        #endregion

        #region Game play

        /// <summary>
        /// Accessor for the water the tanks hold
        /// </summary>
        public static int AvailableWater
        {
            get { return _availableWater; }
        }

        /// <summary>
        /// Readies the manager for a challenge: nothing is built or flies, and no water or energy
        /// is held.
        /// </summary>
        public static void LoadContent()
        {
            End();
            _availableEnergy = 0;
            _availableEnergyText = "0";
            _availableEnergyUpdated = false;
            _availableWater = 0;
            _maxTankCapacity = 0;
            _hasAlertedOnWaterLevel = false;
            _isFreebieUsed = false;
            _reclaimedAmount = 0;
            _hasReclaimedResources = false;
        }

        /// <summary>
        /// The challenge starts with nothing selected and no award showing.
        /// </summary>
        public static void Start()
        {
            ClearAllSelected();
            _showAward = false;
        }

        /// <summary>
        /// Runs what is built and what flies: a tower or wind that is done is removed, and so is a
        /// projectile or an explosion that is complete.
        /// </summary>
        public static void Update(GameTime gameTime)
        {
            updateItems(_activeTowers, gameTime);
            updateItems(_activeWind, gameTime);
            foreach (Projectile projectile in _activeProjectiles.ToArray())
            {
                projectile.Update(gameTime);
                if (projectile.IsComplete)
                {
                    projectile.Term();
                    _activeProjectiles.Remove(projectile);
                }
            }
            foreach (Explosion explosion in _activeExplosions.ToArray())
            {
                explosion.Update(gameTime);
                if (explosion.IsComplete)
                {
                    _activeExplosions.Remove(explosion);
                }
            }
        }

        private static void updateItems<T>(List<T> items, GameTime gameTime) where T : GameItem
        {
            foreach (T item in items.ToArray())
            {
                item.Update(gameTime);
                if (item.CanTerm)
                {
                    item.Term();
                    items.Remove(item);
                }
            }
        }

        /// <summary>
        /// Draws the towers, the wind and the projectiles, in map space.
        /// </summary>
        public static void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            foreach (GameItem tower in _activeTowers)
            {
                tower.Draw(gameTime, spriteBatch);
            }
            foreach (Wind wind in _activeWind)
            {
                wind.Draw(gameTime, spriteBatch);
            }
            foreach (Projectile projectile in _activeProjectiles)
            {
                projectile.Draw(gameTime, spriteBatch);
            }
        }

        /// <summary>
        /// Freezes the projectiles in flight and the cards' timers.
        /// </summary>
        public static void Pause(GameTime gameTime)
        {
            foreach (Projectile projectile in _activeProjectiles)
            {
                projectile.Pause(gameTime);
            }
            foreach (Card card in _chosenCards)
            {
                card.Pause(gameTime);
            }
        }

        public static void Continue(GameTime gameTime)
        {
            foreach (Projectile projectile in _activeProjectiles)
            {
                projectile.Continue(gameTime);
            }
            foreach (Card card in _chosenCards)
            {
                card.Continue(gameTime);
            }
        }

        /// <summary>
        /// Ends what was built and what flies, and forgets it with the captured wind and the bomb.
        /// </summary>
        public static void End()
        {
            foreach (GameItem tower in _activeTowers)
            {
                tower.Term();
            }
            foreach (Wind wind in _activeWind)
            {
                wind.Term();
            }
            foreach (Projectile projectile in _activeProjectiles)
            {
                projectile.Term();
            }
            _activeTowers.Clear();
            _activeWind.Clear();
            _activeProjectiles.Clear();
            _activeExplosions.Clear();
            _activePortals.Clear();
            _activeTowerSources.Clear();
            _availableTaps.Clear();
            _activeTaps.Clear();
            _activeTanks.Clear();
            _activeCarriers.Clear();
            _capturedWind = null;
            _daBomb = null;
            _daBombed = null;
            _isDaBombDropped = false;
            _isBombSelected = false;
        }

        /// <summary>
        /// Lets the cards go of their graphics; they can load them again.
        /// </summary>
        public static void ReleaseResources()
        {
            foreach (Card card in _chosenCards)
            {
                card.Term();
            }
            if (_awardCards != null)
            {
                foreach (Card card in _awardCards)
                {
                    card.Term();
                }
            }
        }
        #endregion

        #region Misc code

        public static void Load(XmlReader xmlReader)
        {
        }

        public static void Save(XmlWriter writer)
        {
        }

        #endregion
    }
}

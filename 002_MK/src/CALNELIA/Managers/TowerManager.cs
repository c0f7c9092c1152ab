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

        /// <summary>
        /// The kardz the challenge awards, in a row over the top of the map.
        /// </summary>
        private static void doShowAward(GameTime gameTime, SpriteBatch spriteBatch)
        {
            float scale = 0.75f;
            int width = (int)(Card.Size.X * scale) + 16;
            Vector2 position = new Vector2((TileManager.Map.MapData.GameArea.Width - _awardCards.Count * width) / 2, 16);
            foreach (Card card in _awardCards)
            {
                card.Draw(spriteBatch, position, scale, true, gameTime);
                position.X += width;
            }
        }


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

        /// <summary>
        /// The kardz the challenge awards when it is won.
        /// </summary>
        public static List<Card> AwardCards
        {
            get { return _awardCards; }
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
        /// Selects the chosen card of that index, counted round the cards, and not the bomb.
        /// </summary>
        public static void SelectTowerCard(GameTime gameTime, int index)
        {
            if (_chosenCards.Count == 0)
            {
                return;
            }
            _selectedTowerCardIndex = (index % _chosenCards.Count + _chosenCards.Count) % _chosenCards.Count;
            _isBombSelected = false;
        }

        /// <summary>
        /// The chosen card selected, or null.
        /// </summary>
        public static Card SelectedTowerCard
        {
            get { return _selectedTowerCardIndex >= 0 && _selectedTowerCardIndex < _chosenCards.Count ? _chosenCards[_selectedTowerCardIndex] : null; }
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
            _capturedWindId = wind.Id;
            wind.Capture(gameTime);
            _activeWind.Remove(wind);
        }

        /// <summary>
        /// The captured wind is dropped on a wind mill, which pumps while the wind lasts.
        /// </summary>
        public static void DropWind(GameTime gameTime, SourceTap tap)
        {
            if (_capturedWind == null || !tap.NeedsWind)
                return;
            _capturedWind.Drop(gameTime, tap.GameTile);
            _activeWind.Add(_capturedWind);
            _capturedWind = null;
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
        /// A cycle of the built towers: the taps pump, the shooters and launchers fire.
        /// </summary>
        private const int _CYCLE_TIME = 1000;

        /// <summary>
        /// Milliseconds DaBomb takes to reclaim what it was dropped on.
        /// </summary>
        private const int _DABOMB_WAIT_TIME = 500;

        /// <summary>
        /// Milliseconds a tumbler spins before it lands on a kard.
        /// </summary>
        private const int _TUMBLER_SPIN_TIME = 2000;

        /// <summary>
        /// Water a shot or a throw takes from the tanks.
        /// </summary>
        private const int _WATER_PER_SHOT = 1;

        /// <summary>
        /// Seconds a launcher's projectile flies.
        /// </summary>
        private const float _FLIGHT_TIME = 1f;

        private const string _CARD_TEXTURE_NAME = "Cards\\Kard";
        private const string _DABOMB_CONTENT_NAME = "DaBomb";
        private const string _PROJECTILE_CONTENT_NAME = "WaterBall";
        private const string _WIND_CONTENT_NAME = "Wind";

        /// <summary>
        /// Milliseconds between two winds, while a wind mill needs one.
        /// </summary>
        private const int _WIND_WAIT_TIME = 4000;

        static ThresholdCounters _counters = new ThresholdCounters();
        static string COUNTER_NAME_CYCLE_WAIT = "CYCLE_WAIT";
        static string COUNTER_NAME_DABOMB_WAIT = "DABOMB_WAIT";
        static string COUNTER_NAME_WIND_WAIT = "WIND_WAIT";

        /// <summary>
        /// The energy a kard costs to construct: its Powerable attribute.
        /// </summary>
        public static int GetEnergyCost(BaseItem item)
        {
            return getAttributeValue(item, ItemAttribute.ItemAttributeType.Powerable);
        }

        private static int getAttributeValue(BaseItem item, ItemAttribute.ItemAttributeType type)
        {
            ItemAttributeRange attribute = item.GetItemAttribute(type);
            return attribute == null ? 0 : attribute.Range.Minimum;
        }

        private static int getStatisticValue(GameItem item, ItemStatistic.ItemStatisticType type)
        {
            ItemStatisticStatus status = item.GetStatisticStatus(type);
            return status == null ? 0 : status.CurrentValue;
        }

        /// <summary>
        /// A card of the kard: its name, its energy cost under it, and the cool-down its
        /// Rechargeable attribute gives.
        /// </summary>
        public static Card CreateCard(BaseItem item)
        {
            Card card = new Card(item.Name, GetEnergyCost(item).ToString());
            setCardTextures(card);
            setKard(card, item);
            card.CanSelect = true;
            card.CanChoose = true;
            return card;
        }

        private static void setCardTextures(Card card)
        {
            card.Font = FontManager.GetFont(FontManager.HudDetailFontIndex);
            card.SetCanSelectTexture(_CARD_TEXTURE_NAME);
            card.SetCannotSelectTexture(_CARD_TEXTURE_NAME);
            card.SetCoolDownTexture(_CARD_TEXTURE_NAME);
            card.SetLockedTexture(_CARD_TEXTURE_NAME);
        }

        private static void setKard(Card card, BaseItem item)
        {
            card.Item = item;
            card.Text = item.Name;
            card.SubText = GetEnergyCost(item).ToString();
            card.RechargeTime = getAttributeValue(item, ItemAttribute.ItemAttributeType.Rechargeable);
        }

        /// <summary>
        /// The item a kard makes in play, by its type: a weapon whose throws explode is a launcher.
        /// </summary>
        private static GameItem createItem(BaseItem item)
        {
            switch (item.TypeOfItem)
            {
                case BaseItem.ItemType.Tap:
                    return new SourceTap(item);
                case BaseItem.ItemType.Source:
                    return new TowerSource(item);
                case BaseItem.ItemType.Container:
                    return new SourceContainer(item);
                case BaseItem.ItemType.Weapon:
                    if (item.GetItemAttribute(ItemAttribute.ItemAttributeType.Explodable) != null)
                        return new Launcher(item);
                    return new Shooter(item);
                case BaseItem.ItemType.Block:
                    return new LaneBlock(item);
                case BaseItem.ItemType.Wind:
                    return new Wind(item);
                default:
                    return null;
            }
        }

        private static Card getSelectedCard(BaseItem item)
        {
            Card card = SelectedTowerCard;
            return card != null && card.Item == item ? card : null;
        }

        private static TowerSource getSourceAt(Point gameTile)
        {
            return _activeTowerSources.Find(delegate(TowerSource source) { return source.GameTile == gameTile; });
        }

        /// <summary>
        /// The tower standing on the tile, or null.
        /// </summary>
        public static GameItem GetTowerAt(Point gameTile)
        {
            return _activeTowers.Find(delegate(GameItem tower) { return tower.GameTile == gameTile; });
        }

        /// <summary>
        /// Whether the item may be built on the tile: never where the map is blocked or on the
        /// home base; a tap only on a source not yet tapped, anything else only on a tile with no
        /// source and no tower.
        /// </summary>
        public static bool CanConstructOn(GameItem item, Point gameTile)
        {
            Map map = TileManager.Map.MapData;
            if (map.IsBlocked(gameTile) || map.HomeArea.Contains(TileManager.GetPosition(gameTile)))
                return false;
            TowerSource source = getSourceAt(gameTile);
            if (item is SourceTap)
                return source != null && !source.IsTapped;
            return source == null && GetTowerAt(gameTile) == null;
        }

        private static void place(GameItem item, Point gameTile)
        {
            item.SetGameTile(gameTile);
            item.SetPosition(TileManager.GetPosition(gameTile));
        }

        /// <summary>
        /// Constructs the selected tower on the current level in the specified Position.
        /// </summary>
        /// <remarks>
        /// The position is the HUD's selected tile. DaBomb is dropped there instead. A kard is
        /// built when its card can be chosen, the energy it costs is there and the tile takes it;
        /// the cost is paid, and the card cools down, or spins again when it is a tumbler.
        /// </remarks>
        /// <param name="gameTime"></param>
        public static void Construct(GameTime gameTime, BaseItem item) 
        {
            Point gameTile = HudManager.SelectedGameTilePoint;
            if (item.TypeOfItem == BaseItem.ItemType.Reclaimer)
            {
                dropDaBomb(gameTime, gameTile);
                return;
            }

            Card card = getSelectedCard(item);
            int cost = GetEnergyCost(item);
            if ((card != null && !card.CanChoose) || cost > _availableEnergy)
                return;
            GameItem tower = createItem(item);
            if (tower == null || !CanConstructOn(tower, gameTile))
                return;

            tower.Init();
            place(tower, gameTile);
            addTower(gameTime, tower);
            updateAvailableEnergy(-cost);
            if (card != null)
            {
                card.Choose(gameTime);
                if (card is CardTumbler)
                    ((CardTumbler)card).StartSpin(gameTime, _TUMBLER_SPIN_TIME);
                else
                    card.StartCoolDown(gameTime, card.RechargeTime);
            }
        }

        /// <summary>
        /// A tap taps the source under it; a tank adds its capacity.
        /// </summary>
        private static void addTower(GameTime gameTime, GameItem tower)
        {
            _activeTowers.Add(tower);
            SourceTap tap = tower as SourceTap;
            if (tap != null)
            {
                getSourceAt(tower.GameTile).Tap(gameTime, tap);
                _activeTaps.Add(tap);
            }
            SourceContainer tank = tower as SourceContainer;
            if (tank != null)
            {
                _activeTanks.Add(tank);
                _maxTankCapacity += tank.Capacity;
            }
        }

        /// <summary>
        /// A tap leaves its source; a tank takes its capacity, and what water no longer fits, away.
        /// </summary>
        private static void removeTower(GameTime gameTime, GameItem tower)
        {
            _activeTowers.Remove(tower);
            SourceTap tap = tower as SourceTap;
            if (tap != null)
            {
                _activeTaps.Remove(tap);
                getSourceAt(tower.GameTile).UnTap(gameTime);
            }
            SourceContainer tank = tower as SourceContainer;
            if (tank != null)
            {
                _activeTanks.Remove(tank);
                _maxTankCapacity -= tank.Capacity;
                _availableWater = Math.Min(_availableWater, _maxTankCapacity);
            }
            tower.Term();
        }

        private static void updateAvailableEnergy(int amount)
        {
            _availableEnergy += amount;
            _availableEnergyUpdated = true;
            SessionManager.UpdateGameEnergy(amount);
        }

        /// <summary>
        /// Picks up a tower and returns it back to the player's collection
        /// </summary>
        /// <remarks>
        /// Its energy comes back as much as is left of it: its cost times what remains of its
        /// Durability.
        /// </remarks>
        /// <param name="gameTime"></param>
        /// <param name="towerId">Id of tower to remove</param>
        public static void Pickup(GameTime gameTime, int towerId) 
        {
            GameItem tower = _activeTowers.Find(delegate(GameItem item) { return item.Id == towerId; });
            if (tower == null)
                return;
            int reclaimed = GetEnergyCost(tower.ItemContent);
            ItemStatisticStatus durability = tower.GetStatisticStatus(ItemStatistic.ItemStatisticType.Durability);
            if (durability != null && durability.Value > 0)
                reclaimed = reclaimed * durability.CurrentValue / durability.Value;
            removeTower(gameTime, tower);
            _reclaimedAmount += reclaimed;
            _hasReclaimedResources = true;
            updateAvailableEnergy(reclaimed);
        }


        /// <summary>
        ///  Destroy the selected tower on the current level in the specified Position.
        /// </summary>
        public static void Destroy(GameTime gameTime, int towerId) 
        {
            GameItem tower = _activeTowers.Find(delegate(GameItem item) { return item.Id == towerId; });
            if (tower != null)
                removeTower(gameTime, tower);
        }

        private static Reclaimer createDaBomb()
        {
            Reclaimer daBomb = new Reclaimer(ContentCacheManager.GetItemContent(_DABOMB_CONTENT_NAME));
            daBomb.Init();
            return daBomb;
        }

        /// <summary>
        /// DaBomb goes off on the item on the tile, one that may be reclaimed (a shield or a
        /// Reclaimable only when it says so); it is picked up when the bomb has done.
        /// </summary>
        private static void dropDaBomb(GameTime gameTime, Point gameTile)
        {
            if (!IsDaBombAvailable || _isDaBombDropped)
                return;
            GameItem item = GetTowerAt(gameTile);
            Reclaimable reclaimable = item as Reclaimable;
            Shield shield = item as Shield;
            if (item == null || (reclaimable != null && !reclaimable.CanReclaim) || (shield != null && !shield.CanReclaim))
                return;

            _daBombed = item as Tower;
            daBombedId = item.Id;
            place(_daBomb, gameTile);
            _daBomb.StartReclaim(gameTime);
            _isDaBombDropped = true;
            _counters.Start(COUNTER_NAME_DABOMB_WAIT, gameTime, _DABOMB_WAIT_TIME);
        }

        /// <summary>
        /// While a wind mill needs wind and none flies or is captured, a wind blows in from the
        /// far end of a lane (between the map's border rows) and glides across it.
        /// </summary>
        private static void handleWindWaitStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
            GameTime gameTime = gameModificationArgs.Value;
            bool isWindNeeded = _activeTaps.Exists(delegate(SourceTap tap) { return tap.NeedsWind; });
            if (isWindNeeded && _capturedWind == null && !_activeWind.Exists(delegate(Wind wind) { return !wind.IsDropped; }))
            {
                Point dimensions = TileManager.Map.MapData.MapDimensions;
                int lane = random.Next(1, dimensions.Y - 1);
                Wind wind = (Wind)createItem(ContentCacheManager.GetItemContent(_WIND_CONTENT_NAME));
                wind.Init();
                place(wind, new Point(dimensions.X - 1, lane));
                wind.StartGlide(gameTime, TileManager.GetPosition(new Point(0, lane)));
                _activeWind.Add(wind);
            }
            _counters.Start(COUNTER_NAME_WIND_WAIT, gameTime, _WIND_WAIT_TIME);
        }

        private static void handleDaBombWaitStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
            Pickup(gameModificationArgs.Value, daBombedId);
            _daBombed = null;
            _isDaBombDropped = false;
            _isBombSelected = false;
            _daBomb.Term();
            _daBomb = createDaBomb();
        }

        /// <summary>
        /// Each cycle the taps pump and the shooters and launchers that have started fire.
        /// </summary>
        private static void handleCycleWaitStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
            GameTime gameTime = gameModificationArgs.Value;
            pump(gameTime);
            foreach (GameItem tower in _activeTowers.ToArray())
            {
                if (tower.IsStarting || tower.IsDestroyed)
                    continue;
                if (tower is Launcher)
                    launch(gameTime, (Launcher)tower);
                else if (tower is Shooter)
                    shoot(gameTime, (Shooter)tower);
            }
            _counters.Start(COUNTER_NAME_CYCLE_WAIT, gameTime, _CYCLE_TIME);
        }

        /// <summary>
        /// A tap takes as much water as its Energy from its source, as much as the source holds
        /// and the tanks can take; the water pumped into the tanks makes as much energy. Full
        /// tanks make none.
        /// </summary>
        private static void pump(GameTime gameTime)
        {
            foreach (SourceTap tap in _activeTaps)
            {
                Wind wind = _activeWind.Find(delegate(Wind item) { return item.IsDropped && item.GameTile == tap.GameTile; });
                if (tap.IsStarting || (tap.NeedsWind && wind == null))
                    continue;
                TowerSource source = getSourceAt(tap.GameTile);
                int amount = Math.Min(getStatisticValue(tap, ItemStatistic.ItemStatisticType.Energy),
                    Math.Min(source.EnergyLevel, _maxTankCapacity - _availableWater));
                if (amount <= 0)
                    continue;
                source.GetStatisticStatus(ItemStatistic.ItemStatisticType.Energy).UpdateStatisticsValue(source.EnergyLevel - amount);
                _availableWater += amount;
                updateAvailableEnergy(amount);
                if (wind != null)
                    wind.Damage(gameTime, 1);
            }
        }

        private static Point getGameTile(GameCharacter character)
        {
            Point tileSize = TileManager.Map.ScaledGameTileSize;
            return TileManager.GetGameTile(character.Position + new Vector2(tileSize.X / 2, tileSize.Y / 2));
        }

        /// <summary>
        /// The solution of a shooter: the nearest walking katz in its lane, on its tile or at
        /// most its EffectiveRange tiles ahead of it; null when there is none.
        /// </summary>
        private static TargetingSolution getTargetingSolution(Shooter shooter)
        {
            int range = getAttributeValue(shooter.ItemContent, ItemAttribute.ItemAttributeType.EffectiveRange);
            TargetingSolution solution = null;
            foreach (GameCharacter katz in CharacterManager.Characters)
            {
                Point tile = getGameTile(katz);
                int distance = tile.X - shooter.GameTile.X;
                if (katz.IsFlying || katz.IsDestroyed || tile.Y != shooter.GameTile.Y || distance < 0 || distance > range)
                    continue;
                if (solution == null || distance < solution.TargetDistance)
                {
                    solution = new TargetingSolution();
                    solution.SetTarget(katz);
                    solution.SetTargetDistance(distance);
                    solution.SetInitialPosition(shooter.Position);
                    solution.SetMaximumRange(range);
                }
            }
            return solution;
        }

        /// <summary>
        /// A shot soaks the katz targeted by its MaxDamagePerHit; it takes water from the tanks.
        /// </summary>
        private static void shoot(GameTime gameTime, Shooter shooter)
        {
            TargetingSolution solution = getTargetingSolution(shooter);
            if (solution == null || _availableWater < _WATER_PER_SHOT)
                return;
            _availableWater -= _WATER_PER_SHOT;
            ((GameCharacter)solution.Target).Damage(gameTime, -getStatisticValue(shooter, ItemStatistic.ItemStatisticType.MaxDamagePerHit));
        }

        /// <summary>
        /// The solution of a launcher: the nearest flying katz within its EffectiveRange tiles,
        /// thrown at where it will be when the projectile comes down, a flight later.
        /// </summary>
        private static TargetingSolution getTargetingSolution(Launcher launcher)
        {
            Point tileSize = TileManager.Map.ScaledGameTileSize;
            int range = getAttributeValue(launcher.ItemContent, ItemAttribute.ItemAttributeType.EffectiveRange) * tileSize.X;
            GameCharacter target = null;
            foreach (GameCharacter katz in CharacterManager.Characters)
            {
                float distance = Vector2.Distance(katz.Position, launcher.Position);
                if (katz.IsFlying && !katz.IsDestroyed && distance <= range
                    && (target == null || distance < Vector2.Distance(target.Position, launcher.Position)))
                    target = katz;
            }
            if (target == null)
                return null;

            float gravity = launcher.Gravity * tileSize.Y;
            Vector2 offset = target.Position + target.Movement.Velocity * _FLIGHT_TIME - launcher.Position;
            TargetingSolution solution = new TargetingSolution();
            solution.SetTarget(target);
            solution.SetTargetDistance(offset.Length());
            solution.SetInitialPosition(launcher.Position);
            solution.SetGravity(gravity);
            solution.SetInitialVelocity(new Vector2(offset.X / _FLIGHT_TIME, offset.Y / _FLIGHT_TIME - gravity * _FLIGHT_TIME / 2));
            solution.SetProjectedAngleRadians((float)Math.Atan2(-solution.InitialVelocity.Y, solution.InitialVelocity.X));
            solution.SetMaximumRange(range * 2);
            return solution;
        }

        /// <summary>
        /// A launcher with no projectile in flight throws one at its target; it takes water from
        /// the tanks.
        /// </summary>
        private static void launch(GameTime gameTime, Launcher launcher)
        {
            if (_activeProjectiles.Exists(delegate(Projectile flying) { return flying.LauncherId == launcher.Id; }))
                return;
            TargetingSolution solution = getTargetingSolution(launcher);
            if (solution == null || _availableWater < _WATER_PER_SHOT)
                return;
            _availableWater -= _WATER_PER_SHOT;

            Projectile projectile = new Projectile(ContentCacheManager.GetItemContent(_PROJECTILE_CONTENT_NAME));
            projectile.LauncherId = launcher.Id;
            projectile.Init();
            projectile.SetInitialGameTile(launcher.GameTile);
            projectile.Launch(gameTime, solution, solution.InitialPosition + new Vector2(solution.InitialVelocity.X * _FLIGHT_TIME,
                solution.InitialVelocity.Y * _FLIGHT_TIME + solution.Gravity * _FLIGHT_TIME * _FLIGHT_TIME / 2));
            _activeProjectiles.Add(projectile);
        }

        /// <summary>
        /// Where a projectile comes down it explodes the way its launcher's Explodable attribute
        /// says; the katz on the tiles of the explosion are soaked by the projectile's
        /// MaxDamagePerHit.
        /// </summary>
        private static void explode(GameTime gameTime, Projectile projectile)
        {
            GameItem launcher = _activeTowers.Find(delegate(GameItem tower) { return tower.Id == projectile.LauncherId; });
            Explosion.ExplosionTypeOptions explosionType = launcher == null ? Explosion.ExplosionTypeOptions.NONE
                : (Explosion.ExplosionTypeOptions)getAttributeValue(launcher.ItemContent, ItemAttribute.ItemAttributeType.Explodable);
            Point tileSize = TileManager.Map.ScaledGameTileSize;
            Explosion explosion = new Explosion(projectile.ItemContent, TileManager.GetGameTile(projectile.CurrentPosition
                + new Vector2(tileSize.X / 2, tileSize.Y / 2)), explosionType);
            explosion.LauncherId = projectile.LauncherId;
            explosion.Init();
            ItemStatisticRange damage = projectile.ItemContent.GetItemStatistic(ItemStatistic.ItemStatisticType.MaxDamagePerHit);
            int amount = damage == null ? 0 : damage.Range.GenerateValue(random);
            explosion.Exploded += delegate(object sender, EventArgs args)
            {
                foreach (GameCharacter katz in CharacterManager.Characters)
                {
                    Point tile = getGameTile(katz);
                    if (!katz.IsDestroyed && explosion.ExplodePoints.Exists(delegate(ExplosionPoint point) { return point.GameTile == tile; }))
                        katz.Damage(gameTime, -amount);
                }
            };
            _activeExplosions.Add(explosion);
        }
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
        /// Accessor for the water the tanks can hold
        /// </summary>
        public static int MaxTankCapacity
        {
            get { return _maxTankCapacity; }
        }

        /// <summary>
        /// Readies the manager for a challenge: nothing is built or flies, and no water or energy
        /// is held. The challenge's map items lie on the map (a tank among them stands built from
        /// the start), its cards are dealt (chosen on the tower select screen, tumblers, or else
        /// its starting kardz) and its awards are ready.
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

            Challenge challenge = SessionManager.CurrentSession.CurrentChallenge.ChallengeData;
            foreach (MapContent mapItem in challenge.MapItems)
            {
                if (mapItem.MapContentName != TileManager.Map.MapData.Name)
                    continue;
                GameItem item = createItem(ContentCacheManager.GetItemContent(mapItem.ContentName));
                TowerSource source = item as TowerSource;
                if (source != null)
                {
                    source.Init();
                    place(source, mapItem.MapPosition);
                    _activeTowerSources.Add(source);
                }
                else if (item is SourceContainer)
                {
                    item.Init();
                    place(item, mapItem.MapPosition);
                    addTower(null, item);
                }
            }

            if (challenge.ItemSelectionMethod == Challenge.ItemSelectionMethodOptions.TUMBLER)
            {
                _chosenCards.Clear();
                for (int i = 0; i < challenge.SlotsAvailableForInventory; i++)
                {
                    CardTumbler tumbler = new CardTumbler();
                    setCardTextures(tumbler);
                    tumbler.SpinStop += handleTumblerSpinStop;
                    _chosenCards.Add(tumbler);
                }
            }
            else if (challenge.ItemSelectionMethod == Challenge.ItemSelectionMethodOptions.NONE)
            {
                _chosenCards.Clear();
                foreach (ContentNameCount kard in challenge.StartingItems)
                {
                    if (_chosenCards.Count < challenge.SlotsAvailableForInventory)
                        _chosenCards.Add(CreateCard(ContentCacheManager.GetItemContent(kard.ContentName)));
                }
            }
            foreach (Card card in _chosenCards)
            {
                card.ReloadTextures();
            }

            _awardCards = new List<Card>();
            foreach (ContentNameCount award in challenge.RewardEntries)
            {
                _awardCards.Add(CreateCard(ContentCacheManager.GetItemContent(award.ContentName)));
            }
        }

        /// <summary>
        /// A tumbler lands on one of the challenge's starting kardz, at random.
        /// </summary>
        private static void handleTumblerSpinStop(object sender, EventArgs e)
        {
            List<ContentNameCount> kardz = SessionManager.CurrentSession.CurrentChallenge.ChallengeData.StartingItems;
            setKard((Card)sender, ContentCacheManager.GetItemContent(kardz[random.Next(kardz.Count)].ContentName));
        }

        /// <summary>
        /// The challenge starts with the first card selected, no award showing, the challenge's
        /// energy, DaBomb ready, the tumblers spinning and the towers' cycle counting.
        /// </summary>
        public static void Start()
        {
            ClearAllSelected();
            _showAward = false;
            if (_chosenCards.Count > 0)
            {
                _selectedTowerCardIndex = 0;
            }
            _availableEnergy = SessionManager.CurrentSession.CurrentChallenge.GameEnergy;
            _availableEnergyUpdated = true;
            _daBomb = createDaBomb();
            foreach (Card card in _chosenCards)
            {
                if (card is CardTumbler)
                    ((CardTumbler)card).StartSpin(null, _TUMBLER_SPIN_TIME);
            }
            _counters = new ThresholdCounters();
            _counters.Add(COUNTER_NAME_CYCLE_WAIT, handleCycleWaitStop);
            _counters.Add(COUNTER_NAME_DABOMB_WAIT, handleDaBombWaitStop);
            _counters.Add(COUNTER_NAME_WIND_WAIT, handleWindWaitStop);
            _counters.Start(COUNTER_NAME_CYCLE_WAIT, null, _CYCLE_TIME);
            _counters.Start(COUNTER_NAME_WIND_WAIT, null, _WIND_WAIT_TIME);
        }

        /// <summary>
        /// Runs what is built and what flies: a tower that is done or destroyed is removed, and so
        /// is wind that is done, a projectile or an explosion that is complete; a projectile
        /// explodes where it comes down. The cards count, and can be selected while their energy
        /// is there.
        /// </summary>
        public static void Update(GameTime gameTime)
        {
            _counters.Update(gameTime);
            foreach (Card card in _chosenCards)
            {
                card.Update(gameTime);
                BaseItem kard = card.Item as BaseItem;
                card.CanSelect = kard != null && GetEnergyCost(kard) <= _availableEnergy;
            }
            if (_availableEnergyUpdated)
            {
                _availableEnergyText = _availableEnergy.ToString();
                _availableEnergyUpdated = false;
            }

            foreach (TowerSource source in _activeTowerSources)
            {
                source.Update(gameTime);
            }
            foreach (GameItem tower in _activeTowers.ToArray())
            {
                tower.Update(gameTime);
                if (tower.CanTerm || tower.IsDestroyed)
                {
                    Destroy(gameTime, tower.Id);
                }
            }
            updateItems(_activeWind, gameTime);
            if (_isDaBombDropped)
            {
                _daBomb.Update(gameTime);
            }
            foreach (Projectile projectile in _activeProjectiles.ToArray())
            {
                bool hasImpacted = projectile.HasImpacted;
                projectile.Update(gameTime);
                if (!hasImpacted && projectile.HasImpacted)
                {
                    explode(gameTime, projectile);
                }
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
                if (item.CanTerm || item.IsDestroyed)
                {
                    item.Term();
                    items.Remove(item);
                }
            }
        }

        /// <summary>
        /// Draws the sources, the towers, the wind, the projectiles and DaBomb, in map space, and
        /// the awards over them once the challenge is won.
        /// </summary>
        public static void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            foreach (TowerSource source in _activeTowerSources)
            {
                source.Draw(gameTime, spriteBatch);
            }
            foreach (GameItem tower in _activeTowers)
            {
                tower.Draw(gameTime, spriteBatch);
            }
            foreach (Wind wind in _activeWind)
            {
                wind.Draw(gameTime, spriteBatch);
            }
            if (_capturedWind != null)
            {
                _capturedWind.SetPosition(TileManager.GetPosition(HudManager.SelectedGameTilePoint));
                _capturedWind.Draw(gameTime, spriteBatch);
            }
            foreach (Projectile projectile in _activeProjectiles)
            {
                projectile.Draw(gameTime, spriteBatch);
            }
            if (_isDaBombDropped)
            {
                _daBomb.Draw(gameTime, spriteBatch);
            }
            if (_showAward)
            {
                doShowAward(gameTime, spriteBatch);
            }
        }

        /// <summary>
        /// Freezes the towers' cycle, the projectiles in flight and the cards' timers.
        /// </summary>
        public static void Pause(GameTime gameTime)
        {
            _counters.Pause(gameTime);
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
            _counters.Continue(gameTime);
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
        /// Ends what was built and what flies, and forgets it with the sources, the captured wind
        /// and the bomb.
        /// </summary>
        public static void End()
        {
            _counters.Term(null);
            foreach (GameItem tower in _activeTowers)
            {
                tower.Term();
            }
            foreach (TowerSource source in _activeTowerSources)
            {
                source.Term();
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

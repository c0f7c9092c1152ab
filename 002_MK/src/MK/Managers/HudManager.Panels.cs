/*
 * Lays out, draws and drives the part of the HUD around the map. LoadContent takes the HUD
 * textures from the lasting content pool, sizes the panels from the current map's game area, and
 * sets up the threshold counters; it must run before Start, Update and Draw, which all use those
 * counters or that layout. Start resets the HUD's flags and puts the cursor on the map. Each
 * frame, Update runs the counters, whose stop handlers end the waits, and builds the end caption
 * once the challenge is completing. HandleInput moves the cursor and acts on the tile, and Draw
 * paints the panels, then the cursor, then one overlay: the end caption, the HERD alert or the
 * assists.
 */
using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MK.Common;
using RALLARIO.Common.Define.Content;

namespace MK.Managers
{
    /// <summary>
    /// The HUD's panels, its texts and messages over the map, and the cursor on the map.
    /// </summary>
    public partial class HudManager
    {
        #region Local "final" constants
        /// <summary>
        /// Drawn as they stand: the pause legend beside the B button, the DaBomb legend on its
        /// panel, and the captions on the energy and reclaim panels.
        /// </summary>
        private const String LEGEND_PAUSE = "Pause";
        private const String LEGEND_DABOMB = "DaBomb";
        private const String LABEL_ENERGY = "Energy";
        private const String LABEL_WATER = "Water";
        private const String LABEL_RECLAIMED = "Reclaimed";

        /// <summary>
        /// Shades of the panels; the placeholder panels are plain white.
        /// </summary>
        private static readonly Color _PanelColor = Color.SaddleBrown;
        private static readonly Color _PanelEdgeColor = Color.Peru;
        /// <summary>
        /// Multiplying by 0.7f scales every channel of black, so the message panel shows the map
        /// partly through it.
        /// </summary>
        private static readonly Color _MessagePanelColor = Color.Black * 0.7f;
        #endregion

        #region Local member variables
        /// <summary>
        /// The cursor's tile in map tile coordinates, not pixels; selectTile keeps it inside the
        /// map.
        /// </summary>
        private static Point _selectedGameTilePoint;
        private static Rectangle _viewOffset;
        /// <summary>
        /// The map's area on screen, from the map data; it sizes the panels, takes the clicks on
        /// the map and centres the HUD message.
        /// </summary>
        private static Rectangle mapArea;

        private static Texture2D topPanelOverlay;
        private static Texture2D topPanelUnderlay;
        private static Texture2D bottomPanelOverlay;
        private static Texture2D bottomPanelUnderlay;
        private static Texture2D menuPanel;
        private static Texture2D towerSelectionPanel;
        private static Texture2D daBombSelectionPanel;
        private static Texture2D levelPanel;
        private static Texture2D availableEnergyPanel;
        private static Texture2D slotTexture;
        private static Texture2D selectedTileTexture;
        private static Texture2D bButtonTexture;
        private static Texture2D xButtonTexture;

        private static Rectangle topPanelArea;
        private static Rectangle bottomPanelArea;
        private static Rectangle levelPanelArea;
        private static Rectangle availableEnergyArea;
        private static Rectangle daBombSelectionArea;

        /// <summary>
        /// The message drawn over the map, whose wait is counting or has run out.
        /// </summary>
        private static string _hudMessage;
        /// <summary>
        /// Stays null until Update builds the end caption, which happens once per completion
        /// because Update checks for null; Start sets it back to null.
        /// </summary>
        private static string _completeCaption;
        #endregion

        #region Load and Start
        /// <summary>
        /// Loads the panels and lays the HUD out around the map area of the current map.
        /// </summary>
        public static void LoadContent()
        {
            // These come from the lasting pool, so FlushTemp and FlushGamePlay leave them loaded;
            // only Unload or End releases them.
            topPanelUnderlay = ContentCacheManager.GetHudTexture("TopPanelUnderlay");
            topPanelOverlay = ContentCacheManager.GetHudTexture("TopPanelOverlay");
            bottomPanelUnderlay = ContentCacheManager.GetHudTexture("BottomPanelUnderlay");
            bottomPanelOverlay = ContentCacheManager.GetHudTexture("BottomPanelOverlay");
            levelPanel = ContentCacheManager.GetHudTexture("LevelPanel");
            menuPanel = ContentCacheManager.GetHudTexture("MenuPanel");
            selectedTileTexture = ContentCacheManager.GetHudTexture("SelectedTile");
            bButtonTexture = ContentCacheManager.GetHudTexture("ButtonBBlueUp");
            xButtonTexture = ContentCacheManager.GetHudTexture("ButtonXBlueUp");
            towerSelectionPanel = ContentCacheManager.GetHudTexture("TowerSelectionPanel");
            daBombSelectionPanel = ContentCacheManager.GetHudTexture("DaBombSelectionPanel");
            availableEnergyPanel = ContentCacheManager.GetHudTexture("AvailableEnergyPanel");
            slotTexture = ContentCacheManager.GetHudTexture("Slot");

            // The layout follows the current map, so LoadContent has to run after TileManager has
            // the map for this game.
            Map map = TileManager.Map.MapData;
            mapArea = map.GameArea;
            _mapOffset = map.MapOffset;
            _viewOffset = new Rectangle(0, 0, mapArea.Width, mapArea.Height);
            topPanelPosition = Vector2.Zero;
            // The top panel fills the screen width above the map with a 16 pixel gap; with the
            // map's top at 136, it is 120 pixels high.
            topPanelArea = new Rectangle(0, 0, mapArea.Width, mapArea.Top - 16);
            bottomPanelPosition = new Vector2(0, mapArea.Bottom + 16);
            // The bottom panel starts 16 pixels under the map and reaches down to the base screen
            // height.
            bottomPanelArea = new Rectangle(0, (int)bottomPanelPosition.Y, mapArea.Width, (int)SessionManager.ScreenManager.ScreenBaseDimensions.Y - (int)bottomPanelPosition.Y);
            levelPanelPosition = new Vector2(24, 12);
            // The level panel sits 12 pixels into the top panel and leaves 12 under it: with a 120
            // pixel top panel it is 96 high.
            levelPanelArea = new Rectangle(24, 12, 560, topPanelArea.Height - 24);
            menuPanelPosition = new Vector2(960, bottomPanelArea.Top + 36);

            chosenCardScale = 0.5f;
            _nextSlotPosition = new Vector2(24, bottomPanelArea.Top + 10);
            _towerCardOffset = new Vector2(80, 0);
            availableEnergyPosition = new Vector2(690, bottomPanelArea.Top + 10);
            availableEnergyArea = new Rectangle((int)availableEnergyPosition.X, (int)availableEnergyPosition.Y, 250, 90);
            availableEnergyTextPosition = availableEnergyPosition + new Vector2(12, 4);
            daBombSelectionPanelPosition = new Vector2(960, bottomPanelArea.Top + 72);
            daBombSelectionArea = new Rectangle((int)daBombSelectionPanelPosition.X, (int)daBombSelectionPanelPosition.Y, 170, 28);
            // The reclaim panel rests with its top at the bottom edge of the screen, so it is
            // hidden until it rises.
            reclaimedPanelDefaultPosition = new Vector2(1150, SessionManager.ScreenManager.ScreenBaseDimensions.Y);
            // Fully risen it stands 10 pixels into the bottom panel, level with the slots and the
            // energy panel: with a 720 high screen and the bottom panel at 600, it moves 110
            // pixels, from 720 up to 610.
            _reclaimPanelMoveAmount = (int)reclaimedPanelDefaultPosition.Y - bottomPanelArea.Top - 10;

            // The slots drawn for the challenge's inventory, even while fewer cards are chosen.
            _maxSlots = SessionManager.CurrentSession.CurrentChallenge.SlotsAvailableForInventory;
            // The HERD alert stays up 3500 milliseconds.
            _bannerWaitThreshold = 3500;
            // Each counter calls its handler when its threshold passes; the counters only run
            // while Update calls _counters.Update.
            _counters = new ThresholdCounters();
            _counters.Add(COUNTER_NAME_BANNER_WAIT, handleBannerWaitStop);
            _counters.Add(COUNTER_NAME_MESSAGE_WAIT, handleMessageWaitStop);
            _counters.Add(COUNTER_NAME_RECLAIMED_PANEL_SHOW, handleReclaimedPanelShowStop);
        }

        /// <summary>
        /// The HUD takes input, with the cursor on the first tile of the middle lane, and shows the
        /// HERD alert whenever a group of katz comes in.
        /// </summary>
        public static void Start()
        {
            // Every flag goes back to its starting value, so a HUD started again after a finished
            // game begins with no caption, banner, message or reclaim panel.
            _isActive = true;
            _allowInput = true;
            _isCompleting = false;
            _isComplete = false;
            _hasWon = false;
            _drawHerdAlertBanner = false;
            _isWaitingOnBanner = false;
            _isWaitingOnMessage = false;
            _hudMessage = null;
            _completeCaption = null;
            _reclaimedAmount = 0;
            _isReclaimPanelShowing = false;
            _isReclaimedPanelOpening = false;
            // The cursor starts in the left column on the middle row: with 5 rows, row 2.
            selectTile(new Point(0, TileManager.Map.MapData.MapDimensions.Y / 2));

            // Removing the handler before adding it leaves a single subscription when Start runs
            // for a second game, so one group raises one alert.
            CharacterManager.UnsubscribeGroupActivated(handleGroupActivated);
            CharacterManager.SubscribeGroupActivated(handleGroupActivated);
        }
        #endregion

        #region Events and Messages
        private static void handleGroupActivated()
        {
            // Any of the HERD alert banners may be picked, one for each group.
            _herdAlertBannerIndex = random.Next(BANNER_HERD_ALERT.Length);
            _drawHerdAlertBanner = true;
            _isWaitingOnBanner = true;
            // The event carries no GameTime, so the wait starts from the session's current time.
            _counters.Start(COUNTER_NAME_BANNER_WAIT, SessionManager.CurrentTime, _bannerWaitThreshold);
        }

        private static void handleBannerWaitStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
            // Ends the alert; Draw goes back to drawing the assists.
            _drawHerdAlertBanner = false;
            _isWaitingOnBanner = false;
        }

        private static void handleMessageWaitStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
            // The message itself stays in _hudMessage, so drawHUDMessage does not start the wait
            // over for the same text.
            _isWaitingOnMessage = false;
        }

        private static void handleReclaimedPanelShowStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
            // The show counter running out closes the reclaim panel.
            HideReclaimPanel();
        }

        /// <summary>
        /// Shows the message over the map, waiting on it for its duration in milliseconds.
        /// </summary>
        private static void waitOnMessage(string message, int duration, GameTime gameTime)
        {
            // Setting _hudMessage first is what drawHUDMessage compares against to tell a new
            // message from one already waited on.
            _hudMessage = message;
            _isWaitingOnMessage = true;
            _counters.Start(COUNTER_NAME_MESSAGE_WAIT, gameTime, duration);
        }

        /// <summary>
        /// A message is read in so many milliseconds a word.
        /// </summary>
        private static int getMessageDuration(string message)
        {
            // Words are counted between single spaces: "Level survived" is 2 words, so it waits 2
            // times _messageWaitPerWord; two spaces in a row count as an extra word.
            return message.Split(' ').Length * _messageWaitPerWord;
        }
        #endregion

        #region Update
        /// <summary>
        /// Counts the HUD's waits; once the challenge is completing, the input stops and its
        /// caption comes up: survived, or water conserved (the water left is the reward) when won;
        /// overrun, or lost, when not.
        /// </summary>
        public static void Update(GameTime gameTime)
        {
            // Nothing runs until Start, so the counters and assists are not advanced before a
            // game.
            if (!_isActive)
                return;

            // The counters run first, so a wait that ends this frame has already cleared its flags
            // before the checks below.
            _counters.Update(gameTime);
            AssistManager.Update(gameTime);

            if (_autoReclaim)
            {
                // The loop runs over a copy, so it stays valid if Claim changes ActiveClaims while
                // the collars are claimed.
                foreach (ClaimItem collar in CharacterManager.ActiveClaims.ToArray())
                {
                    CharacterManager.Claim(gameTime, collar);
                }
            }
            // The panel starts rising the first frame either amount is above zero; while it shows,
            // the amounts go on counting without starting the counter again.
            if (!_isReclaimPanelShowing && (_reclaimedAmount > 0 || TowerManager.ReclaimedAmount > 0))
            {
                _isReclaimPanelShowing = true;
                _isReclaimedPanelOpening = true;
                _counters.Start(COUNTER_NAME_RECLAIMED_PANEL_SHOW, gameTime, _reclaimedPanelShowThreshold);
            }

            // The caption is built once: after it is set, later frames skip this block until Start
            // clears it.
            if (_isCompleting && _completeCaption == null)
            {
                _allowInput = false;
                _drawHerdAlertBanner = false;
                if (_hasWon)
                {
                    // With 12 water left the won caption is the conserved one formatted with 12;
                    // with none left it is the survived one.
                    _completeCaption = TowerManager.AvailableWater > 0
                        ? String.Format(CAPTION_LEVEL_CONSERVED, TowerManager.AvailableWater) : CAPTION_LEVEL_SURVIVED;
                }
                else
                {
                    _completeCaption = CharacterManager.IsOverrun ? CAPTION_LEVEL_OVERRUN : CAPTION_LEVEL_LOSE;
                }
                // Starting the wait here with the same text means drawHUDMessage finds it already
                // in _hudMessage and does not restart it.
                waitOnMessage(_completeCaption, getMessageDuration(_completeCaption), gameTime);
            }
        }
        #endregion

        #region Handle Input
        /// <summary>
        /// Moves the cursor over the map with the cursor actions or a click on a tile; the main
        /// menu action pauses. The previous and next tower actions, or a click on a slot, select
        /// a card; the DaBomb action, or a click on its panel, selects DaBomb or lets it go. Using
        /// the item claims the collar on the cursor's tile, drops the captured wind on a wind
        /// mill there or captures the wind flying there, or else drops DaBomb or the selected
        /// card's kard there.
        /// </summary>
        public static void HandleInput(GameTime gameTime)
        {
            // Input stops once the challenge is completing, so the cursor and the tile actions end
            // with the caption.
            if (!_allowInput)
                return;

            // Pausing returns at once: nothing else in this frame's input is acted on.
            if (InputManager.IsActionTriggered(InputManager.Action.MainMenu))
            {
                ShowPauseMenu(gameTime);
                return;
            }

            // The index is moved by one either way; SelectTowerCard gets the new index as it is.
            if (InputManager.IsActionTriggered(InputManager.Action.PreviousTower) && AssistManager.HUDAllowTowerSelect)
                TowerManager.SelectTowerCard(gameTime, TowerManager.SelectedTowerCardIndex - 1);
            if (InputManager.IsActionTriggered(InputManager.Action.NextTower) && AssistManager.HUDAllowTowerSelect)
                TowerManager.SelectTowerCard(gameTime, TowerManager.SelectedTowerCardIndex + 1);
            bool isBombToggled = InputManager.IsActionTriggered(InputManager.Action.DaBomb) && AssistManager.HUDAllowBombSelect;
            // A slot is found with the same getSlotArea the slots are drawn with, so a click
            // selects the card drawn under it.
            if (InputManager.WasLMouseClicked && AssistManager.HUDAllowTowerSelect)
            {
                for (int i = 0; i < TowerManager.ChosenCards.Count; i++)
                {
                    if (getSlotArea(i).Contains(InputManager.MouseAtLMouseClicked))
                    {
                        // The click is taken here, before the DaBomb panel and map checks below
                        // also test WasLMouseClicked.
                        InputManager.TakeLMouseClicked();
                        TowerManager.SelectTowerCard(gameTime, i);
                    }
                }
            }
            // A click on the DaBomb panel counts as the DaBomb action; pressing the action and
            // clicking in the same frame still toggles once.
            if (InputManager.WasLMouseClicked && AssistManager.HUDAllowBombSelect && daBombSelectionArea.Contains(InputManager.MouseAtLMouseClicked))
            {
                InputManager.TakeLMouseClicked();
                isBombToggled = true;
            }
            // Toggles: a selected DaBomb is let go, otherwise it is selected.
            if (isBombToggled && TowerManager.IsBombSelected)
                TowerManager.DeSelectBomb(gameTime);
            else if (isBombToggled)
                TowerManager.SelectBomb(gameTime);

            // Works on a copy, so left and right pressed together cancel out and the cursor moves
            // at most one tile each way a frame.
            Point tile = _selectedGameTilePoint;
            if (InputManager.IsActionTriggered(InputManager.Action.CursorLeft))
                tile.X--;
            if (InputManager.IsActionTriggered(InputManager.Action.CursorRight))
                tile.X++;
            if (InputManager.IsActionTriggered(InputManager.Action.CursorUp))
                tile.Y--;
            if (InputManager.IsActionTriggered(InputManager.Action.CursorDown))
                tile.Y++;
            // A click on the map replaces any move by the cursor actions; the point is made
            // relative to the map origin before it becomes a tile.
            if (InputManager.WasLMouseClicked && mapArea.Contains(InputManager.MouseAtLMouseClicked))
            {
                InputManager.TakeLMouseClicked();
                tile = TileManager.GetGameTile(InputManager.MouseAtLMouseClicked - TileManager.MapOriginPosition);
            }
            // Without the assists' leave the cursor stays where it was, whatever was pressed or
            // clicked.
            if (AssistManager.HUDAllowTileSelect)
                selectTile(tile);

            // An empty rectangle means the assists ask for no area; otherwise the cursor's tile,
            // in tile coordinates, must be inside it.
            Rectangle dropArea = AssistManager.HUDRequireTowerDropArea;
            if (InputManager.IsActionTriggered(InputManager.Action.UseItem) && AssistManager.HUDAllowTowerDrop
                && (dropArea.IsEmpty || dropArea.Contains(_selectedGameTilePoint)))
                useTile(gameTime);
        }

        private static void useTile(GameTime gameTime)
        {
            // Everything on the cursor's tile is looked up first; only a wind not yet dropped
            // counts as flying there.
            ClaimItem collar = CharacterManager.ActiveClaims.Find(delegate(ClaimItem claim) { return claim.GameTile == _selectedGameTilePoint; });
            Wind wind = TowerManager.ActiveWind.Find(delegate(Wind item) { return !item.IsDropped && item.GameTile == _selectedGameTilePoint; });
            SourceTap mill = TowerManager.GetTowerAt(_selectedGameTilePoint) as SourceTap;
            Card card = TowerManager.SelectedTowerCard;
            // Only the first case that fits is done: a collar is claimed before any wind is
            // touched, and while the assists ask for a wind to be captured or dropped, neither
            // DaBomb nor a card is built.
            if (collar != null)
                CharacterManager.Claim(gameTime, collar);
            else if (TowerManager.CapturedWind != null && mill != null && mill.NeedsWind)
                TowerManager.DropWind(gameTime, mill);
            else if (wind != null && TowerManager.CapturedWind == null)
                TowerManager.CaptureWind(gameTime, wind);
            else if (AssistManager.HUDRequireCaptureWind || AssistManager.HUDRequireDropWind)
                return;
            else if (TowerManager.IsBombSelected && TowerManager.IsDaBombAvailable)
                TowerManager.Construct(gameTime, TowerManager.DaBomb.ItemContent);
            else if (card != null && card.Item is BaseItem)
                TowerManager.Construct(gameTime, (BaseItem)card.Item);
        }

        internal static Rectangle getSlotArea(int index)
        {
            // Slots are 80 pixels apart: slot 2 starts at x 24 + 160 = 184, 10 pixels into the
            // bottom panel, and is half the size of a card.
            Vector2 position = _nextSlotPosition + _towerCardOffset * index;
            return new Rectangle((int)position.X, (int)position.Y, (int)(Card.Size.X * chosenCardScale), (int)(Card.Size.Y * chosenCardScale));
        }

        /// <summary>
        /// The cursor goes to the tile, kept on the map.
        /// </summary>
        private static void selectTile(Point tile)
        {
            Point dimensions = TileManager.Map.MapData.MapDimensions;
            // The tile is clamped to the map: on a 10 by 5 map, (-1, 7) becomes (0, 4).
            _selectedGameTilePoint = new Point(MathHelper.Clamp(tile.X, 0, dimensions.X - 1), MathHelper.Clamp(tile.Y, 0, dimensions.Y - 1));
            // The cursor's screen position is kept with the tile, so Draw does not work it out
            // again.
            selectedGameTilePosition = TileManager.MapOriginPosition + TileManager.GetPosition(_selectedGameTilePoint);
        }
        #endregion

        #region Draw
        /// <summary>
        /// Draws the panels with the challenge, its points, coin, energy and time, the cursor on
        /// the map, and over the map the HERD alert or the caption of the end (a mini game draws
        /// its own).
        /// </summary>
        public static void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            if (!_isActive)
                return;

            spriteBatch.Draw(topPanelUnderlay, topPanelArea, _PanelColor);
            // The overlay is an 8 pixel edge along the bottom of the top panel; the bottom panel's
            // edge is along its top.
            spriteBatch.Draw(topPanelOverlay, new Rectangle(0, topPanelArea.Bottom - 8, topPanelArea.Width, 8), _PanelEdgeColor);
            spriteBatch.Draw(bottomPanelUnderlay, bottomPanelArea, _PanelColor);
            spriteBatch.Draw(bottomPanelOverlay, new Rectangle(0, bottomPanelArea.Top, bottomPanelArea.Width, 8), _PanelEdgeColor);
            spriteBatch.Draw(levelPanel, levelPanelArea, _PanelEdgeColor * 0.5f);

            Challenge challenge = SessionManager.CurrentSession.CurrentChallenge.ChallengeData;
            SpriteFont headerFont = FontManager.GetFont(FontManager.HeaderFontIndex);
            SpriteFont detailFont = FontManager.GetFont(FontManager.HudDetailFontIndex);
            SpriteFont descriptionFont = FontManager.GetFont(FontManager.DescriptionFontIndex);
            spriteBatch.DrawString(headerFont, challenge.Title, levelPanelPosition + new Vector2(12, 4), FontManager.TitleColor);
            spriteBatch.DrawString(descriptionFont, challenge.ObjectiveMessage ?? "", levelPanelPosition + new Vector2(12, 8 + headerFont.LineSpacing), FontManager.DescriptionColor);

            TimeSpan time = SessionManager.CurrentSession.CurrentChallenge.ChallengeTimer;
            // A time challenge shows the time left, never under zero: 90000 ms required and 75500
            // ms gone shows 0:14.
            if (challenge.IsTimeChallenge)
                time = TimeSpan.FromMilliseconds(Math.Max(0, challenge.TimeRequirement - time.TotalMilliseconds));
            // The four figures stand in columns 160 pixels apart from x 640, each value under its
            // label.
            string[] labels = { "Points", "Coin", "Energy", "Time" };
            string[] values = { SessionManager.GetGamePointText(), SessionManager.GetGameCurrencyText(), SessionManager.GetGameEnergyText(),
                (int)time.TotalMinutes + ":" + time.Seconds.ToString("00") };
            for (int i = 0; i < labels.Length; i++)
            {
                Vector2 position = new Vector2(640 + i * 160, 24);
                spriteBatch.DrawString(detailFont, labels[i], position, FontManager.CaptionColor);
                spriteBatch.DrawString(headerFont, values[i], position + new Vector2(0, detailFont.LineSpacing), FontManager.CountColor);
            }

            spriteBatch.Draw(bButtonTexture, new Rectangle((int)menuPanelPosition.X, (int)menuPanelPosition.Y, detailFont.LineSpacing, detailFont.LineSpacing), Color.White);
            spriteBatch.DrawString(detailFont, LEGEND_PAUSE, menuPanelPosition + new Vector2(detailFont.LineSpacing + 8, 0), FontManager.DisplayColor);
            drawKardzPanels(gameTime, spriteBatch, headerFont, detailFont);

            // The cursor is drawn only while input is taken, red with DaBomb selected and gold
            // otherwise.
            if (_allowInput)
            {
                Point tileSize = TileManager.Map.ScaledGameTileSize;
                Color cursorColor = TowerManager.IsBombSelected ? Color.Red : Color.Gold;
                spriteBatch.Draw(selectedTileTexture, new Rectangle((int)selectedGameTilePosition.X, (int)selectedGameTilePosition.Y, tileSize.X, tileSize.Y), cursorColor * 0.4f);
            }

            // One overlay is drawn: the end caption wins over the HERD alert, which wins over the
            // assists.
            if (_isCompleting)
            {
                // Drawing the caption also starts its wait the first time its text differs from
                // the last message.
                if (!(SessionManager.GamePlayScreen is MiniGameScreen))
                    drawHUDMessage(spriteBatch, headerFont, _completeCaption, getMessageDuration(_completeCaption));
            }
            else if (_drawHerdAlertBanner)
                drawHerdAlertBanner(spriteBatch);
            else
                AssistManager.Draw(gameTime, spriteBatch);
        }

        /// <summary>
        /// The DaBomb panel, where the assists point.
        /// </summary>
        internal static Rectangle DaBombSelectionArea
        {
            get { return daBombSelectionArea; }
        }

        /// <summary>
        /// The slots with the chosen cards, the selected one on the tower selection panel; the
        /// energy panel with the energy and the water in the tanks; the DaBomb panel, lit while it
        /// is selected; and, once something was reclaimed, the reclaim panel rising with the energy
        /// DaBomb gave back and the coin the collars paid.
        /// </summary>
        private static void drawKardzPanels(GameTime gameTime, SpriteBatch spriteBatch, SpriteFont headerFont, SpriteFont detailFont)
        {
            // Counting to the larger of the two draws empty slots up to the inventory size and
            // still draws every chosen card past it.
            for (int i = 0; i < Math.Max(_maxSlots, TowerManager.ChosenCards.Count); i++)
            {
                Rectangle slot = getSlotArea(i);
                // A card shows as selected only while DaBomb is not, so selecting DaBomb takes the
                // frame off the card.
                bool isSelected = i == TowerManager.SelectedTowerCardIndex && !TowerManager.IsBombSelected;
                if (isSelected)
                {
                    // The frame is 4 pixels wider than the slot on each side and is drawn under
                    // the slot and the card.
                    towerSelectionPanelPosition = new Vector2(slot.X - 4, slot.Y - 4);
                    spriteBatch.Draw(towerSelectionPanel, new Rectangle(slot.X - 4, slot.Y - 4, slot.Width + 8, slot.Height + 8), Color.Gold);
                }
                spriteBatch.Draw(slotTexture, slot, _PanelEdgeColor * 0.5f);
                if (i < TowerManager.ChosenCards.Count)
                    TowerManager.ChosenCards[i].Draw(spriteBatch, new Vector2(slot.X, slot.Y), chosenCardScale, isSelected, gameTime);
            }

            spriteBatch.Draw(availableEnergyPanel, availableEnergyArea, _PanelEdgeColor * 0.5f);
            spriteBatch.DrawString(detailFont, LABEL_ENERGY, availableEnergyTextPosition, FontManager.CaptionColor);
            spriteBatch.DrawString(headerFont, TowerManager.AvailableEnergyText, availableEnergyTextPosition + new Vector2(0, detailFont.LineSpacing), FontManager.CountColor);
            spriteBatch.DrawString(detailFont, LABEL_WATER, availableEnergyTextPosition + new Vector2(120, 0), FontManager.CaptionColor);
            // The water shows as what is left over the tanks' capacity, as in 3/10.
            spriteBatch.DrawString(headerFont, TowerManager.AvailableWater + "/" + TowerManager.MaxTankCapacity,
                availableEnergyTextPosition + new Vector2(120, detailFont.LineSpacing), FontManager.CountColor);

            spriteBatch.Draw(daBombSelectionPanel, daBombSelectionArea, TowerManager.IsBombSelected ? Color.Gold : _PanelEdgeColor * 0.5f);
            spriteBatch.Draw(xButtonTexture, new Rectangle(daBombSelectionArea.X + 4, daBombSelectionArea.Y + 4, detailFont.LineSpacing, detailFont.LineSpacing), Color.White);
            spriteBatch.DrawString(detailFont, LEGEND_DABOMB, new Vector2(daBombSelectionArea.X + detailFont.LineSpacing + 12, daBombSelectionArea.Y + 4), FontManager.DisplayColor);

            if (_isReclaimPanelShowing)
            {
                // Once it has risen the panel stays fully up.
                float opened = 1f;
                // The part risen is the part of the show time gone: with 1000 ms and 250 left it
                // is 0.75, so the panel is 0.75 of the way up.
                if (_isReclaimedPanelOpening)
                    opened = 1f - (float)(_counters[COUNTER_NAME_RECLAIMED_PANEL_SHOW].Remaining.TotalMilliseconds / _reclaimedPanelShowThreshold);
                reclaimedPanelPosition = reclaimedPanelDefaultPosition - new Vector2(0, _reclaimPanelMoveAmount * opened);
                spriteBatch.Draw(availableEnergyPanel, new Rectangle((int)reclaimedPanelPosition.X, (int)reclaimedPanelPosition.Y, 120, 90), _PanelEdgeColor * 0.5f);
                reclaimedEnergyTextPosition = reclaimedPanelPosition + new Vector2(8, 4 + detailFont.LineSpacing);
                reclaimedCurrencyTextPosition = reclaimedEnergyTextPosition + new Vector2(0, detailFont.LineSpacing);
                spriteBatch.DrawString(detailFont, LABEL_RECLAIMED, reclaimedPanelPosition + new Vector2(8, 4), FontManager.CaptionColor);
                // The energy comes from TowerManager, the coin from the collars counted in
                // _reclaimedAmount.
                spriteBatch.DrawString(detailFont, "+" + TowerManager.ReclaimedAmount + " " + LABEL_ENERGY, reclaimedEnergyTextPosition, FontManager.CountColor);
                spriteBatch.DrawString(detailFont, "+$" + _reclaimedAmount, reclaimedCurrencyTextPosition, FontManager.CountColor);
            }
        }

        /// <summary>
        /// Draws the message on a panel in the middle of the map; a message not shown before
        /// starts the wait on it, for the duration in milliseconds.
        /// </summary>
        private static void drawHUDMessage(SpriteBatch spriteBatch, SpriteFont font, string message, int duration)
        {
            // Draw has no GameTime of its own here, so a new message waits from the session's
            // current time.
            if (message != _hudMessage)
                waitOnMessage(message, duration, SessionManager.CurrentTime);

            Vector2 size = font.MeasureString(message);
            // The text is centred on the map: 200 by 40 pixels on a centre at (640, 360) starts at
            // (540, 340).
            Vector2 position = new Vector2(mapArea.Center.X - size.X / 2, mapArea.Center.Y - size.Y / 2);
            // The panel pads the text by 24 pixels left and right and 12 above and below, giving
            // (516, 328, 248, 64) for that example.
            spriteBatch.Draw(menuPanel, new Rectangle((int)position.X - 24, (int)position.Y - 12, (int)size.X + 48, (int)size.Y + 24), _MessagePanelColor);
            spriteBatch.DrawString(font, message, position, FontManager.HighlightColor);
        }
        #endregion
    }
}

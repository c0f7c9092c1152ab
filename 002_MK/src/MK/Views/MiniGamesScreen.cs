/*
 * A menu of a session's mini games, one stage per page: selectStage fills a six-column grid with
 * an entry for each mini-game challenge of the chosen stage, and paging moves to the nearest
 * earlier or later stage that has one. Choosing an entry makes that challenge the session's
 * current one and loads the screen for its game through the loading screen. Paging, the cursor and
 * Ok are read in HandleInput; Draw paints the title and page buttons before the menu's own
 * drawing.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.GamerServices;
using MK.Common;
using MK.Managers;
using MK.Storage;
using Microsoft.Xna.Framework.Graphics;
using RALLARIO.Common.Define.Content;

namespace MK.Views
{
    public class MiniGamesScreen : MenuScreen
    {
        private const int NumberOfColumns = 6;
        private const int NumberOfRows = 4;
        private const int NumberOfBlobs = 5;

        private float scale;
        private Vector2[] levelPositions;
        private Vector2 backgroundPosition;
        private Vector2 titlePosition;
        private Vector2 menuHolderPosition;
        private Vector2 pageSelectedPosition;
        private bool canPageLeft;
        private bool canPageRight;
        private ImageButton pageLeftButton;
        private ImageButton pageRightButton;
        private int[] blobSelections;

        protected int _selectedStageIndex;
        protected StageState _selectedStage;

        private const string TITLE = "Mini Games";

        /// <summary>
        /// The index in the stage of each entry's challenge.
        /// </summary>
        private List<int> challengeIndexes = new List<int>();

        public MiniGamesScreen()
        {
            TransitionOnTime = TimeSpan.FromSeconds(0.5);
            TransitionOffTime = TimeSpan.FromSeconds(0.5);
        }

        public override void LoadContent()
        {
            scale = 1.0f;
            titlePosition = new Vector2(320, 40);
            menuHolderPosition = new Vector2(60, 140);
            backgroundPosition = new Vector2(340, 150);
            pageSelectedPosition = new Vector2(340, 560);
            blobSelections = new int[NumberOfBlobs];
            pageLeftButton = createLegendButton("ButtonLBBlueUp", "Previous Page", new Vector2(660, 630), null);
            pageRightButton = createLegendButton("ButtonRBBlueUp", "Next Page", new Vector2(940, 630), null);
            // -1 until a stage is chosen; it stays -1 when no stage has mini games.
            _selectedStageIndex = -1;
            // The search starts at stage 0 going forward, so the first page is the first stage
            // with a mini game.
            selectStage(nextStageWithMiniGames(0, 1));
        }

        /// <summary>
        /// The first stage from the index on, in the direction given, that has mini games; -1
        /// when none has.
        /// </summary>
        private int nextStageWithMiniGames(int stageIndex, int direction)
        {
            // The predicate is true for a stage when any of its challenges has the MiniGame
            // intent.
            return SessionManager.CurrentSession.FindStage(stageIndex, direction,
                stage => stage.ChallengeStates.Exists(challenge => challenge.ChallengeData.Intent == Challenge.ChallengeIntent.MiniGame));
        }

        /// <summary>
        /// The mini games of the stage fill the grid, row after row; the pages are the stages
        /// that have mini games.
        /// </summary>
        private void selectStage(int stageIndex)
        {
            // Cleared before the check, so -1 leaves an empty grid while the stage fields and page
            // flags keep their earlier values.
            menuEntries.Clear();
            challengeIndexes.Clear();
            if (stageIndex < 0)
                return;
            _selectedStageIndex = stageIndex;
            _selectedStage = SessionManager.CurrentSession.Stages[stageIndex];
            // Sized by all the stage's challenges, which is at least the number of entries, and
            // indexed by grid cell.
            levelPositions = new Vector2[_selectedStage.ChallengeStates.Count];
            for (int i = 0; i < _selectedStage.ChallengeStates.Count; i++)
            {
                Challenge challenge = _selectedStage.ChallengeStates[i].ChallengeData;
                if (challenge.Intent != Challenge.ChallengeIntent.MiniGame)
                    continue;
                // The cell is the entry's place among the mini games only, so other challenges
                // leave no gaps in the grid.
                int cell = menuEntries.Count;
                // Columns are 150 apart and rows 80, e.g. cell 7 is column 1, row 1, at (490, 230)
                // with scale 1.
                levelPositions[cell] = backgroundPosition + new Vector2((cell % NumberOfColumns) * 150, (cell / NumberOfColumns) * 80) * scale;
                MenuEntry entry = new MenuEntry(challenge.Title);
                entry.Font = FontManager.GetFont(FontManager.CaptionFontIndex);
                entry.SelectedTextColor = FontManager.MenuSelectedColor;
                entry.NotSelectedTextColor = FontManager.MenuNotSelectedColor;
                entry.DescriptionFont = FontManager.GetFont(FontManager.DescriptionFontIndex);
                entry.DescriptionColor = FontManager.DescriptionColor;
                entry.Description = challenge.Description;
                entry.Position = levelPositions[cell];
                entry.Selected += MiniGameEntrySelected;
                // Maps entry to challenge index, e.g. challenges [other, mini game, mini game]
                // give entries 0 and 1 mapped to 1 and 2.
                challengeIndexes.Add(i);
                menuEntries.Add(entry);
            }
            // The cursor goes back to the first entry on every page change.
            selectedEntry = 0;
            // Each flag is true when some stage beyond this one on that side has mini games; the
            // buttons follow them.
            canPageLeft = nextStageWithMiniGames(stageIndex - 1, -1) >= 0;
            canPageRight = nextStageWithMiniGames(stageIndex + 1, 1) >= 0;
            pageLeftButton.IsActive = canPageLeft;
            pageRightButton.IsActive = canPageRight;
        }

        /// <summary>
        /// Back returns to the main menu, LB and RB turn the pages, the cursor moves over the
        /// grid and Ok plays the mini game.
        /// </summary>
        public override void HandleInput(GameTime gameTime)
        {
            if (InputManager.IsActionTriggered(InputManager.Action.Back))
            {
                ReturnToMainMenu();
                return;
            }
            // Both pages can turn in one frame, the second search starting from the stage the
            // first picked.
            if (InputManager.IsActionTriggered(InputManager.Action.PageLeft) && canPageLeft)
                selectStage(nextStageWithMiniGames(_selectedStageIndex - 1, -1));
            if (InputManager.IsActionTriggered(InputManager.Action.PageRight) && canPageRight)
                selectStage(nextStageWithMiniGames(_selectedStageIndex + 1, 1));
            // With an empty grid there is nothing to move over or select.
            if (menuEntries.Count == 0)
                return;
            selectedEntry = moveInGrid(selectedEntry, NumberOfColumns, menuEntries.Count);
            // Focus is kept on the selected cell.
            hasFocusEntry = selectedEntry;
            if (InputManager.IsActionTriggered(InputManager.Action.Ok))
                menuEntries[selectedEntry].OnSelectEntry();
        }

        /// <summary>
        /// The mini game chosen becomes the session's challenge and is played on the screen of
        /// its game, named by the challenge: Arcade, Memory or Splash.
        /// </summary>
        void MiniGameEntrySelected(object sender, EventArgs e)
        {
            AudioManager.PlayCue("Continue");
            // The sender is the chosen entry; its place in the menu maps through challengeIndexes
            // to the challenge's index in the stage.
            SessionManager.CurrentSession.SelectChallenge(_selectedStageIndex, challengeIndexes[menuEntries.IndexOf((MenuEntry)sender)]);
            LoadingScreen.Load(ScreenManager, true, CreateMiniGameScreen(SessionManager.CurrentSession.CurrentChallenge.ChallengeData));
        }

        public static MiniGameScreen CreateMiniGameScreen(Challenge challenge)
        {
            // Exact, case-sensitive match on the challenge name: M.1 gives the memory game, Splash
            // the splash game, and any other name, unknown ones too, the arcade game.
            switch (challenge.Name)
            {
                case "M.1":
                    return new MemoryGameScreen();
                case "Splash":
                    return new SplashGameScreen();
                default:
                    return new ArcadeScreen();
            }
        }

        public override void Draw(GameTime gameTime)
        {
            SpriteBatch spriteBatch = ScreenManager.SpriteBatch;
            SpriteFont headerFont = FontManager.GetFont(FontManager.HeaderFontIndex);
            SpriteFont captionFont = FontManager.GetFont(FontManager.CaptionFontIndex);
            float alpha = TransitionAlpha / 255f;
            ScreenManager.StartSpriteBatch();
            // Before any stage is chosen the title is plain; after, it adds the stage's display
            // name.
            spriteBatch.DrawString(headerFont, _selectedStage == null ? TITLE : TITLE + ": " + _selectedStage.StageDisplayname, titlePosition, FontManager.TitleColor * alpha);
            if (canPageLeft)
                pageLeftButton.Draw(spriteBatch, TransitionAlpha);
            if (canPageRight)
                pageRightButton.Draw(spriteBatch, TransitionAlpha);
            ScreenManager.EndSpriteBatch();
            // Runs after this batch ends, so what the base draws lands over the title and buttons.
            base.Draw(gameTime);
        }

        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {
            base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);
            pageLeftButton.Update(gameTime);
            // Page buttons are updated even while hidden.
            pageRightButton.Update(gameTime);
        }

        private void MenuEntryHasFocus(object sender, EventArgs e)
        {
        }

        protected override void OnCancel()
        {
            if (Guide.IsTrialMode)
                return;

            bool isSessionActive = SessionManager.IsActive;
        }
    }
}

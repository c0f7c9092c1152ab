using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using MK.Managers;
using MK.Storage;
using RALLARIO.Common.Define.Content;

namespace MK.Views
{
    /// <summary>
    /// The stages as tabs, a page each, and the grid of their challenges: a free challenge chosen
    /// is loaded and played (after its kardz are chosen, when they are selected), one past the
    /// trial's free challenges asks to buy the game.
    /// </summary>
    public partial class ChallengesScreen
    {
        private const string TITLE = "Challenges";

        private bool _isConfirmingRestart;

        public ChallengesScreen()
        {
            TransitionOnTime = TimeSpan.FromSeconds(0.5);
            TransitionOffTime = TimeSpan.FromSeconds(0.5);
        }

        public override void LoadContent()
        {
            _isTrialMode = Guide.IsTrialMode;
            titlePosition = new Vector2(320, 40);
            menuHolderPosition = new Vector2(60, 140);
            backgroundPosition = new Vector2(340, 150);
            _detailPanelPosition = new Vector2(340, 480);
            pageSelectedPosition = new Vector2(340, 560);
            legendPosition = new Vector2(100, 630);
            menuButtonPosition = legendPosition + new Vector2(260, 0);

            continueButton = createLegendButton("ButtonABlueUp", btnAText, legendPosition, ContinueButtonSelected);
            menuButton = createLegendButton("ButtonBBlueUp", btnBText, menuButtonPosition, MenuButtonSelected);
            pageLeftButton = createLegendButton("ButtonLBBlueUp", btnLBText, legendPosition + new Vector2(560, 0), PageLeftButtonSelected);
            pageRightButton = createLegendButton("ButtonRBBlueUp", btnRBText, legendPosition + new Vector2(840, 0), PageRightButtonSelected);
            // The R&D button is updated with the others but has no place in this legend: the R&D
            // board opens from the tower select screen.
            buildButton = new ImageButton();

            StageState stage = SessionManager.CurrentSession.Stages[SessionManager.CurrentSession.CurrentStageIndex];
            if (stage.IsChallengeStage)
                selectStage(SessionManager.CurrentSession.CurrentStageIndex, stage.CurrentChallengeIndex);
            else
                selectStage(nextChallengeStage(0, 1), 0);
        }

        /// <summary>
        /// The first stage of challenges from the index on, in the direction given; -1 when none
        /// is. The stages of mini games are played from the mini games screen.
        /// </summary>
        private int nextChallengeStage(int stageIndex, int direction)
        {
            return SessionManager.CurrentSession.FindStage(stageIndex, direction, stage => stage.IsChallengeStage);
        }

        /// <summary>
        /// The challenges of the stage fill the grid, a level each, row after row; in the trial
        /// those past the free ones are locked.
        /// </summary>
        private void selectStage(int stageIndex, int challengeIndex)
        {
            _selectedStageIndex = stageIndex;
            _selectedStage = SessionManager.CurrentSession.Stages[stageIndex];
            int firstChallengeNumber = 0;
            for (int i = 0; i < stageIndex; i++)
            {
                firstChallengeNumber += SessionManager.CurrentSession.Stages[i].ChallengeStates.Count;
            }

            menuEntries.Clear();
            levelPositions = new Vector2[_selectedStage.ChallengeStates.Count];
            for (int i = 0; i < levelPositions.Length; i++)
            {
                Challenge challenge = _selectedStage.ChallengeStates[i].ChallengeData;
                levelPositions[i] = backgroundPosition + new Vector2((i % NUMBER_OF_COLUMNS) * 160, (i / NUMBER_OF_COLUMNS) * 80);
                MenuEntry entry = new MenuEntry((i + 1).ToString());
                entry.Font = FontManager.GetFont(FontManager.HeaderFontIndex);
                entry.SelectedTextColor = FontManager.MenuSelectedColor;
                entry.NotSelectedTextColor = FontManager.MenuNotSelectedColor;
                entry.DescriptionFont = FontManager.GetFont(FontManager.DescriptionFontIndex);
                entry.DescriptionColor = FontManager.DescriptionColor;
                entry.Description = challenge.Title + "\n" + challenge.Description;
                entry.Position = levelPositions[i];
                entry.IsLocked = _isTrialMode && firstChallengeNumber + i >= ((global::MK.MK)ScreenManager.Game).FreeChallengeCount;
                entry.Selected += LevelEntrySelected;
                menuEntries.Add(entry);
            }
            selectedEntry = Math.Min(challengeIndex, menuEntries.Count - 1);
            _displayPurchaseMessage = false;

            canPageLeft = nextChallengeStage(stageIndex - 1, -1) >= 0;
            canPageRight = nextChallengeStage(stageIndex + 1, 1) >= 0;
            pageLeftButton.IsActive = canPageLeft;
            pageRightButton.IsActive = canPageRight;
        }

        private void selectLevel(int index)
        {
            oldSelectedEntry = selectedEntry;
            selectedEntry = index;
            hasFocusEntry = index;
            _displayPurchaseMessage = false;
            menuEntries[index].OnFocusEntry();
        }

        /// <summary>
        /// A locked level asks to buy the game; any other is chosen.
        /// </summary>
        private void chooseLevel()
        {
            if (menuEntries[selectedEntry].IsLocked)
            {
                _displayPurchaseMessage = true;
            }
            else
            {
                menuEntries[selectedEntry].OnSelectEntry();
            }
        }

        /// <summary>
        /// Back leaves, LB and RB turn the stage pages, the cursor moves over the grid, and Ok or
        /// a click chooses a level; the legend's buttons answer clicks.
        /// </summary>
        public override void HandleInput(GameTime gameTime)
        {
            // The menu button's look follows its state like the other buttons'.
            menuButton.Update(gameTime);
            if (InputManager.IsActionTriggered(InputManager.Action.Back))
            {
                HandleBackButton(EventArgs.Empty);
                return;
            }
            if (InputManager.IsActionTriggered(InputManager.Action.PageLeft))
            {
                PageLeftButtonSelected(this, EventArgs.Empty);
            }
            if (InputManager.IsActionTriggered(InputManager.Action.PageRight))
            {
                PageRightButtonSelected(this, EventArgs.Empty);
            }

            int level = moveInGrid(selectedEntry, NUMBER_OF_COLUMNS, menuEntries.Count);
            if (level != selectedEntry)
                selectLevel(level);

            if (InputManager.WasLMouseClicked)
            {
                for (int i = 0; i < menuEntries.Count; i++)
                {
                    if (menuEntries[i].GetBounds().Contains(InputManager.MouseAtLMouseClicked))
                    {
                        InputManager.TakeLMouseClicked();
                        selectLevel(i);
                        chooseLevel();
                        return;
                    }
                }
            }
            if (InputManager.IsActionTriggered(InputManager.Action.Ok))
            {
                chooseLevel();
                return;
            }

            continueButton.HandleInput(gameTime);
            menuButton.HandleInput(gameTime);
            pageLeftButton.HandleInput(gameTime);
            pageRightButton.HandleInput(gameTime);
        }

        /// <summary>
        /// The level chosen becomes the session's challenge: one whose kardz are selected goes to
        /// the tower select screen first, any other loads to be played.
        /// </summary>
        void LevelEntrySelected(object sender, EventArgs e)
        {
            _isChallengeSelected = true;
            AudioManager.PlayCue("Continue");
            SessionManager.CurrentSession.SelectChallenge(_selectedStageIndex, menuEntries.IndexOf((MenuEntry)sender));
            if (SessionManager.CurrentSession.CurrentChallenge.ChallengeData.ItemSelectionMethod == Challenge.ItemSelectionMethodOptions.SELECT)
            {
                ExitScreen();
                ScreenManager.AddScreen(new TowerSelectScreen());
                return;
            }
            LoadingScreen.Load(ScreenManager, true, new GameplayScreen());
        }

        void ContinueButtonSelected(object sender, EventArgs e)
        {
            chooseLevel();
        }

        void PageLeftButtonSelected(object sender, EventArgs e)
        {
            if (canPageLeft)
            {
                selectStage(nextChallengeStage(_selectedStageIndex - 1, -1), 0);
            }
        }

        void PageRightButtonSelected(object sender, EventArgs e)
        {
            if (canPageRight)
            {
                selectStage(nextChallengeStage(_selectedStageIndex + 1, 1), 0);
            }
        }

        /// <summary>
        /// The title, the tabs of the stages of challenges, the purchase message and the legend; the levels and the
        /// description of the selected one over them.
        /// </summary>
        public override void Draw(GameTime gameTime)
        {
            SpriteBatch spriteBatch = ScreenManager.SpriteBatch;
            SpriteFont headerFont = FontManager.GetFont(FontManager.HeaderFontIndex);
            SpriteFont captionFont = FontManager.GetFont(FontManager.CaptionFontIndex);
            float alpha = TransitionAlpha / 255f;

            ScreenManager.StartSpriteBatch();
            spriteBatch.DrawString(headerFont, TITLE + ": " + _selectedStage.StageDisplayname, titlePosition, FontManager.TitleColor * alpha);
            for (int i = 0; i < SessionManager.CurrentSession.Stages.Count; i++)
            {
                if (!SessionManager.CurrentSession.Stages[i].IsChallengeStage)
                    continue;
                Color color = i == _selectedStageIndex ? FontManager.MenuSelectedColor : FontManager.MenuNotSelectedColor;
                spriteBatch.DrawString(captionFont, SessionManager.CurrentSession.Stages[i].StageDisplayname,
                    menuHolderPosition + new Vector2(0, i * captionFont.LineSpacing * 2), color * alpha);
            }
            if (_displayPurchaseMessage)
            {
                spriteBatch.DrawString(headerFont, MESSAGE_PURCHASE, pageSelectedPosition, FontManager.RestrictionColor * alpha);
            }
            continueButton.Draw(spriteBatch, TransitionAlpha);
            menuButton.Draw(spriteBatch, TransitionAlpha);
            if (canPageLeft)
                pageLeftButton.Draw(spriteBatch, TransitionAlpha);
            if (canPageRight)
                pageRightButton.Draw(spriteBatch, TransitionAlpha);
            ScreenManager.EndSpriteBatch();

            base.Draw(gameTime);
        }
    }
}

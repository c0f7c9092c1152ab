using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.GamerServices;
using MK.Common;
using MK.Managers;
using MK.Storage;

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

        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {
            base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);
            pageLeftButton.Update(gameTime);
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

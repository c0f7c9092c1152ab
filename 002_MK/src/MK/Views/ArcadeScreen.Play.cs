using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;

namespace MK.Views
{
    /// <summary>
    /// The arcade: the katz come down the lanes at the water pistols; the challenge ends it, all
    /// the katz disapurred or the home base overrun.
    /// </summary>
    public partial class ArcadeScreen
    {
        public override void LoadContent()
        {
            _arcadeShooters = new List<Shooter>();
            _linePositions = new Dictionary<int, GameMarker>();
            base.LoadContent();
        }

        /// <summary>
        /// The pistols and the lines the katz attack them from follow the towers on the map; once
        /// the challenge is over, the prompt comes up with the arcade's caption.
        /// </summary>
        public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
        {
            _arcadeShooters.Clear();
            _linePositions.Clear();
            foreach (GameItem tower in TowerManager.ActiveTowers)
            {
                if (tower is Shooter)
                    _arcadeShooters.Add((Shooter)tower);
                _linePositions[tower.Id] = new GameMarker(tower.Position);
            }
            base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);
            if (SessionManager.GameState == SessionManager.GameStateOption.Complete && HudManager.IsCompleting
                && !HudManager.IsWaitingOnMessage && !_isWaitingForUser)
            {
                _hasWon = HudManager.HasWon;
                StartEndGamePrompt(gameTime);
            }
        }

        public override void HandleInput(GameTime gameTime)
        {
            if (HandleEndGamePrompt())
                return;
            base.HandleInput(gameTime);
        }

        public override void Draw(GameTime gameTime)
        {
            base.Draw(gameTime);
            if (_isWaitingForUser)
                DrawEndGamePrompt(MESSAGE_PRESS, MESSAGE_TO_CONTINUE);
        }

        /// <summary>
        /// A katz attacks the tower of that id from its line.
        /// </summary>
        public GameMarker GetLinePosition(int id)
        {
            GameMarker marker;
            _linePositions.TryGetValue(id, out marker);
            return marker;
        }

        /// <summary>
        /// A group of katz came in: they all count among the katz to disapurr.
        /// </summary>
        private void HandleGroupActivated()
        {
            _originalCharacterCount += CharacterManager.CurrentCharacters.Count + CharacterManager.SpawnsToCreate.Count;
        }

        private void ArcadeScreen_Exiting(object sender, EventArgs e)
        {
            CharacterManager.UnsubscribeGroupActivated(HandleGroupActivated);
            SessionManager.EndSession();
        }
    }
}

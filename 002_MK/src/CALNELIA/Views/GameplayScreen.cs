/*
 * Runs the main gameplay screen, which can be resumed. Init names the screen and subscribes to its
 * Exiting event. The back button shows the pause screen at the session's current time.
 * StartEndGamePrompt sets a waiting flag that makes Draw add a prompt after the session's own
 * drawing.
 */
using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using CALNELIA.Common;
using CALNELIA.Items;
using CALNELIA.Managers;
using CALNELIA.Storage;
using RALLARIO.Common.Define.Content;

namespace CALNELIA.Views
{
	public partial class GameplayScreen : GameScreen
	{

		protected const string MESSAGE_PRESS = "Press  ";
		protected const string MESSAGE_TO_CONTINUE = "  to Continue";



		#region Fields
		protected Vector2 startMessagePosition;
		protected int startMessageWidth;


		#region saving
		private ChallengeState.ChallengeStatusOption _challengeStatePriorToSaving;
		#endregion
		#endregion

		#region Properties
		public override bool CanResume { get { return true; } }
		#endregion


		protected override void InitEvents()
		{
			// Each call adds the handler again, so InitEvents is meant to run once, as Init calls
			// it.
			this.Exiting += GameplayScreen_Exiting;
		}

		protected override void Init()
		{
			_screenName = "GameplayScreen";

			InitEvents();
		}

		protected void StartEndGamePrompt(GameTime gameTime)
		{
			this._isWaitingForUser = true;
		}

		protected void HandleBackButton(EventArgs args)
		{
			// Pause the game and show the PauseScreen.
			ShowPauseScreen(SessionManager.CurrentTime);
		}

		public override void Draw(GameTime gameTime)
		{
			// Nothing is drawn while exiting. Otherwise the session draws first, so the prompt is
			// drawn over it.
			if (!IsExiting)
			{
				SessionManager.Draw(gameTime);

				if (this._isWaitingForUser)
				{
					DrawPrompt(gameTime);
				}
			}
		}
	}
}

using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

namespace CALNELIA.Views
{
	/// <summary>
	/// The challenge on the screen: its loading, its frames, the pause and the prompt at its end;
	/// it tells the katz where to stand to attack a tower.
	/// </summary>
	public partial class GameplayScreen : CharacterAttackController
	{
		private Texture2D aButtonTexture;

		public GameplayScreen()
		{
			TransitionOnTime = TimeSpan.FromSeconds(0.5);
			TransitionOffTime = TimeSpan.FromSeconds(0.5);
		}

		/// <summary>
		/// Loads the session's current challenge and starts it.
		/// </summary>
		public override void LoadContent()
		{
			SessionManager.LoadChallenge();
			SessionManager.StartChallenge();

			aButtonTexture = ContentCacheManager.GetHudTexture("ButtonABlueUp");
			SpriteFont font = FontManager.GetFont(FontManager.HeaderFontIndex);
			startMessageWidth = (int)font.MeasureString(MESSAGE_PRESS + MESSAGE_TO_CONTINUE).X + font.LineSpacing;
			startMessagePosition = new Vector2((ScreenManager.ScreenBaseDimensions.X - startMessageWidth) / 2,
				HudManager.MapArea.Center.Y + 2 * font.LineSpacing);
		}

		/// <summary>
		/// The session runs while this screen is active and not paused; once the caption of the
		/// end has been read, the prompt comes up.
		/// </summary>
		public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
		{
			base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);

			if (IsActive && !_isPauseShowing && !IsExiting)
			{
				SessionManager.Update(gameTime);

				if (HudManager.IsCompleting && !HudManager.IsWaitingOnMessage && !_isWaitingForUser)
				{
					StartEndGamePrompt(gameTime);
				}
			}
		}

		/// <summary>
		/// At the prompt, Ok or a tap leaves the challenge for the awards when it was won, else
		/// for the challenges; otherwise Back pauses and the HUD takes the input.
		/// </summary>
		public override void HandleInput(GameTime gameTime)
		{
			if (_isWaitingForUser)
			{
				if (InputManager.IsActionTriggered(InputManager.Action.Ok) || InputManager.IsTap)
				{
					AudioManager.PlayCue("Continue");
					_isWaitingForUser = false;
					bool showAwards = HudManager.HasWon && TowerManager.ShowAward;
					ExitScreen();
					if (showAwards)
						ScreenManager.AddScreen(new CardsScreen(true));
					else
						ScreenManager.AddScreen(new ChallengesScreen());
				}
				return;
			}

			if (InputManager.IsActionTriggered(InputManager.Action.Back))
			{
				HandleBackButton(EventArgs.Empty);
				return;
			}

			HudManager.HandleInput(gameTime);
		}

		/// <summary>
		/// Pauses the session and brings the pause screen up over the game.
		/// </summary>
		public override void ShowPauseScreen(GameTime gameTime)
		{
			SessionManager.PauseSession(gameTime);
			_isPauseShowing = true;
			PauseScreen pauseScreen = new PauseScreen();
			pauseScreen.Exiting += PauseScreen_Exiting;
			ScreenManager.AddScreen(pauseScreen);
		}

		public override void PauseScreen_Exiting(object sender, EventArgs args)
		{
			base.PauseScreen_Exiting(sender, args);
			_isPauseShowing = false;
		}

		/// <summary>
		/// "Press (A) to Continue" under the caption of the end.
		/// </summary>
		private void DrawPrompt(GameTime gameTime)
		{
			SpriteBatch spriteBatch = ScreenManager.SpriteBatch;
			SpriteFont font = FontManager.GetFont(FontManager.HeaderFontIndex);
			Vector2 buttonPosition = startMessagePosition + new Vector2(font.MeasureString(MESSAGE_PRESS).X, 0);

			ScreenManager.StartSpriteBatch();
			spriteBatch.DrawString(font, MESSAGE_PRESS, startMessagePosition, FontManager.HighlightColor);
			spriteBatch.Draw(aButtonTexture, new Rectangle((int)buttonPosition.X, (int)buttonPosition.Y, font.LineSpacing, font.LineSpacing), Color.White);
			spriteBatch.DrawString(font, MESSAGE_TO_CONTINUE, buttonPosition + new Vector2(font.LineSpacing, 0), FontManager.HighlightColor);
			ScreenManager.EndSpriteBatch();
		}

		/// <summary>
		/// A katz attacks the tower of that id from the tower's own place: the marker there.
		/// </summary>
		public GameMarker GetLinePosition(int id)
		{
			GameItem tower = TowerManager.ActiveTowers.Find(delegate(GameItem item) { return item.Id == id; });
			return tower == null ? null : new GameMarker(tower.Position);
		}

		/// <summary>
		/// The game of the challenge ends with the screen.
		/// </summary>
		private void GameplayScreen_Exiting(object sender, EventArgs e)
		{
			SessionManager.EndGame();
		}
	}
}

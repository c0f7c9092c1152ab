/*
 * Drives a screen that shows cards one after another. When autoShow is on, Update shows the next
 * card each time cards are loaded and none is showing. Accepting a card's popup plays a cue,
 * clears the showing flag and moves to the next card. While a save is pending, input only triggers
 * the save handling. Otherwise, Ok or a tap with an active session continues before any base input
 * handling.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using CALNELIA.Common;
using CALNELIA.Managers;
using CALNELIA.Storage;
using RALLARIO.Common.Define.Content;

namespace CALNELIA.Views
{
	public partial class CardsScreen : GameScreen
	{
		#region Constants
		const string _BButtonText = "Continue";
		const string _AButtonText = "Select";
		const string _XButtonText = "Delete";
		const int NumberOfColumns = 6;
		const int NumberOfRows = 6;
		#endregion

		#region Fields
		bool areCardsLoaded = false;
		protected int hasFocusAvailableCard;
		protected int selectedAvailableCard;
		protected int hasFocusChosenCard;
		protected int selectedChosenCard;
		protected bool autoShow;
		protected bool isCardShowing;

		Vector2 startMessagePosition;
		int startMessageWidth;

		float scale;
		Vector2 backgroundPosition;
		string aButtonSelectionName;
		string bButtonSelectionName;
		string xButtonSelectionName;

		// Buttons 
		Vector2 bButtonPosition;
		Vector2 bButtonTextPosition;

		Vector2 aButtonPosition;
		Vector2 aButtonTextPosition;

		Vector2 xButtonPosition;
		Vector2 xButtonTextPosition;

		// Card Holder
		Vector2 cardHolderPosition;

		#region Cards
		List<GameItem> allItems = new List<GameItem>();
		List<GameItem> newItems = new List<GameItem>();
		List<Card> availableCards = new List<Card>();
		#endregion
		#endregion

		#region Properties
		public IList<Card> AvailableCards { get { return this.availableCards; } }

		public Card SelectedAvailableCard { get; }
		#endregion

		#region CardPopupHandlers
		private void CardPopupAccepted(object sender, EventArgs e)
		{
			// The cue played is named by the B button label, "Continue".
			AudioManager.PlayCue(_BButtonText);

			isCardShowing = false;
			// Advancing the index first makes ShowNextCard show the following card. Clearing
			// isCardShowing lets Update's auto-show check pass again.
			selectedAvailableCard++;
			ShowNextCard();
		}
		#endregion

		public override void Update(GameTime gameTime, bool otherScreenHasFocus, bool coveredByOtherScreen)
		{
			if (this.autoShow && this.areCardsLoaded && !isCardShowing)
			{
				ShowNextCard();
			}

			base.Update(gameTime, otherScreenHasFocus, coveredByOtherScreen);
		}

		#region HandleInput
		public override void HandleInput(GameTime gameTime)
		{
			// During a save, base.HandleInput is not called, so input other than Ok or a tap is
			// dropped.
			if (_isWaitingOnStorage)
			{
				// eat input while saving
				if (InputManager.IsActionTriggered(InputManager.Action.Ok) ||
					InputManager.IsTap)
				{
					HandleSaveProfile();
				}
			}
			else
			{

				if (InputManager.IsActionTriggered(InputManager.Action.Ok) ||
					InputManager.IsTap)
				{
					// With no active session, Ok or a tap falls through to base.HandleInput.
					if (SessionManager.IsActive)
					{
						Continue();
						return;
					}
				}

				base.HandleInput(gameTime);
			}
		}
		#endregion

		#region Events
		private void Continue(Object sender, EventArgs e)
		{
			Continue();
		}
		#endregion

		#region OnCancel
		protected void OnCancel()
		{
			string progressName = String.Empty;
			if (SessionManager.IsActive)
			{
			}
		}
		#endregion
	}
}

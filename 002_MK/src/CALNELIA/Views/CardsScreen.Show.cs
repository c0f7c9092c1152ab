using System;
using System.Collections.Generic;
using System.IO;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using RALLARIO.Common.Define.Content;

namespace CALNELIA.Views
{
	/// <summary>
	/// The player's kardz. Shown after a won challenge, the kardz it awards that the player did not
	/// own join the profile and come up one by one, each on its card detail popup; then the
	/// profile is saved through the saving screen, and Ok goes on to the challenges.
	/// </summary>
	public partial class CardsScreen
	{
		private const string _TitleText = "Kardz";
		private Texture2D aButtonTexture;

		public CardsScreen(bool autoShow)
		{
			this.autoShow = autoShow;
			TransitionOnTime = TimeSpan.FromSeconds(0.5);
			TransitionOffTime = TimeSpan.FromSeconds(0.5);
		}

		public override void LoadContent()
		{
			aButtonSelectionName = "ButtonABlueUp";
			bButtonSelectionName = "ButtonBBlueUp";
			xButtonSelectionName = "ButtonXBlueUp";
			aButtonTexture = ContentCacheManager.GetHudTexture(aButtonSelectionName);
			scale = 0.5f;
			backgroundPosition = new Vector2(360, 24);
			cardHolderPosition = new Vector2(360, 80);
			aButtonPosition = new Vector2(560, 640);
			aButtonTextPosition = aButtonPosition + new Vector2(aButtonTexture.Width + 8, 16);
			storageMessagePosition = new Vector2(360, 560);

			PlayerState player = SessionManager.Profile.Player;
			if (player.InventoryContentNames == null)
				player.InventoryContentNames = new List<string>();
			if (autoShow && TowerManager.AwardCards != null)
			{
				foreach (Card award in TowerManager.AwardCards)
				{
					string name = ((BaseItem)award.Item).Name;
					if (!player.InventoryContentNames.Contains(name))
					{
						player.InventoryContentNames.Add(name);
						newItems.Add(new GameItem(ContentCacheManager.GetItemContent(name)));
					}
				}
			}
			player.LoadInventory();
			allItems = player.Inventory;

			foreach (GameItem item in allItems)
			{
				if (availableCards.Count == NumberOfColumns * NumberOfRows)
					break;
				Card card = TowerManager.CreateCard(item.ItemContent);
				int index = availableCards.Count;
				card.Position = cardHolderPosition + new Vector2(index % NumberOfColumns * (Card.Size.X * scale + 8), index / NumberOfColumns * (Card.Size.Y * scale + 8));
				availableCards.Add(card);
			}
			selectedAvailableCard = 0;
			areCardsLoaded = true;
		}

		/// <summary>
		/// The next new kard comes up on its popup; after the last the showing is over and the
		/// profile is saved.
		/// </summary>
		private void ShowNextCard()
		{
			if (selectedAvailableCard < newItems.Count)
			{
				CardDetailPopup popup = new CardDetailPopup(newItems[selectedAvailableCard]);
				popup.Accepted += CardPopupAccepted;
				popup.Cancelled += CardPopupAccepted;
				isCardShowing = true;
				ScreenManager.AddScreen(popup);
			}
			else
			{
				autoShow = false;
				ScreenManager.AddScreen(new SavingScreen(true, HandleSaveProfile));
			}
		}

		/// <summary>
		/// Saves the profile the player plays; while the storage cannot be written, the screen
		/// waits on it.
		/// </summary>
		private void HandleSaveProfile()
		{
			_isWaitingOnStorage = false;
			if (StorageManager.CurrentProfile == null)
				return;
			try
			{
				StorageManager.SaveProfile(StorageManager.CurrentProfile, null);
			}
			catch (IOException)
			{
				_isWaitingOnStorage = true;
			}
			catch (UnauthorizedAccessException)
			{
				_isWaitingOnStorage = true;
			}
		}

		/// <summary>
		/// On to the challenges; when the game is won, on to the win.
		/// </summary>
		private void Continue()
		{
			AudioManager.PlayCue("Continue");
			ExitScreen();
			if (SessionManager.CurrentSession.IsGameWon)
				ScreenManager.AddScreen(new WinScreen());
			else
				ScreenManager.AddScreen(new ChallengesScreen());
		}

		public override void Draw(GameTime gameTime)
		{
			SpriteBatch spriteBatch = ScreenManager.SpriteBatch;
			SpriteFont captionFont = FontManager.GetFont(FontManager.CaptionFontIndex);
			float alpha = TransitionAlpha / 255f;

			ScreenManager.StartSpriteBatch();
			spriteBatch.DrawString(FontManager.GetFont(FontManager.HeaderFontIndex), _TitleText, backgroundPosition, FontManager.TitleColor * alpha);
			foreach (Card card in availableCards)
			{
				card.Draw(spriteBatch, scale, true, gameTime);
			}
			if (_isWaitingOnStorage)
			{
				spriteBatch.DrawString(captionFont, MESSAGE_STORAGE_RECONNECT, storageMessagePosition, FontManager.RestrictionColor * alpha);
				spriteBatch.DrawString(captionFont, MESSAGE_STORAGE_PRESS + "A" + MESSAGE_STORAGE_WHEN_READY,
					storageMessagePosition + new Vector2(0, captionFont.LineSpacing), FontManager.RestrictionColor * alpha);
			}
			spriteBatch.Draw(aButtonTexture, aButtonPosition, Color.White * alpha);
			spriteBatch.DrawString(captionFont, _BButtonText, aButtonTextPosition, FontManager.DisplayColor * alpha);
			ScreenManager.EndSpriteBatch();
		}
	}
}

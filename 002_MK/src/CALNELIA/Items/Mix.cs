/*
 * Defines Mix, a Tower that can also be stacked and used on items. Init starts the idle sprite's
 * "IdleNormal" animation. Damage does nothing, so a Mix ignores damage. The modifier getters pass
 * through the lists held by the underlying item. Binary Save and Load add cycleTime after the base
 * tower data.
 */
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using System.Xml;
using System.IO;
using CALNELIA.Common;
using RALLARIO.Common.Define.Content;
using System.Collections.Generic;

namespace CALNELIA.Items
{
	public class Mix : Tower, Stackable
	{
		#region Counters
		protected static string COUNTER_NAME_START_WAIT = "START_WAIT";
		protected static string COUNTER_NAME_CYCLE_WAIT = "CYCLE_WAIT";
		#endregion

		protected int cycleTime = 0;
		public int StartTime { get { return this.startTime; } }

		#region Constructor
		public Mix()
			: base()
		{
		}
		public Mix(BaseItem baseItem)
			: base(baseItem)
		{
		}
		#endregion

		public override void Init()
		{
			base.Init();

			// The idle sprite is drawn, and its animation starts on it.
			this.drawSprite = this.idleSprite;

			this.drawSprite.PlayAnimation("IdleNormal");

		}
		#region Init and Term
		public override void Term()
		{

			base.Term();
		}
		#endregion

		#region Update and Draw
		public override void Update(GameTime gameTime)
		{
			base.Update(gameTime);
		}

		public override void Draw(GameTime gameTime, Microsoft.Xna.Framework.Graphics.SpriteBatch spriteBatch)
		{
			base.Draw(gameTime, spriteBatch);
		}
		#endregion

		/// <summary>
		/// The empty override takes the place of the base Damage, which is never called, so damage
		/// has no effect on a Mix.
		/// </summary>
		public override void Damage(GameTime gameTime, int amount)
		{
		}
		#region Resume
		public bool CheckBeforeUse(GameItem item) { return false; }
		public bool CanUse(GameItem item) { return true; }

		//For when item used on Mix
		public List<ItemStatisticModifier> GetItemUseModifiers()
		{
			return this.item.ItemStatisticModifications;
		}
		public List<CharacterStatisticModifier> GetCharacterUseModifiers()
		{
			return this.item.CharacterStatisticModifications;
		}


		//For when Mix used on item
		public List<ItemStatisticModifier> GetItemTargetModifiers()
		{
			// Callers must handle null here, while the other three getters pass through the item's
			// lists.
			return null;
		}
		public List<CharacterStatisticModifier> GetCharacterTargetModifiers()
		{
			return this.item.TargetCharacterStatisticModifications;
		}

		public override void Resume()
		{
			base.Resume();
		}
		#endregion

		#region Read/Write
		public override void Load(BinaryReader reader)
		{
			base.Load(reader);

			// cycleTime is read right after the base fields, where Save writes it, so the two
			// methods must change together or later fields will be misread.
			this.cycleTime = reader.ReadInt32();
		}

		public override void Save(BinaryWriter writer)
		{
			base.Save(writer);

			writer.Write(this.cycleTime);
		}

		public override void Save(XmlWriter xmlWriter)
		{
			base.Save(xmlWriter);

		}

		public override void Load(XmlReader xmlReader)
		{
			base.Load(xmlReader);
		}

		#endregion
	}
}

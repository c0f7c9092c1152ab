using System.IO;
using System.Linq;
using System.Xml;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MK.Common;
using MK.Common.EventInput;
using MK.Managers;
using RALLARIO.Common.Define.Content;

namespace MK.Items
{
	/// <summary>
	/// A shield that captures instead of taking damage; it is removed through SelfDestruct.
	/// </summary>
	public class TrapBlock : Shield
	{
		protected bool _canCapture;
		protected bool _hasCaptured;

		protected bool _canReclaim;

		#region Initialization

		public TrapBlock()
		{}

		public TrapBlock(BaseItem baseItem)
			: base(baseItem)
		{}

		/// <summary>
		/// The base runs first. Without a start delay, the trap skips its starting phase and can
		/// capture at once; otherwise _canCapture keeps its prior value.
		/// </summary>
		public override void Init()
		{
			base.Init();

			if (startTime <= 0)
			{
				isStarting = false;
				_canCapture = true;
			}

			drawSprite = idleSprite;

			_canReclaim = false;
		}

		public override void Term()
		{
			base.Term();
		}

		#endregion

		#region Drawing

		public override void Draw(GameTime gameTime, SpriteBatch spriteBatch)
		{
			base.Draw(gameTime, spriteBatch);
		}
		#endregion

		#region Game Logic

		/// <summary>
		/// Lowers Durability by 1000, stops capturing and flags the trap for termination.
		/// </summary>
		public void SelfDestruct(GameTime gameTime)
		{
			ApplyStatisticModifier(ItemStatistic.ItemStatisticType.Durability, -1000);
			_canCapture = false;
			_canTerm = true;
		}

		/// <summary>
		/// Empty, so ordinary damage never wears a trap down.
		/// </summary>
		public override void Damage(GameTime gameTime, int amount)
		{}

		#endregion

		#region Properties

		public bool CanReclaim
		{
			get { return _canReclaim; }
		}

		#endregion

		#region ISaveable Members

		public override void Resume()
		{
			base.Resume();
		}

		#region Binary

		/// <summary>
		/// Adds no fields of its own; the binary layout is the same as the base's.
		/// </summary>
		public override void Load(BinaryReader reader)
		{
			base.Load(reader);
		}

		public override void Save(BinaryWriter writer)
		{
			base.Save(writer);
		}

		#endregion

		#region Xml

		/// <summary>
		/// Saves the current state into Xml
		/// </summary>
		/// <param name="xmlWriter">Represents a writer that provides fast, non-cached, forward-only way to generate Xml content</param>
		public override void Save(XmlWriter xmlWriter)
		{
			base.Save(xmlWriter);
		}

		/// <summary>
		/// Loads the previously saved state from Xml
		/// </summary>
		/// <param name="xmlReader">Represents a reader that provides fast, non-cached, forward-only access to Xml data</param>
		public override void Load(XmlReader xmlReader)
		{
			base.Load(xmlReader);
		}
		#endregion
		#endregion
	}
}

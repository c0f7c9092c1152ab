using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using CALNELIA.Common;
using CALNELIA.Managers;
using RALLARIO.Common.Define.Content;
using System.IO;
using System.Xml;


namespace CALNELIA.Items
{
	public class SourceTap : Tower, Capturable
	{
		#region Counters
		protected static string COUNTER_NAME_START_WAIT = "START_WAIT";
		static string COUNTER_NAME_RECHARGE_WAIT = "RECHARGE_WAIT";
		static string COUNTER_NAME_CYCLE_WAIT = "CYCLE_WAIT";
		#endregion

		#region Fields

		protected int rechargeTime = 0;
		protected int rechargeMultiplier = 1;
		protected int cycleTime = 0;

		bool _needsWind = false;
		int _usingNormalInterval = 0;
		int _usingDamagedInterval = 0;
		int _idleNormalInterval = 0;
		int _idleDamagedInterval = 0;
		protected bool _isPumping = false;

		TowerSource sourceTapped = null;

		// to make serialization easier, tap must be a capturable
		protected bool _isCaptured = false;

		int sourceTappedId;
		#endregion

		#region Constructor
		public SourceTap()
			: base()
		{
		}
		public SourceTap(BaseItem baseItem)
			: base(baseItem)
		{
			this.rechargeMultiplier = 1;
		}
		#endregion

		#region Init and Term
		/// <summary>
		/// A tap that is not automated, a wind mill, needs wind to pump.
		/// </summary>
		public override void Init()
		{
			base.Init();
			this._needsWind = !this.isAutomated;
		}

		public override void Term()
		{
			base.Term();
		}
		#endregion

		#region Properties

		public bool NeedsWind { get { return this._needsWind; } }

		public override void Update(GameTime gameTime)
		{
			base.Update(gameTime);
		}

		public bool IsPumping { get { return this._isPumping; } }

		public TowerSource SourceTapped { get { return this.sourceTapped; } }

		/// <summary>
		/// Tells the source it was untapped before dropping the reference; clearing happens even
		/// when nothing was tapped.
		/// </summary>
		public void UnlinkToSources(GameTime gameTime)
		{
			if (this.sourceTapped != null)
			{
				this.sourceTapped.UnTap(gameTime);
			}
			this.sourceTapped = null;
			this.sourceTappedId = 0;

		}

		#endregion

		#region Capturable Methods

		public void Capture(GameTime gameTime)
		{
			// CanCapture always returns true, so any tap can be captured and this sets the flag
			// unconditionally.
			this._isCaptured = true;

			// Tell it that it can now be cleaned when it is off screen, or can be term'ed early.

			this._canTerm = true;  // this will clean up its reference to click events - this is because this is captured, and put in the player's collection.
		}

		public bool IsCaptured { get { return this._isCaptured; } }

		public bool CanCapture(GameTime gameTime)
		{
			return true;
		}

		#endregion

		#region Read/Write

		/// <summary>
		/// Reads must follow the exact order Save writes; any change to one side must be mirrored
		/// in the other.
		/// </summary>
		public override void Load(BinaryReader reader)
		{
			base.Load(reader);

			this._isPumping = reader.ReadBoolean();
			this.cycleTime = reader.ReadInt32();
			this.rechargeTime = reader.ReadInt32();

			// The flag written by Save says whether a tapped source id follows; without it the
			// next fields would be misread.
			if (reader.ReadBoolean())
				this.sourceTappedId = reader.ReadInt32();

			this._needsWind = reader.ReadBoolean();

			this._idleDamagedInterval = reader.ReadInt32();
			this._idleNormalInterval = reader.ReadInt32();
			this._usingDamagedInterval = reader.ReadInt32();
			this._usingNormalInterval = reader.ReadInt32();
		}

		public override void Save(BinaryWriter writer)
		{
			base.Save(writer);

			writer.Write(this._isPumping);
			writer.Write(this.cycleTime);
			writer.Write(this.rechargeTime);

			// Writes false with no id when untapped, or true followed by the id, matching the
			// conditional read in Load; a loaded id not yet resolved to its source is kept.
			if (this.sourceTapped == null && this.sourceTappedId == 0)
				writer.Write(false);
			else
			{
				writer.Write(true);
				writer.Write(this.sourceTapped != null ? this.sourceTapped.Id : this.sourceTappedId);
			}

			writer.Write(this._needsWind);

			writer.Write(this._idleDamagedInterval);
			writer.Write(this._idleNormalInterval);
			writer.Write(this._usingDamagedInterval);
			writer.Write(this._usingNormalInterval);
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

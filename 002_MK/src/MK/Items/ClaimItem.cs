/*
 * A game item implementing Claimable that tracks dropped, claimed and auto-claim flags and writes
 * them to binary saves after the base item's state. The claim-wait stop handler marks the item
 * complete. The XML save and load add nothing beyond the base item.
 */
using System.IO;
using System.Xml;
using Microsoft.Xna.Framework;
using MK.Common;
using RALLARIO.Common.Define.Content;

namespace MK.Items
{
	public partial class ClaimItem : GameItem, Claimable
	{
		private static string COUNTER_NAME_CLAIM_WAIT = "CLAIM_WAIT";

		protected bool _isDropped;
		protected bool _isClaimed;
		protected bool _autoClaim;

		#region Initialization

		public ClaimItem()
		{}

		public ClaimItem(BaseItem baseItem)
			: base(baseItem)
		{}

		#endregion

		#region Game Logic

		public void handleClaimWaitStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
		{
			isComplete = true;
		}

		#endregion

		#region ISaveable Members

		#region Binary

		public override void Load(BinaryReader reader)
		{
			base.Load(reader);
			// Reads must follow Save's order exactly: base state, then dropped, claimed and
			// auto-claim. Any reordering shifts every field read after it.
			_isDropped = reader.ReadBoolean();
			_isClaimed = reader.ReadBoolean();
			_autoClaim = reader.ReadBoolean();
		}

		public override void Save(BinaryWriter writer)
		{
			base.Save(writer);
			writer.Write(_isDropped);
			writer.Write(_isClaimed);
			writer.Write(_autoClaim);
		}

		#endregion

		#region Xml

		public override void Save(XmlWriter xmlWriter)
		{
			base.Save(xmlWriter);
		}

		public override void Load(XmlReader xmlReader)
		{
			base.Load(xmlReader);
		}

		#endregion
		#endregion
	}
}

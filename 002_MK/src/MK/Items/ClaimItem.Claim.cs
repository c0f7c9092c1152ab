using Microsoft.Xna.Framework;
using RALLARIO.Common.Define.Content;

namespace MK.Items
{
	/// <summary>
	/// The collar on the map: dropped where its katz disapurred, it waits to be claimed for the
	/// coin it is worth, its Value, and goes when its wait is over.
	/// </summary>
	public partial class ClaimItem
	{
		/// <summary>
		/// Milliseconds a dropped item waits to be claimed.
		/// </summary>
		private const int _CLAIM_WAIT_TIME = 15000;

		public override void Init()
		{
			base.Init();
			_counters.Add(COUNTER_NAME_CLAIM_WAIT, handleClaimWaitStop);
		}

		public bool IsDropped
		{
			get { return _isDropped; }
		}

		public bool IsClaimed
		{
			get { return _isClaimed; }
		}

		public bool IsComplete
		{
			get { return isComplete; }
		}

		/// <summary>
		/// The item lies on the map and its wait starts.
		/// </summary>
		public void Drop(GameTime gameTime)
		{
			_isDropped = true;
			_counters.Start(COUNTER_NAME_CLAIM_WAIT, gameTime, _CLAIM_WAIT_TIME);
		}

		/// <summary>
		/// Claims the item: it is complete, and what it is worth is returned; an item claimed
		/// already or gone is worth nothing.
		/// </summary>
		public int Claim(GameTime gameTime)
		{
			if (_isClaimed || isComplete)
			{
				return 0;
			}
			_isClaimed = true;
			isComplete = true;
			_counters.Stop(COUNTER_NAME_CLAIM_WAIT);
			ItemStatisticStatus value = GetStatisticStatus(ItemStatistic.ItemStatisticType.Value);
			return value == null ? 0 : value.CurrentValue;
		}
	}
}

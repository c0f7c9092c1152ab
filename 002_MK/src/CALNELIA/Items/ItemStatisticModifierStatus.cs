/*
 * Tracks the runtime state of one item statistic modifier. It holds the count of pending
 * applications, the count of applied ones and the total value applied, plus an age measured
 * against an optional lifetime in milliseconds, a duration age and a frequency time. Callers fill
 * these through the Set methods or the Age and Lifetime setters. Apply then moves one application
 * from pending to applied, but only while CanBeApplied holds. Age, duration age and frequency time
 * all start at TimeSpan.MinValue.
 */
using System;
using RALLARIO.Common.Define.Content;
using CALNELIA.Storage;
using CALNELIA.Characters;
using CALNELIA.Managers;
using CALNELIA.Common;
using System.IO;
using System.Xml;

namespace CALNELIA.Items
{
	public class ItemStatisticModifierStatus
	{
		protected const int maxLifetime = 600000;

		private int appliedCount = 0;
		private int totalAppliedValue = 0;



		#region Properties

		System.TimeSpan durationAge = System.TimeSpan.MinValue;
		public System.TimeSpan DurationAge { get { return this.durationAge; } }
		public void SetDurationAge(System.TimeSpan durationAge)
		{
			this.durationAge = durationAge;
		}

		System.TimeSpan frequencyTime = System.TimeSpan.MinValue;
		public System.TimeSpan FrequencyTime {get { return this.frequencyTime; } }
		public void SetFrequencyTime(System.TimeSpan frequencyTime)
		{
			this.frequencyTime = frequencyTime;
		}

		/// <summary>
		/// Example: with 3 pending and 0 applied, an allowed call leaves 2 pending and 1 applied.
		/// Once pending reaches 0 or the status expires, calls change nothing. TotalAppliedValue is
		/// not changed here.
		/// </summary>
		public void Apply()
		{
			if (this.CanBeApplied)
			{
				this.pendingApplications--;
				this.appliedCount ++;
			}
		}

		public int AppliedCount { get { return this.appliedCount; } }
		public void SetAppliedCount(int value)
		{
			this.appliedCount = value;
		}

		public int TotalAppliedValue { get { return this.totalAppliedValue; } }
		public void SetTotalAppliedValue(int value)
		{
			this.totalAppliedValue = value;
		}

		System.TimeSpan age;
		public virtual System.TimeSpan Age
		{
			get { return this.age; }
			set { this.age = value; }
		}

		protected System.Random random;

		int lifetime =0;
		public virtual int Lifetime
		{
			get { return this.lifetime; }
			set { this.lifetime = value; }
		}


		#region Constructor

		public ItemStatisticModifierStatus()
			: base()
		{
			this.age = System.TimeSpan.MinValue;
		}
		#endregion

		protected bool canRepeat;
		public bool CanRepeat { get { return this.canRepeat; } }
		public void SetCanRepeat(bool canRepeat)
		{
			this.canRepeat = canRepeat;
		}

		/// <summary>
		/// A lifetime of zero or less means the status never expires, whatever its age.
		/// </summary>
		public bool HasLifetime { get { return this.lifetime > 0; } }

		/// <summary>
		/// Expired once the age, in milliseconds, reaches a lifetime; an age not started
		/// (MinValue) has not.
		/// </summary>
		public bool HasExpired { get { return this.HasLifetime && this.age.TotalMilliseconds >= this.lifetime; } }

		public bool IsComplete { get; }

		/// <summary>
		/// Apply lowers this only while it is above zero, since CanBeApplied requires that.
		/// </summary>
		protected int pendingApplications;
		public int PendingApplications { get { return this.pendingApplications; } }

		public void SetPendingApplications(int value)
		{
			this.pendingApplications = value;
		}

		/// <summary>
		/// Because IsComplete is always false, this reduces to whether the status has not expired
		/// and pending applications remain above zero.
		/// </summary>
		public bool CanBeApplied { get { return !this.HasExpired && !this.IsComplete && this.pendingApplications > 0; } }


		#region Resume
		public void Resume()
		{

		}
		#endregion
		#endregion

		#region Read/Write
		public void Load(System.IO.BinaryReader reader)
		{
			
		}

		public void Save(System.IO.BinaryWriter writer)
		{
			
		}

		public void Load(XmlReader xmlReader)
		{

		}
		#endregion
	}
}

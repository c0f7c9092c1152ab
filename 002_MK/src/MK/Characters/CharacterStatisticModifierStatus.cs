using System;
using System.Linq;
using Microsoft.Xna.Framework;
using MK.Managers;
using System.Xml;
using MK.Items;
using RALLARIO.Common.Define.Content;

namespace MK.Characters
{
    /// <summary>
    /// Managed the status of a single Statistic.
    /// </summary>
    public partial class CharacterStatisticModifierStatus
    {
        /// <summary>
        /// Maximum lifetime in milliseconds: 600000 ms is 10 minutes.
        /// </summary>
        protected const int maxLifetime = 600000;
        protected Random random;

        protected int characterId;

        protected GameItem usable;

        /// <summary>
        /// Get the modifier object.
        /// </summary>
        public CharacterStatisticModifier Modifier
        {
            get { return modifier; }
        }

        /// <summary>
        /// Gets the age of the duration of the current application.
        /// </summary>
        public TimeSpan DurationAge
        {
            get { return durationAge; }
        }

        /// <summary>
        /// Set the age of the duration.
        /// </summary>
        /// <param name="durationAge"></param>
        public void SetDurationAge(TimeSpan durationAge)
        {
            this.durationAge = durationAge;
        }

        /// <summary>
        /// Gets the frequency timer.
        /// </summary>
        public TimeSpan FrequencyTime
        {
            get { return frequencyTime; }
        }

        /// <summary>
        /// Sets the frequency timer.
        /// </summary>
        /// <param name="frequencyTime"></param>
        public void SetFrequencyTime(TimeSpan frequencyTime)
        {
            this.frequencyTime = frequencyTime;
        }

        /// <summary>
        /// Applies the statistic modifier once.
        /// </summary>
        public void Apply()
        {
            // Each applied use takes one pending application and adds one to the applied count.
            if (CanBeApplied)
            {
                pendingApplications--;
                appliedCount++;
            }
        }

        private int appliedCount = 0;
        /// <summary>
        /// Gets the amounts of times the modifier as been applied.
        /// </summary>
        public int AppliedCount
        {
            get { return appliedCount; }
        }

        /// <summary>
        /// Sets the absolute applied count.
        /// </summary>
        /// <param name="appliedCount"></param>
        public void SetAppliedCount(int appliedCount)
        {
            this.appliedCount = appliedCount;
        }

        int totalAppliedValue = 0;
        /// <summary>
        /// Gets the totals amount all values.
        /// </summary>
        public int TotalAppliedValue
        {
            get { return totalAppliedValue; }
        }

        /// <summary>
        /// Sets the total of the applied values.
        /// </summary>
        /// <param name="appliedValue"></param>
        public void SetTotalAppliedValue(int appliedValue)
        {
            this.totalAppliedValue = appliedValue;
        }

        /// <summary>
        /// The amount of time that this modifier is activated.
        /// </summary>
        public virtual TimeSpan Age
        {
            get { return age; }
            set { age = value; }
        }

        int lifetime = 0;
        public virtual int Lifetime
        {
            get { return lifetime; }
            set { lifetime = value; }
        }

        public CharacterStatisticModifierStatus()
        {
            // MinValue marks a timer that has not started.
            durationAge = TimeSpan.MinValue;
            frequencyTime = TimeSpan.MinValue;
            age = TimeSpan.MinValue;
            // The fixed seed gives the same random sequence on every run.
            random = new Random(1000000);
        }

        protected bool canRepeat = false;
        /// <summary>
        /// Can another use of this item reapply this modifier once the current instance expires.
        /// </summary>
        public bool CanRepeat
        {
            get { return canRepeat; }
        }

        /// <summary>
        /// Sets whether another use of this item reapply this modifier once the current instance expires.
        /// </summary>
        /// <param name="canRepeat"></param>
        public void SetCanRepeat(bool canRepeat)
        {
            this.canRepeat = canRepeat;
        }

        /// <summary>
        /// A lifetime of zero or less means the modifier never expires.
        /// </summary>
        public bool HasLifetime
        {
            get { return lifetime > 0; }
        }

        public bool HasExpired
        {
            get
            {
                // Expired once its age, in milliseconds, reaches the lifetime; an age not started
                // (MinValue) has not.
                if (HasLifetime)
                {
                    return (age.TotalMilliseconds >= lifetime);
                }

                return false;
            }
        }

        public bool IsComplete
        {
            get
            {
                return false;
            }
        }

        protected int pendingApplications = 0;
        public int PendingApplications
        {
            get { return pendingApplications; }
        }

        public void SetPendingApplications(int pending)
        {
            pendingApplications = pending;
        }

        public bool CanBeApplied
        {
            get
            {
                // Needs at least one pending application; with zero pending, Apply does nothing.
                return !HasExpired
                        && !IsComplete
                        && pendingApplications > 0;
            }
        }

        /// <summary>
        /// Loads the state information from the supplied object.
        /// </summary>
        /// <remarks>
        /// This method works in conjunction with the SaveState() method. When you save the state
        /// of a session it is stored in this object. 
        /// </remarks>
        public void Resume()
        {
        }

        /// <summary>
        /// Load the state of this status.
        /// </summary>
        /// <param name="xmlReader"></param>
        public void Load(XmlReader xmlReader)
        {

        }
    }
}

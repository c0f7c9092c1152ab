using System.Collections.Generic;
using System.Linq;
using RALLARIO.Common.Define.Content;
using Microsoft.Xna.Framework;
using MK.Managers;
using Microsoft.Xna.Framework.Graphics;
using System.Xml;
using MK.Common;

namespace MK.Items
{
    /// <summary>
    /// Managed the status of a single Statistic.
    /// The animation of the values displayed.
    /// </summary>
    public partial class ItemStatisticStatus
    {
        /// <summary>
        /// Largest number of historical values kept.
        /// </summary>
        public const int queueThreshold = 60;

        private bool isDirty = false;

        private Queue<int> historical;


        /// <summary>
        /// Gets this Statistic.
        /// </summary>
        public ItemStatistic Statistic
        {
            get { return statistic; }
        }

        /// <summary>
        /// Gets the absolute value of this Statistic.
        /// </summary>
        public int Value
        {
            get { return statistic.Value; }
        }

        /// <summary>
        /// Gets the current value of this Statistic.
        /// </summary>
        public int CurrentValue
        {
            get
            {
                return statistic.CurrentValue;
            }
        }

        /// <summary>
        /// Update this statistics absolute value.
        /// </summary>
        /// <param name="stat"></param>
        public void UpdateStatistic(ItemStatistic stat)
        {
            // The old value is stored before it is replaced, so the history keeps the previous
            // value.
            addHistoryValue(statistic.Value);
            statistic = stat;
        }

        /// <summary>
        /// Update the current value of this statistic.
        /// </summary>
        /// <param name="value"></param>
        public void UpdateStatisticsValue(int value)
        {
            addHistoryValue(statistic.Value);

            // Negative values are clamped to zero; for example, -5 is stored as 0.
            if (value < 0)
            {
                value = 0;
            }
            statistic.CurrentValue = value;
            // Stays set until AcceptChange clears it.
            isDirty = true;
        }

        /// <summary>
        /// Use when the state of the stat is pulling towards a target state.
        /// </summary>
        public void AcceptChange()
        {
            isDirty = false;
        }

        /// <summary>
        /// Check if this status has changes.
        /// </summary>
        public bool HasChanges
        {
            get { return isDirty; }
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

using System.Collections.Generic;
using RALLARIO.Common.Define.Content;

namespace MK.Items
{
    public partial class ItemStatisticStatus
    {
        private ItemStatistic statistic;

        /// <summary>
        /// Keeps the given statistic itself; its changes are made on it.
        /// </summary>
        public ItemStatisticStatus(ItemStatistic statistic)
        {
            this.statistic = statistic;
            historical = new Queue<int>();
        }

        /// <summary>
        /// Keeps the last queueThreshold values, dropping the oldest.
        /// </summary>
        private void addHistoryValue(int value)
        {
            historical.Enqueue(value);
            while (historical.Count > queueThreshold)
            {
                historical.Dequeue();
            }
        }
    }
}

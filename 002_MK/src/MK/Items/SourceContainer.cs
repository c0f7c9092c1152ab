using RALLARIO.Common.Define.Content;

namespace MK.Items
{
    /// <summary>
    /// A water tank: it stores the water the sources give, up to its capacity, the value of its
    /// Energy statistic.
    /// </summary>
    public class SourceContainer : GameItem
    {
        public SourceContainer()
        {
        }

        public SourceContainer(BaseItem baseItem)
            : base(baseItem)
        {
        }

        public int Capacity
        {
            get
            {
                ItemStatisticStatus status = GetStatisticStatus(ItemStatistic.ItemStatisticType.Energy);
                return status == null ? 0 : status.Value;
            }
        }
    }
}

using RALLARIO.Common.Define.Content;

namespace MK.Items
{
    public partial class StackTower
    {
        /// <summary>
        /// A stack tower is always checked against the item it is used on.
        /// </summary>
        public bool CheckBeforeUse(GameItem item)
        {
            return true;
        }

        /// <summary>
        /// Usable on an item that is not destroyed and has a statistic the tower's target
        /// modifiers change.
        /// </summary>
        public bool CanUse(GameItem item)
        {
            return !item.IsDestroyed && GetItemTargetModifiers().Exists(delegate(ItemStatisticModifier modifier)
            {
                return item.GetStatisticStatus(modifier.StatisticType) != null;
            });
        }
    }
}

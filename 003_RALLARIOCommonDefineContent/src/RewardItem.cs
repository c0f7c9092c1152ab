/*
 * Describes a reward as data: a name, a description, a qualifier, a value range and an optional
 * content name. It also holds a BaseItem that the content serializer skips and that changes only
 * through SetReward. The qualifier defaults to Points and the range defaults to null, so code
 * reading RewardRange must allow for a missing range.
 */
using System;

namespace RALLARIO.Common.Define.Content
{
    public class RewardItem
    {
        public enum RewardQualifier
        {
            Random,
            Points,
            Level,
            Experience,
            Focus,
            Lure,
            Magic,
            Block,
            /// <summary>
            /// Super is 9, so no member takes the value 8, and Unlockable follows at 10.
            /// </summary>
            Super = 9,
            Unlockable = 10,
            Special = 99
        }

        private string name;
        public string Name
        {
            get { return name; }
            set { name = value; }
        }
        private string description;
        public string Description
        {
            get { return description; }
            set { description = value; }
        }
        private RewardQualifier rewardQualifier = RewardQualifier.Points;
        public RewardQualifier Qualifier
        {
            get { return rewardQualifier; }
            set { rewardQualifier = value; }
        }
        private Int32Range rewardRange = null;
        public Int32Range RewardRange
        {
            get { return rewardRange; }
            set { rewardRange = value; }
        }
        [Microsoft.Xna.Framework.Content.ContentSerializer(Optional = true)]
        public string RewardItemContentName;
        private BaseItem rewardItem;
        [Microsoft.Xna.Framework.Content.ContentSerializerIgnore]
        public BaseItem Reward
        {
            get { return rewardItem; }
        }
        /// <summary>
        /// Stores the given item as is, null included; nothing here checks it against
        /// RewardItemContentName.
        /// </summary>
        public void SetReward(BaseItem rewardItem)
        {            
            this.rewardItem = rewardItem;
        }
    }
}

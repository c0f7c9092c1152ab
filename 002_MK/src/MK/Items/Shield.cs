using RALLARIO.Common.Define.Content;

namespace MK.Items
{
    /// <summary>
    /// An item placed in a lane to stand in the katz' way: blocks, traps, hoses.
    /// </summary>
    public class Shield : GameItem
    {
        public Shield()
        {
        }

        public Shield(BaseItem baseItem)
            : base(baseItem)
        {
        }

        /// <summary>
        /// Whether DaBomb may reclaim the shield; none may unless its class says so.
        /// </summary>
        public virtual bool CanReclaim
        {
            get { return false; }
        }
    }
}

using RALLARIO.Common.Define.Content;

namespace MK.Items
{
    /// <summary>
    /// An item that stands on its tile and acts: pumps, shooters, launchers, carriers, mixes.
    /// </summary>
    public class Tower : GameItem
    {
        /// <summary>
        /// The content of what the tower fires, when it fires something.
        /// </summary>
        protected BaseItem projectileContent;

        public Tower()
        {
        }

        public Tower(BaseItem baseItem)
            : base(baseItem)
        {
        }
    }
}

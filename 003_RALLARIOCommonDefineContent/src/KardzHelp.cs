/*
 * Holds the help data for one card: names and texts, a sprite, build and use costs, recharge time,
 * durability, and defense type and speed. All members are public fields without Optional flags, so
 * content must give each one.
 */
using Microsoft.Xna.Framework.Content;

namespace RALLARIO.Common.Define.Content
{
    /// <summary>
    /// The deserializable content identifying a KardzHelp
    /// </summary>
    public class KardzHelp
    {
        #region Lookup Lists

        /// <summary>
        /// Values follow declaration order with NONE at 0, so VERY_FAST is 5. DefenseTypeOptions
        /// numbers its members the same way, ending with CONTAINER at 7.
        /// </summary>
        public enum DefenseSpeedOptions
        {
            NONE,
            VERY_SLOW,
            SLOW,
            MEDIUM,
            FAST,
            VERY_FAST
        }
        public enum DefenseTypeOptions
        {
            NONE,
            SHOOTER,
            SHIELD,
            INFLUENCER,
            EXPLOSIVE,
            TAP,
            STACKABLE,
            CONTAINER
        }

        #endregion

        public string Name;
        public string Description;
        public string CardTextureName;
        public AnimatingSpriteContent Sprite;
        public string Availability;
        public string AvailabilityDescription;
        public int CostToBuild;
        public int CostToUse;
        public int TimeToRecharge;
        public int Durability;
        public string DurabilityDescription;
        public DefenseTypeOptions DefenseType; 
        public string DefenseDescription; 
        public DefenseSpeedOptions DefenseSpeed;

        public string Special;
        public string SpecialDescription;
        public string Stackables;
        public string StackablesDescription;
    }
}

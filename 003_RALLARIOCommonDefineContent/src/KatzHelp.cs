using Microsoft.Xna.Framework.Content;

namespace RALLARIO.Common.Define.Content
{
    /// <summary>
    /// The deserializable content identifying a KatzHelp
    /// </summary>
    public class KatzHelp
    {
        #region Lookup Lists

        /// <summary>
        /// Lookup list of options for RewardType
        /// </summary>
        public enum RewardTypeOptions
        {
            /// <summary>
            /// The order sets each member's stored number, so add new members at the end.
            /// </summary>
            NONE,
            JEWELLED_COLLAR,
            CASH_AND_COIN,
            JEWEL,
            UNLOCK,
            INFORMATION
        }
        /// <summary>
        /// Lookup list of options for MovementSpeed
        /// </summary>
        public enum MovementSpeedOptions
        {
            NONE,
            VERY_SLOW,
            SLOW,
            MEDIUM,
            FAST,
            VERY_FAST
        }
        /// <summary>
        /// Lookup list of options for MovementType
        /// </summary>
        public enum MovementTypOptions
        {
            NONE,
            WALKER,
            FLYER
        }
        /// <summary>
        /// Lookup list of options for AttackSpeed
        /// </summary>
        public enum AttackSpeedOptions
        {
            NONE,
            VERY_SLOW,
            SLOW,
            MEDIUM,
            FAST,
            VERY_FAST,
            EASY,
            HARD,
            VERY_HARD
        }
        /// <summary>
        /// Lookup list of options for AttackType
        /// </summary>
        public enum AttackTypeOptions
        {
            /// <summary>
            /// SPECIAL is pinned to 9, which leaves a gap after ROLL (5). Values 6 to 8 have no
            /// name.
            /// </summary>
            NONE,
            CLAW,
            THROW,
            HURL,
            TOSS,
            ROLL,
            SPECIAL = 9
        }

        #endregion

        /// <summary>
        /// Plain public fields, so each one is serialized by its own name.
        /// </summary>
        public string Name;
        public string Description;
        public string CardTextureName;
        public AnimatingSpriteContent Sprite;
        public int Durability;
        public string DifficultyDescription;
        public MovementTypOptions MovementType; 
        public MovementSpeedOptions MovementSpeed; 
        public AttackTypeOptions AttackType;
        public string AttackDescription; 
        public AttackSpeedOptions AttackSpeed;

        public string Special;
        public string SpecialDescription;

        public RewardTypeOptions RewardType;
        public string RewardDescription;
        public int RewardAmount;


    }
}

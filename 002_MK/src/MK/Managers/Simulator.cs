/*
 * Static state shared by every Simulator: names for the player's think and act wait counters, the
 * threshold counters, and lists of attackers, potential attackers and available taps.
 */
using System.Collections.Generic;
using MK.Characters;
using MK.Common;
using MK.Items;

namespace MK.Managers
{
    public class Simulator
    {
        protected static string COUNTER_NAME_PLAYER_THINK_WAIT;
        protected static string COUNTER_NAME_PLAYER_ACT_WAIT;

        protected static ThresholdCounters _counters;
        protected static List<GameCharacter> _attackers;
        protected static List<GameCharacter> _potentialAttackers;
        protected static List<GameItem> _availableTaps;

        /// <summary>
        /// A value type, so each copy of these five figures stays independent of the one it came
        /// from.
        /// </summary>
        protected struct MixMemento
        {
            public int MinRange;
            public int MaxRange;
            public int DamagePerShot;
            public int TargetsPerShot;
            public int Duration;
        }

        public static bool IsAMouseClick
        {
            get { return false; }
        }

        public Simulator()
        {
        }

        private static void ProcessAttacker(GameCharacter attacker)
        {
        }
    }
}

/*
 * Declares the private state of this partial class: one CharacterStatisticModifier and three
 * TimeSpan fields.
 */
using System;
using RALLARIO.Common.Define.Content;

namespace MK.Characters
{
    public partial class CharacterStatisticModifierStatus
    {
        private CharacterStatisticModifier modifier;
        private TimeSpan durationAge;
        private TimeSpan frequencyTime;
        private TimeSpan age;
    }
}

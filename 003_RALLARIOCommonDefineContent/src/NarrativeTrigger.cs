/*
 * Describes when and how a narrative event fires, using four enum choices (usage, method, action
 * and outcome), each defaulting to None. It also holds a Source string and free-form strings for
 * the method, action and outcome. The fields are public and carry no logic, and only the three
 * data strings are marked optional for the content serializer.
 */
using System;
using Microsoft.Xna.Framework.Content;

namespace RALLARIO.Common.Define.Content
{
    public class NarrativeTrigger
    {
        public enum TriggerUsage
        {
            None,
            Storyline,
            Instruction,
            Control,
            Promo
        }
        public TriggerUsage Usage = TriggerUsage.None;

        public enum TriggerMethod
        {
            None,
            GameEvent,
            Input,
            Time,
            Duration,
            Chain
        }

        public TriggerMethod Method = TriggerMethod.None;

        [ContentSerializer(Optional = true)]
        public string MethodData = null;

        public string Source = null;

        public enum TriggerAction
        {
            None,
            Use,
            Drop,
            Pick,
            Throw,
            Whisper,
            Move,
            Idle,
            Start,
            Stop,
            Select,
            Continue,
            Begin,
            End,
            Back,
            Strike,
            Behavior,
            Statistic,
            ControllerInput,
            Target,
            Locate,

            /// <summary>
            /// Data sits at 99, apart from the sequential values 0 through 20 above it, so adding
            /// members before it does not change its number.
            /// </summary>
            Data = 99
        }

        public TriggerAction Action = TriggerAction.None;

        [ContentSerializer(Optional = true)]
        public string ActionData = null;

        public enum TriggerOutcome
        {
            None,

            // Battle events
            Success,
            Failure,
            Win,
            Lose,
            Draw,

            Continue,
            Pause,

            // Attack events
            Miss,
            Hit,

            Start,
            Stop,
            Complete,
            Cancel,
            Affirmative,
            Negative,
            Increase,
            Decrease,
            Critical,
            Hyper,
            Input,
            NoInput,
            InputCancelled,
            Opened,
            Closed,

            /// <summary>
            /// As in TriggerAction, Data is fixed at 99 while the other outcomes run 0 through 24
            /// in declaration order.
            /// </summary>
            Data = 99
        }
        public TriggerOutcome Outcome = TriggerOutcome.None;

        [ContentSerializer(Optional = true)]
        public string OutcomeData = null;
    }
}

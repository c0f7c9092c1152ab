/*
 * Describes when an audio trigger fires: its usage, its method, a source string, the action
 * involved and the outcome expected, with each choice except the source taken from a nested enum.
 */
using System;

namespace RALLARIO.Common.Define.Content
{
    public class AudioTriggerContent
    {
        public enum TriggerMethod
        {
            None = 0,
            GameEvent,
            Input,
            Time,
            Duration,
            Chain,
        }
        public enum TriggerUsage
        {
            None = 0,
            Storyline,
            Instruction,
            Control,
            GamePlay,
        }
        public enum TriggerAction
        {
            None = 0,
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
            Open,
            Close,
            Arrive,
            Leave,
        }
        public enum TriggerOutcome
        {
            None = 0,
            Success,
            Failure,
            Win,
            Lose,
            Draw,
            Continue,
            Pause,
            Miss,
            Hit,
            Start,
            Stop,
            Complete,
            Cancel,
            Affirmative,
            Negative,
        }
        /// <summary>
        /// Every enum starts at None = 0, so a new instance reads None for all four enum fields,
        /// and Source stays null until something sets it.
        /// </summary>
        public TriggerUsage Usage;
        public TriggerMethod Method;
        public string Source;
        public TriggerAction Action;
        public TriggerOutcome Outcome;
    }
}

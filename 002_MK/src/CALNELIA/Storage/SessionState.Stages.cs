using System.Collections.Generic;
using Microsoft.Xna.Framework.Content;

using RALLARIO.Common.Define.Content;
using CALNELIA.Managers;

namespace CALNELIA.Storage
{
    /// <summary>
    /// The stages of the session and the challenge in play.
    /// </summary>
    public partial class SessionState
    {
        private static string _Configuration_Name = "Content\\GameConfiguration";
        private static string _Stages_Prefix = "Content\\Stages\\";

        /// <summary>
        /// A session over every stage the game's configuration names, loaded through the content;
        /// the stage of that name is the current one (the first when no stage of that name is
        /// there).
        /// </summary>
        public SessionState(string stageName)
        {
            ContentManager content = SessionManager.ScreenManager.Game.Content;
            foreach (string stageContentName in content.Load<GameConfiguration>(_Configuration_Name).StageContentNames)
            {
                Stage stage = content.Load<Stage>(_Stages_Prefix + stageContentName);
                if (stage.Name == stageName)
                    _currentStageIndex = _stages.Count;
                _stages.Add(new StageState(stage, _stages.Count));
            }
        }

        /// <summary>
        /// A session over every stage of the game, starting on the stage given; a null stage
        /// starts on the first.
        /// </summary>
        public SessionState(Stage stage)
            : this(stage == null ? null : stage.Name)
        {
        }

        /// <summary>
        /// The challenge in play: the current challenge of the current stage.
        /// </summary>
        public ChallengeState CurrentChallenge
        {
            get
            {
                StageState stage = _stages[_currentStageIndex];
                return stage.ChallengeStates[stage.CurrentChallengeIndex];
            }
        }

        /// <summary>
        /// The game is won when the challenge in play, the last of the last stage of challenges,
        /// is won.
        /// </summary>
        public bool IsGameWon
        {
            get
            {
                StageState stage = _stages[_currentStageIndex];
                return _currentStageIndex == _stages.FindLastIndex(s => s.IsChallengeStage)
                    && stage.CurrentChallengeIndex == stage.ChallengeStates.Count - 1
                    && CurrentChallenge.Status == ChallengeState.ChallengeStatusOption.ObjectiveComplete;
            }
        }

        /// <summary>
        /// The first stage from the index on, in the direction given, that matches; -1 when none
        /// does.
        /// </summary>
        public int FindStage(int stageIndex, int direction, System.Predicate<StageState> match)
        {
            for (int i = stageIndex; i >= 0 && i < _stages.Count; i += direction)
            {
                if (match(_stages[i]))
                    return i;
            }
            return -1;
        }

        /// <summary>
        /// Makes a challenge of a stage the one in play.
        /// </summary>
        public void SelectChallenge(int stageIndex, int challengeIndex)
        {
            _currentStageIndex = stageIndex;
            _stages[stageIndex].SelectChallenge(challengeIndex);
        }

        public void Resume()
        {
            foreach (StageState stage in _stages)
            {
                stage.Resume();
            }
        }

        /// <summary>
        /// Back to the first challenge of the first stage, with every challenge reset and the
        /// session not started.
        /// </summary>
        public void ResetSession()
        {
            foreach (StageState stage in _stages)
            {
                stage.SetStageStatus(StageState.StageStatusOption.NotStarted);
                stage.SelectChallenge(0);
                foreach (ChallengeState challenge in stage.ChallengeStates)
                {
                    challenge.Reset();
                }
            }
            _currentStageIndex = 0;
            _sessionStatus = SessionStatusOption.None;
        }

        /// <summary>
        /// The current challenge starts: the session and its stage are in progress.
        /// </summary>
        public void StartChallenge()
        {
            _sessionStatus = SessionStatusOption.InProgress;
            _stages[_currentStageIndex].SetStageStatus(StageState.StageStatusOption.ChallengeInProgress);
            CurrentChallenge.Start();
        }
    }
}

using System;

using Microsoft.Xna.Framework;

using RALLARIO.Common.Define.Content;

namespace MK.Storage
{
    /// <summary>
    /// ChallengeState: the challenge played, its groups, its timer and its objectives.
    /// </summary>
    public partial class ChallengeState
    {
        private Challenge _challengeData;
        private TimeSpan _challengeTimer;

        /// <summary>
        /// The group taken last; the group it names as its next comes before the challenge's next.
        /// </summary>
        private GroupRequirement _currentGroup;

        public ChallengeState()
        {
        }

        public ChallengeState(Challenge challenge)
        {
            _challengeData = challenge;
            _challengeTitle = challenge.Title;
            slotsAvailableForInventory = challenge.SlotsAvailableForInventory;
            Reset();
        }

        /// <summary>
        /// ChallengeData
        /// </summary>
        public Challenge ChallengeData
        {
            get { return _challengeData; }
        }

        /// <summary>
        /// Status
        /// </summary>
        public ChallengeStatusOption Status
        {
            get { return _status; }
        }

        private void setStatus(ChallengeStatusOption status)
        {
            _prevStatus = _status;
            _status = status;
        }

        /// <summary>
        /// Back to the start: not started, no group taken, no time counted, no points or coin,
        /// and the challenge's starting energy.
        /// </summary>
        public void Reset()
        {
            _status = ChallengeStatusOption.NotStarted;
            _prevStatus = ChallengeStatusOption.NotStarted;
            groupIndex = 0;
            _currentGroup = null;
            _challengeTimer = TimeSpan.Zero;
            GamePoints = 0;
            GameCoin = 0;
            GameEnergy = _challengeData.StartingEnergy;
            isChallengeComplete = false;
        }

        /// <summary>
        /// Start
        /// </summary>
        public void Start()
        {
            setStatus(ChallengeStatusOption.Started);
        }

        /// <summary>
        /// HasMoreGroups
        /// </summary>
        public bool HasMoreGroups
        {
            get
            {
                return (_currentGroup != null && _currentGroup.NextGroup != null)
                    || groupIndex < _challengeData.GroupRequirements.Count;
            }
        }

        /// <summary>
        /// Takes the next group: the one the last group names as its next, else the challenge's
        /// next group; null when there is none left.
        /// </summary>
        public GroupRequirement TakeNextGroup()
        {
            if (_currentGroup != null && _currentGroup.NextGroup != null)
            {
                _currentGroup = _currentGroup.NextGroup;
            }
            else if (groupIndex < _challengeData.GroupRequirements.Count)
            {
                _currentGroup = _challengeData.GroupRequirements[groupIndex];
                groupIndex++;
            }
            else
            {
                return null;
            }
            return _currentGroup;
        }

        /// <summary>
        /// Counts the time played since the start.
        /// </summary>
        private void UpdateChallengeTimer(GameTime gameTime)
        {
            if (_status == ChallengeStatusOption.Started || _status == ChallengeStatusOption.InProgress)
            {
                _challengeTimer += gameTime.ElapsedGameTime;
            }
        }

        /// <summary>
        /// A started challenge is in progress until a katz overruns the home base (failed), its
        /// time requirement runs out (a survival is then won, any other challenge is out of time),
        /// or every group has come and no katz is left on the map or to spawn (won).
        /// </summary>
        private void CheckObjectives(GameTime gameTime)
        {
            if (_status == ChallengeStatusOption.Started)
            {
                setStatus(ChallengeStatusOption.InProgress);
            }
            if (_status != ChallengeStatusOption.InProgress)
            {
                return;
            }

            if (CharacterManager.IsOverrun)
            {
                setStatus(ChallengeStatusOption.ObjectiveFailed);
            }
            else if (_challengeData.IsTimeChallenge && _challengeTimer.TotalMilliseconds >= _challengeData.TimeRequirement)
            {
                if (_challengeData.Intent == Challenge.ChallengeIntent.Survival)
                {
                    completeObjectives();
                }
                else
                {
                    setStatus(ChallengeStatusOption.OutOfTime);
                }
            }
            else if (!HasMoreGroups && CharacterManager.SpawnsToCreate.Count == 0 && CharacterManager.CurrentCharacters.Count == 0)
            {
                completeObjectives();
            }
        }

        private void completeObjectives()
        {
            setStatus(ChallengeStatusOption.ObjectiveComplete);
            isChallengeComplete = true;
            _hasCompleted = true;
        }
    }
}

using System.Collections.Generic;
using RALLARIO.Common.Define.Content;

namespace MK.Storage
{
	/// <summary>
	/// The challenges of the stage, one ChallengeState each, and the one in play.
	/// </summary>
	public partial class StageState
	{
		public StageState()
		{
			_challengeStates = new List<ChallengeState>();
		}

		/// <summary>
		/// One challenge state for each challenge entry of the stage, in their order; the first
		/// is the current one.
		/// </summary>
		private void CreateChallengeStatusList()
		{
			_challengeStates = new List<ChallengeState>();
			foreach (Challenge challenge in _stageData.ChallengeEntries)
			{
				_challengeStates.Add(new ChallengeState(challenge));
			}
			_currentChallengeIndex = 0;
		}

		private void ResumeChallenge()
		{
			if (_currentChallengeIndex < _challengeStates.Count)
			{
				_challengeStates[_currentChallengeIndex].Resume();
			}
		}

		/// <summary>
		/// Makes the challenge of that index the current one.
		/// </summary>
		public void SelectChallenge(int challengeIndex)
		{
			_previousChallengeIndex = _currentChallengeIndex;
			_currentChallengeIndex = challengeIndex;
		}

		/// <summary>
		/// A stage of challenges, played on the challenges screen; the others hold mini games.
		/// </summary>
		public bool IsChallengeStage
		{
			get { return _challengeStates.Exists(c => c.ChallengeData.Intent != Challenge.ChallengeIntent.MiniGame); }
		}
	}
}

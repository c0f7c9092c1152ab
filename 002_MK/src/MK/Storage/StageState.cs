/*
 * Runtime state of one stage: its Stage content, index, status, completion flag and list of
 * challenge states, along with the current and previous challenge indexes. The content constructor
 * chains to the parameterless constructor, stores the content and index, sets NotStarted and
 * builds the challenge list. Resume defers to ResumeChallenge.
 */
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Xml;
using System.Xml.Serialization;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using RALLARIO.Common.Define.Content;
using MK.Common;
using MK.Managers;

namespace MK.Storage
{
	public partial class StageState
	{

	    public enum StageStatusOption { NotStarted, InProgress, ChallengeInProgress, ChallengeComplete, ChallengesComplete, Completed };

        protected int _stageIndex;
 
        /// <summary>
        /// The public StageIndex is a separate field from _stageIndex; the constructor sets only
        /// _stageIndex.
        /// </summary>
        public int StageIndex;

		protected Stage _stageData;

		/// <summary>
		/// Throws NullReferenceException while no stage data is set.
		/// </summary>
		public string StageName
		{
			get {
				return _stageData.Name;
			}
		}

		public string StageDisplayname
		{
			get
			{
				return _stageData.Title;
			}
		}

		public Stage StageData
		{
			get
			{
				return _stageData;
			}
		}

		public void SetStageData(Stage data)
		{
			_stageData = data;
		}

		protected bool _isComplete;

		public bool IsComplete
		{
			get
			{
				return _isComplete;
			}
		}

		public void Complete()
		{
			_isComplete = true;
		}


		private StageStatusOption _stageStatus;
		public string LoadedStageName;

		/// <summary>
		/// Excluded from both content and XML serialization.
		/// </summary>
		[ContentSerializerIgnore]
		[XmlIgnore]
		public StageStatusOption StageStatus
		{
			get { return _stageStatus; }
			set { _stageStatus = value; }
		}

        public void SetStageStatus(StageStatusOption stageStatus)
        {
            _stageStatus = stageStatus;
        }

        protected int _previousChallengeIndex;
		protected int _currentChallengeIndex;

		public int CurrentChallengeIndex
		{
			get
			{
				return _currentChallengeIndex;
			}
		}


		protected List<ChallengeState> _challengeStates;

	
		public List<ChallengeState> ChallengeStates
		{
			get
			{
				return _challengeStates;
			}
			set
			{
				_challengeStates = value;
			}
		}

		public StageState(
			Stage stageContent,
			int stageIndex
			)
			: this()
		{
			// The content, status and index are set before the challenge list is created.
			_stageData = stageContent;
			_stageStatus = StageStatusOption.NotStarted;
			_stageIndex = stageIndex;
			CreateChallengeStatusList();
		}

		public void Resume()
		{
			ResumeChallenge();
		}

        public void Load(XmlReader xmlReader)
        {
        }
    }
}

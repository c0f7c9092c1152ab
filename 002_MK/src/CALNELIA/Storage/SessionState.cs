using System.Collections.Generic;
using System.Xml;
using Microsoft.Xna.Framework.Content;
using System.Xml.Serialization;

using RALLARIO.Common.Define.Content;
using CALNELIA.Common;
using CALNELIA.Managers;

namespace CALNELIA.Storage
{
    /// <summary>
    /// Stores the status of the Session as its progresses.  Additional stateful metadata and data should be stored here
    /// as a participant in the current session.
    /// </summary>
    public partial class SessionState
    {
        #region Constants

        /// <summary>
        /// Lifecycle stages of a session. None means no session has started, which
        /// ProfileState.IsSessionActive relies on.
        /// </summary>
        public enum SessionStatusOption
        {
            None,
            Starting,
            InProgress,
            Paused,
            Complete
        }
        #endregion
        #region Fields
        /// <summary>
        /// Starts at None, so a new session counts as inactive until it is started.
        /// </summary>
        SessionStatusOption _sessionStatus = SessionStatusOption.None;

        /// <summary>
        /// Index into _stages; starts at 0, so it is valid only once at least one stage exists.
        /// </summary>
        protected int _currentStageIndex = 0;
        
        protected List<StageState> _stages = new List<StageState>();
        #endregion
        
        #region Properties
        /// <summary>
        /// The status of the Session.
        /// </summary>
        public SessionStatusOption SessionStatus { get { return _sessionStatus; } }
		
        /// <summary>
        /// Excluded from both content and XML serialization.
        /// </summary>
        [ContentSerializerIgnore][XmlIgnore]
        public StageState.StageStatusOption StageStatus { get { return _stages[_currentStageIndex].StageStatus; } }

        public bool IsStageComplete { get { return _stages[_currentStageIndex].IsComplete; } }
        public int CurrentChallengeLevel { get { return _stages[_currentStageIndex].CurrentChallengeIndex; } }

        public int CurrentStageIndex { get { return _currentStageIndex; } }
        public List<StageState> Stages { get { return _stages; } }
        #endregion
        #region Manipulate data methods
        /// <summary>
        /// Set the status of the session.
        /// </summary>
        public void SetSessionStatus(SessionStatusOption status)
        {
            _sessionStatus = status;
        }
        #endregion
		// Live methods
        /// <summary>
        /// Call to start the session.  The session is managed by the SessionManager, but the it is a participant in maintaining the serialized state of the session.
        /// </summary>
        public void Start()
        {
            // Start moves straight to InProgress and never uses Starting.
            _sessionStatus = SessionStatusOption.InProgress;
        }

        /// <summary>
        /// Call to Pause the session.  The session is managed by the SessionManager, but the it is a participant in maintaining the serialized state of the session.
        /// </summary>
        public void Pause()
        {
            _sessionStatus = SessionStatusOption.Paused;
        }

        /// <summary>
        /// Call to complete the session.  The session is managed by the SessionManager, but the it is a participant in maintaining the serialized state of the session.
        /// </summary>
        public void End()
        {
            _sessionStatus = SessionStatusOption.Complete;
        }
        #region deserialization
        public void Load(XmlReader xmlReader)
        {
        }
        #endregion
    }
}

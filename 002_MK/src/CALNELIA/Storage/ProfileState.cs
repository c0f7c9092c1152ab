using System;
using System.Xml;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using System.Xml.Serialization;

using CALNELIA.Managers;

namespace CALNELIA.Storage
{
    /// <summary>
    /// Stores the state of the player profile and stores the last play session of the player.
    /// </summary>
    public class ProfileState
    {
        #region fields
        /// <summary>
        /// Save resets this to the same version string it writes into the stream.
        /// </summary>
        public string _dataVersion = StorageVersion.CURRENT_DATA_VERSION;

        private bool _isDirty = false;
        private DateTime _fileSavedDate;
        private string _sessionFileName;
        private string _profileName;
        protected PlayerState _player = new PlayerState();
        private SessionState _sessionStatus;
        #endregion

        #region Properties

        /// <summary>
        /// Set only through MakeDirty; false on creation.
        /// </summary>
        public bool IsDirty { get { return _isDirty; } }
        public void MakeDirty(bool isDirty)
        {
            _isDirty = isDirty;
        }

        public DateTime FileSavedDate { get { return _fileSavedDate; } set { _fileSavedDate = value; } }
        public string SessionFileName
        {
            get { return _sessionFileName; }
            set { _sessionFileName = value; }
        }
        public string ProfileName
        {
            get { return _profileName; }
            set { _profileName = value; }
        }
        public void SetProfileName(string profileName)
        {
            _profileName = profileName;
        }

        public PlayerState Player { get { return _player; } }

        [XmlIgnore]
        public SessionState SessionStatus { get { return _sessionStatus; } }

        public void EndSession()
        {
            // Null-safe: ending with no session does nothing.
            if (_sessionStatus != null)
                _sessionStatus.End();
        }

        public void StartSession(string stageName)
        {
            // Replaces any existing session without ending it first.
            _sessionStatus = new SessionState(stageName);
        }
        #endregion


        /// <summary>
        /// A session counts as active only if it exists and its status has left None; Paused and
        /// Complete still count as active.
        /// </summary>
        public bool IsSessionActive
        {
            get { return _sessionStatus != null && _sessionStatus.SessionStatus != SessionState.SessionStatusOption.None; }
        }
        #region life cycle methods
        /// <summary>
        /// Call to unload the resources stored and garbage collect the objects.  This call must be idempotent.  
        /// </summary>
        public void ReleaseResources()
        {
            _player.ReleaseResources();
        }
        
        /// <summary>
        /// Call to reset the profile after unloading.  Can be idempotent
        /// </summary>
        public void ResetProfile()
        {
            // Drops the session only; player state is kept.
            _sessionStatus = null;
        }
        public void Update(GameTime gameTime)
        {
        }

        public void Resume()
        {
            // Takes the session that SessionManager currently holds, which may be null.
            _sessionStatus = SessionManager.CurrentSession;
            _player.Resume();
        }
        #endregion

        #region Serialization
        /// <summary>
        /// Write order: version tag, session file name, saved time, profile name, then player data.
        /// A reader must follow this exact order. BinaryWriter.Write(string) throws on null, so
        /// _sessionFileName and _profileName must be set before saving.
        /// </summary>
        public void Save(System.IO.BinaryWriter writer)
        {
            writer.Write(StorageVersion.PREFIX_DATA_VERSION + StorageVersion.CURRENT_DATA_VERSION);
            _dataVersion = StorageVersion.CURRENT_DATA_VERSION;
            writer.Write(_sessionFileName);
            // The round-trip text keeps the date and the time, which Load parses back.
            writer.Write(_fileSavedDate.ToString("o"));
            writer.Write(_profileName);
            _player.Save(writer);
        }
        /// <summary>
        /// Reads back what Save wrote, in the same order. A data version this code does not know
        /// raises InvalidDataVersionException.
        /// </summary>
        public void Load(System.IO.BinaryReader reader)
        {
            string version = reader.ReadString();
            if (version != StorageVersion.PREFIX_DATA_VERSION + StorageVersion.CURRENT_DATA_VERSION)
                throw new InvalidDataVersionException("Unknown data version: " + version);
            _dataVersion = StorageVersion.CURRENT_DATA_VERSION;
            _sessionFileName = reader.ReadString();
            _fileSavedDate = DateTime.Parse(reader.ReadString());
            _profileName = reader.ReadString();
            _player.Load(reader);
        }

        public void Load(XmlReader xmlReader)
        {
        }

        public void Save(XmlWriter writer)
        {
        }
        #endregion
    }
}

/*
 * Holds profile-wide save data: a data version, the next file number, profile and file names, and
 * unlock flags for arcade and survival modes. Save writes all of them as children of one GameState
 * element in a fixed order, and Load reads them back in that same order. Arcade starts unlocked
 * and survival starts locked until a load sets them.
 */
using System.Xml;
using Microsoft.Xna.Framework;
using RALLARIO.Common.Define.Content;
using CALNELIA.Managers;
using CALNELIA.Common;
using CALNELIA.Items;

namespace CALNELIA.Storage
{
	public class GameState
	{
		#region Fields
		public string _dataVersion;
		protected bool _isDirty = false;

		int _nextFileNum;
		string _profileName;
		string _fileName;

		protected bool _isArcadeUnlocked = true;
		protected bool _isSurvivalUnlocked;
		#endregion

		#region Properties
		public bool IsDirty { get { return this._isDirty; } }

		public int NextFileNum
		{
			get { return this._nextFileNum; }
			set { this._nextFileNum = value; }
		}

		public string ProfileName { get { return this._profileName; } }
		public void SetProfileName(string profileName) { this._profileName = profileName; }

		public string FileName { get { return this._fileName; } }
		public void SetFileName(string fileName) { this._fileName = fileName; }

		// unlocked
		public bool IsArcadeUnlocked
		{
			get { return this._isArcadeUnlocked; }
		}

		public bool IsSurvivalUnlocked
		{
			get { return this._isSurvivalUnlocked; }
		}
		#endregion

		public void Update(GameTime gameTime)
		{
		}

		#region Read and Write
		/// <summary>
		/// Reads back, in the same order, the GameState element that Save writes.
		/// </summary>
		public void Load(XmlReader xmlReader)
		{
			// Each ReadElementContentAs call reads one named child and moves past it. A missing or
			// reordered element therefore makes reading fail instead of being skipped.
			xmlReader.ReadStartElement("GameState");
			_dataVersion = xmlReader.ReadElementContentAsString("DataVersion", "");
			_nextFileNum = xmlReader.ReadElementContentAsInt("NextFileNum", "");
			_profileName = xmlReader.ReadElementContentAsString("ProfileName", "");
			_fileName = xmlReader.ReadElementContentAsString("FileName", "");
			_isArcadeUnlocked = xmlReader.ReadElementContentAsBoolean("IsArcadeUnlocked", "");
			_isSurvivalUnlocked = xmlReader.ReadElementContentAsBoolean("IsSurvivalUnlocked", "");
			xmlReader.ReadEndElement();
		}

		public void Save(XmlWriter writer)
		{
			writer.WriteStartElement("GameState");
			// The version written is always the current constant, not _dataVersion, so an older
			// version read by Load is replaced on the next save.
			writer.WriteElementString("DataVersion", StorageVersion.CURRENT_DATA_VERSION);
			writer.WriteElementString("NextFileNum", XmlConvert.ToString(_nextFileNum));
			// A null name is written as an empty element, so it loads back as an empty string, not
			// null.
			writer.WriteElementString("ProfileName", _profileName ?? "");
			writer.WriteElementString("FileName", _fileName ?? "");
			// XmlConvert writes "true" or "false", which ReadElementContentAsBoolean parses back.
			writer.WriteElementString("IsArcadeUnlocked", XmlConvert.ToString(_isArcadeUnlocked));
			writer.WriteElementString("IsSurvivalUnlocked", XmlConvert.ToString(_isSurvivalUnlocked));
			writer.WriteEndElement();
		}
		#endregion

	}
}

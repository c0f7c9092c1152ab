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

		/// <summary>
		/// Arcade starts unlocked while survival starts locked.
		/// </summary>
		protected bool _isArcadeUnlocked = true;
		protected bool _isSurvivalUnlocked;
		#endregion

		#region Properties
		/// <summary>
		/// Nothing here sets the flag, so IsDirty stays false.
		/// </summary>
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
		/// Empty, so loading leaves every field at its default, including the version and unlock
		/// flags.
		/// </summary>
		public void Load(XmlReader xmlReader)
		{
		}

		public void Save(XmlWriter writer)
		{
		}
		#endregion

	}
}

using System.Xml;
using RALLARIO.Common.Define.Content;
using CALNELIA.Managers;
using CALNELIA.Storage;

namespace CALNELIA.Characters
{
	public class CharacterStatisticStatus
	{
		/// <summary>
		/// Not used by the members here.
		/// </summary>
		public const int queueThreshold = 60;

		bool isDirty = false;

		CharacterStatistic statistic;

		/// <summary>
		/// Keeps the given statistic itself; its changes are made on it.
		/// </summary>
		public CharacterStatisticStatus(CharacterStatistic statistic)
		{
			this.statistic = statistic;
		}

		public CharacterStatistic Statistic
		{
			get { return this.statistic; }
		}

		/// <summary>
		/// The statistic's full value.
		/// </summary>
		public int Value
		{
			get { return this.statistic.Value; }
		}

		/// <summary>
		/// What remains of the statistic.
		/// </summary>
		public int RemainingValue
		{
			get { return this.statistic.RemainingValue; }
		}

		/// <summary>
		/// Sets what remains, not below zero, and marks the change until AcceptChange.
		/// </summary>
		public void UpdateRemainingValue(int value)
		{
			this.statistic.RemainingValue = value < 0 ? 0 : value;
			this.isDirty = true;
		}

		/// <summary>
		/// Clears the dirty flag that UpdateRemainingValue sets.
		/// </summary>
		public void AcceptChange()
		{
			this.isDirty = false;
		}

		public bool HasChanges
		{
			get { return this.isDirty; }
		}

		#region Resume
		public void Resume()
		{
		}
		#endregion

		#region Read/Write
		public void Load(XmlReader xmlReader)
		{
		}
		#endregion
	}
}

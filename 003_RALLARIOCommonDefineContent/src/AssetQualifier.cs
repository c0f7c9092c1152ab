namespace RALLARIO.Common.Define.Content
{
	using Microsoft.Xna.Framework.Content;

	/// <summary>
	/// Filter rule used to include, exclude or exclusively select assets; Mandatory marks a rule
	/// that must be met.
	/// </summary>
	public class AssetQualifier
	{
		private string filter;

		private QualifierType qualification;

		private bool mandatory;

		/// <summary>
		/// Gets or sets the filter.
		/// </summary>
		/// <value>
		/// The filter.
		/// </value>
		[ContentSerializer(Optional = true)]
		public string Filter
		{
			get { return filter; }
			set { filter = value; }
		}

		/// <summary>
		/// Gets or sets the qualification.
		/// </summary>
		/// <value>
		/// The qualification.
		/// </value>
		public QualifierType Qualification
		{
			get { return qualification; }
			set { qualification = value; }
		}

		/// <summary>
		/// Gets or sets a value indicating whether this <see cref="AssetQualifier"/> is mandatory.
		/// </summary>
		/// <value>
		///   <c>true</c> if mandatory; otherwise, <c>false</c>.
		/// </value>
		[ContentSerializer(Optional = true)]
		public bool Mandatory
		{
			get { return mandatory; }
			set { mandatory = value; }
		}

		/// <summary>
		/// Values are persisted, so keep the numbers stable.
		/// </summary>
		public enum QualifierType
		{
			None			= 0,
			Exclude			= 1,
			Include			= 2,
			Exclusive		= 3,
		}
	}
}

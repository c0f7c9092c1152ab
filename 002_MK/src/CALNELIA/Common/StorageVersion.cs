namespace CALNELIA.Common
{
	/// <summary>
	/// Version information for saved game data.
	/// </summary>
	public static class StorageVersion
	{
		/// <summary>
		/// Prefix that labels the version entry in saved data.
		/// </summary>
		public const string PREFIX_DATA_VERSION = "DataVersion";
		public const string CURRENT_DATA_VERSION = "1.0.0.22";
		/// <summary>
		/// Mutable static, so every reader of saved data shares one version value.
		/// </summary>
		public static string ReadingDataVersion;
	}
} // End of namespace CALNELIA.Common

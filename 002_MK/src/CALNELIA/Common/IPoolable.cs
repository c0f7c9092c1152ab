namespace CALNELIA.Common
{
	/// <summary>
	/// Pooled objects keep an id through SetID and GetID; Free returns the object to its pool.
	/// </summary>
	public interface IPoolable
	{
		void SetID(int id);
		int GetID();
		void Free();
	}
} // End of namespace CALNELIA.Common

namespace MK.Common
{
    /// <summary>
    /// Capability interface of the items a player claims (the collars the katz drop).
    /// </summary>
    public interface Claimable
    {
    }
}

namespace RALLARIO.Common.Define.Content.Items
{
    /// <summary>
    /// Holds no members and defines nothing used elsewhere in these files.
    /// </summary>
    public class Stub
    {
    }
}

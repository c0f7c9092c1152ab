/*
 * Declares an empty class, Stub, with no members in the Items namespace.
 */
namespace RALLARIO.Common.Define.Content.Items
{
    public class Stub
    {
    }
}

/*
 * Declares the World content namespace with a single empty class, Stub.
 */
namespace RALLARIO.Common.Define.Content.World
{
    public class Stub { }
}

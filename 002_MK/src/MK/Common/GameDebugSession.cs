/*
 * Declares an empty class with only a parameterless constructor and no state.
 */
namespace MK.Common
{
    public class GameDebugSession
    {
        public GameDebugSession()
        {
        }
    }
}

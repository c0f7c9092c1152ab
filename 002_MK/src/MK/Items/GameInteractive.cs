/*
 * Declares an empty class whose only member is a parameterless constructor.
 */
namespace MK.Items
{
    public class GameInteractive
    {
        public GameInteractive()
        {
        }
    }
}

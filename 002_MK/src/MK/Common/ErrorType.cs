/*
 * Declares an empty error class whose only member is a parameterless constructor.
 */
namespace MK.Common
{
    public class ErrorType
    {

        public ErrorType()
        {
        }
    }
}

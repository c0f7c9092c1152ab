/*
 * Declares an empty class with no fields, properties or methods.
 */
namespace RALLARIO.Common.Define.Content.Data
{
	public class Stub
	{

	}
}

/*
 * Declares an empty class with no fields, properties or methods.
 */
namespace RALLARIO.Common.Define.Content.Narratives
{
	using System.Xml.Serialization;

	public class Stub
	{

	}
}

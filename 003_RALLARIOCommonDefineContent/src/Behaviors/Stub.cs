/*
 * Declares an empty class with no members in the Behaviors namespace.
 */
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;

namespace RALLARIO.Common.Define.Content.Behaviors
{
    public class Stub { }
}

/*
 * Stores whole-number X and Y coordinates with an optional Direction vector as serializable
 * content. It is plain get/set storage, and Direction stays Vector2.Zero when omitted.
 */
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;

namespace RALLARIO.Common.Define.Content {
  public class Position {
    #region Properties
    public int X {
      get { return x; }
      set { x = value; }
    }
    public int Y {
      get { return y; }
      set { y = value; }
    }
    #endregion

    private int x;
    private int y;
    private Vector2 direction;
    [ContentSerializer(Optional = true)]
    public Vector2 Direction {
      get { return direction; }
      set { direction = value; }
    }
  }
}

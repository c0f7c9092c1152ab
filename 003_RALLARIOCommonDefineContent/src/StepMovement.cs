/*
 * Extends BaseMovement with a single Steps count and adds no behaviour of its own.
 */
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
namespace RALLARIO.Common.Define.Content
{
  public class StepMovement : BaseMovement {
    #region Constructors
    #region Conventional Variables
    /// <summary>
    /// steps starts at 60 until its setter or content loading assigns another value. Because the
    /// field is protected, derived movements can also change it directly.
    /// </summary>
    protected int steps = 60;
    public int Steps {
      get { return steps; }
      set { steps = value; }
    }
    #endregion
    #region Custom Variables
    #endregion
    #region Casting To and From Other Objects
    #endregion
    #region Custom Functions
    #endregion
    #region Extra Functions
    #endregion
    #endregion
  }
  
  
}

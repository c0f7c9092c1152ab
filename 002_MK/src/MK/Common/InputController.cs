namespace MK.Common
{
    /// <summary>
    /// Marks the screens that read the player's input themselves (the mini games).
    /// </summary>
    public interface InputController
    {
    }
}

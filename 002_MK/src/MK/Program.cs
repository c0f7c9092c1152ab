using System;

namespace MK
{
    public static class Program
    {
        /// <summary>
        /// The main entry point for the game.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            using (MK game = new MK())
            {
                game.Run();
            }
        }
    }
}

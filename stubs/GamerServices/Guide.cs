// Stand-in for XNA 4's Microsoft.Xna.Framework.GamerServices.Guide (Xbox Live Marketplace), which
// MonoGame lacks. It is no purchase service: the game always runs as the unpaid trial, and only a
// test's own call to SimulateTrialMode may change that.
namespace Microsoft.Xna.Framework.GamerServices
{
    public static class Guide
    {
        private static bool isTrialMode = true;

        /// <summary>Whether the game runs as the unpaid trial; true unless a test said otherwise.</summary>
        public static bool IsTrialMode
        {
            get { return isTrialMode; }
        }

        /// <summary>For tests only: sets what IsTrialMode answers.</summary>
        public static bool SimulateTrialMode
        {
            get { return isTrialMode; }
            set { isTrialMode = value; }
        }
    }
}

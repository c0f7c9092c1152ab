using System.Collections.Generic;

using Microsoft.Xna.Framework;

using MK.Common;

using RALLARIO.Common.Define.Content;

namespace MK.Managers
{
    /// <summary>
    /// AssistManager: readying and starting the assists of a challenge.
    /// </summary>
    public partial class AssistManager
    {
        private static AnimatingSpriteContent _upArrowAssistSprite;
        private static AnimatingSpriteContent _dnArrowAssistSprite;
        private static Rectangle _HUDRequireTowerDropArea;

        /// <summary>
        /// Readies a challenge's assists: no checkpoints and no messages yet, and the HUD lets
        /// the player select and drop anything.
        /// </summary>
        public static void LoadContent()
        {
            _checkPoints = new List<AssistCheckPoint>();
            _assistMessageLines = new List<string>();
            _counters = new ThresholdCounters();
            _assistStep = 0;
            _isComplete = false;
            _isWaitingOnMessage = false;
            _isWaitingOnUser = false;

            _HUDAllowBombSelect = true;
            _HUDAllowTowerSelect = true;
            _HUDAllowTileSelect = true;
            _HUDAllowTowerDrop = true;
            _HUDRequireCaptureWind = false;
            _HUDRequireDropWind = false;
            _HUDRequireTowerDropArea = Rectangle.Empty;
        }

        /// <summary>
        /// The assists of the challenge start.
        /// </summary>
        public static void Start()
        {
            _state = StateOptions.ACTIVE;
            _isActive = true;
            _assistsOn = true;
        }
    }
}

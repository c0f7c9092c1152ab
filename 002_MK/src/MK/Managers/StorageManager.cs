using MK.Storage;

namespace MK.Managers
{
    public class StorageManager
    {
        public const int MaximumSavedProfiles = 5;

        protected static GameState _gameStateData;
        private static ProfileState _currentProfile;
        private static bool isNoSaveSelected;

        public static string SavedGameContainerName;
        public static string SavedGameStateFileName;

        public static GameState GameStateData
        {
            get { return _gameStateData; }
        }

        private StorageManager()
        {
        }

        public static ProfileState CurrentProfile
        {
            get { return _currentProfile; }
        }

        public static void SetCurrentProfile(ProfileState profile)
        {
            _currentProfile = profile;
        }

        public static bool IsNoSaveSelected
        {
            get { return isNoSaveSelected; }
            set { isNoSaveSelected = value; }
        }
    }
}

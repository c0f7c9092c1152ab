/*
 * Static, shared state for spawning characters. It holds flags for loaded, active, group-loaded
 * and more-groups, a counter set, and lists of spawns to create, created spawns, created and
 * current characters, and active claims. LoadContent loads the group that SessionManager reports
 * as next. End clears the group-loaded flag, ends the counters, unloads content and marks the
 * manager inactive, in that order. Listeners join or leave the group-activated and
 * character-spawned events through matching subscribe and unsubscribe methods.
 */
using System;
using System.Collections.Generic;
using System.Xml;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

using RALLARIO.Common.Define.Content;

using CALNELIA.Characters;
using CALNELIA.Items;
using CALNELIA.Common;
using CALNELIA.Storage;

namespace CALNELIA.Managers
{
    public partial class CharacterManager
    {
        #region private constants
        #endregion
        
        #region private fields
        private static Random random;
        private static bool _isLoaded;
        private static bool _isActive;
        private static bool _isGroupLoaded;
        private static bool _hasMoreGroups;
        
        
        //Counters
        protected static ThresholdCounters _counters;
        /// <summary>
        /// The counter name for the wait between group spawns, used as a key into _counters.
        /// </summary>
        private static string COUNTER_NAME_GROUP_SPAWN_WAIT = "CONTROLLER_GROUP_SPAWN_WAIT";
        
        
        /// <summary>
        /// Each entry pairs a flag with a string. The list keeps insertion order and allows
        /// duplicates.
        /// </summary>
        private static List<KeyValuePair<bool, string>> spawnsToCreate = new List<KeyValuePair<bool, string>>();
        private static List<GameCharacter> createdSpawns = new List<GameCharacter>();
        private static List<GameCharacter> createdCharacters = new List<GameCharacter>();
        private static List<GameCharacter> currentCharacters = new List<GameCharacter>();
        private static List<ClaimItem> activeClaims = new List<ClaimItem>();
        #endregion

        #region Properties

        public static Random Random { get { return random; } }

        public static void LoadContent()
        {
            LoadGroup(SessionManager.NextGroup);
        }
        public static void End()
        {
            _isGroupLoaded = false;
            // _counters must already be assigned before End runs, because Term is called on it
            // directly.
            _counters.Term(null);
            UnloadContent();
            _isActive = false;
        }

        /// <summary>
        /// Whether the content have all been loaded for all the groups.
        /// </summary>
        public static bool IsLoaded { get { return _isLoaded; } }
        /// <summary>
        /// Whether the manager is currently active.
        /// </summary>
        public static bool IsActive { get { return _isActive; } }
        /// <summary>
        /// Whether the characters in the currentGroup have been intialized to be in active in the game.  The characters must be loaded before they can become active.
        /// </summary>
        public static bool IsGroupLoaded { get { return _isGroupLoaded; } }
        /// <summary>
        /// Whether the controller has more groups to activate.
        /// </summary>
        public static bool HasMoreGroups { get { return _hasMoreGroups; } }

        /// <summary>
        /// These properties return the live static lists, not copies. A caller who adds or removes
        /// entries changes the manager's own state.
        /// </summary>
        public static List<KeyValuePair<bool, string>> SpawnsToCreate { get { return spawnsToCreate; } }
        public static List<GameCharacter> CreatedSpawns { get { return createdSpawns; } }
        public static List<GameCharacter> CreatedCharacters { get { return createdCharacters; } }
        public static List<GameCharacter> CurrentCharacters { get { return currentCharacters; } }
        public static List<ClaimItem> ActiveClaims { get { return activeClaims; } }
        #endregion

        #region Events

        public static void SubscribeGroupActivated(GroupActivatedHandler handler)
        {
            // A handler subscribed twice is invoked twice per event and needs two unsubscribes to
            // be removed.
            OnGroupActivated += handler;
        }
        public static void UnsubscribeGroupActivated(GroupActivatedHandler handler)
        {
            // Removing a handler that was never added leaves the event unchanged.
            OnGroupActivated -= handler;
        }
        public static void SubscribeCharacterSpawned(CharacterCreateHandler handler)
        {
            OnCharacterSpawned += handler;
        }
        public static void UnsubscribeCharacterSpawned(CharacterCreateHandler handler)
        {
            OnCharacterSpawned -= handler;
        }
        #endregion

        #region Serialization
        public static void Load(XmlReader xmlReader)
        {
        }
        public static void Save(XmlWriter writer)
        {
        }
        #endregion





    }
}

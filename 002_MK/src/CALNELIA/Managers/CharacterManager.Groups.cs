using System;
using System.Collections.Generic;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;

using RALLARIO.Common.Define.Content;

namespace CALNELIA.Managers
{
    /// <summary>
    /// Raised when the first katz of a group comes onto the map.
    /// </summary>
    public delegate void GroupActivatedHandler();

    /// <summary>
    /// Raised for each katz that comes onto the map.
    /// </summary>
    public delegate void CharacterCreateHandler(GameCharacter character);

    /// <summary>
    /// The groups of a challenge: which katz each brings, their spawning one after the other at
    /// the map's spawn points, and their walk down the lanes to the home base.
    /// </summary>
    public partial class CharacterManager
    {
        #region private fields
        private static string _Characters_Prefix = "Content\\Characters\\";

        private static event GroupActivatedHandler OnGroupActivated;
        private static event CharacterCreateHandler OnCharacterSpawned;

        /// <summary>
        /// The katz of a game, each with its definition; unloaded with the manager's content.
        /// </summary>
        private static ContentManager _content;
        private static Dictionary<string, OpponentContent> _characterContents = new Dictionary<string, OpponentContent>();
        private static GroupRequirement _currentGroup;
        private static bool _isOverrun;

        /// <summary>
        /// The katz that stand at a tower bite it once a cycle of this many milliseconds.
        /// </summary>
        private const int _ATTACK_TIME = 1000;
        private static string COUNTER_NAME_ATTACK_WAIT = "ATTACK_WAIT";
        #endregion

        #region Construction
        static CharacterManager()
        {
            _counters = new ThresholdCounters();
        }
        #endregion

        #region Properties
        /// <summary>
        /// The katz on the map, the same list as CurrentCharacters.
        /// </summary>
        public static List<GameCharacter> Characters { get { return currentCharacters; } }

        /// <summary>
        /// Set once a katz has walked its lane all the way into the home base.
        /// </summary>
        public static bool IsOverrun { get { return _isOverrun; } }
        #endregion

        #region Groups
        /// <summary>
        /// Makes the group the current one: the katz it brings are drawn from its characters,
        /// one at a time at random, each adding its weight, until the weight drawn from its
        /// WeightRange is reached (with FillToWeight the last one may pass it, without it the
        /// last one that would pass it is left out). Their content is loaded, and they spawn in
        /// that order, the first one flagged as opening the group.
        /// </summary>
        public static void LoadGroup(GroupRequirement group)
        {
            if (_content == null)
                _content = new ContentManager(SessionManager.ScreenManager.Game.Services, "");
            if (random == null)
                random = new Random();

            _currentGroup = group;
            spawnsToCreate.Clear();
            createdSpawns.Clear();
            if (group != null && group.Characters.Count > 0)
            {
                int weightToReach = group.WeightRange.GenerateValue(random);
                int weight = 0;
                while (weight < weightToReach)
                {
                    WeightedChallengeRequirement character = group.Characters[random.Next(group.Characters.Count)];
                    int characterWeight = Math.Max(1, character.Weight);
                    if (!group.FillToWeight && weight + characterWeight > weightToReach && spawnsToCreate.Count > 0)
                        break;
                    weight += characterWeight;
                    spawnsToCreate.Add(new KeyValuePair<bool, string>(spawnsToCreate.Count == 0, character.ContentName));
                    loadCharacterContent(character.ContentName);
                }
            }
            _hasMoreGroups = SessionManager.HasMoreGroups;
            _isGroupLoaded = true;
            _isLoaded = true;
        }

        private static void loadCharacterContent(string name)
        {
            if (_characterContents.ContainsKey(name))
                return;
            OpponentContent content = _content.Load<OpponentContent>(_Characters_Prefix + name);
            content.Definition = _content.Load<CharacterDefinition>(_Characters_Prefix + content.CharacterDefinitionContentName);
            _characterContents.Add(name, content);
        }

        /// <summary>
        /// Forgets the katz of the game, and whether they overran it, and unloads their content.
        /// </summary>
        public static void UnloadContent()
        {
            foreach (GameCharacter character in currentCharacters)
                character.Term();
            spawnsToCreate.Clear();
            createdSpawns.Clear();
            createdCharacters.Clear();
            currentCharacters.Clear();
            activeClaims.Clear();
            _characterContents.Clear();
            _currentGroup = null;
            _isOverrun = false;
            _isLoaded = false;
            if (_content != null)
                _content.Unload();
        }
        #endregion

        #region Start, Pause and Continue
        /// <summary>
        /// The katz start spawning: the first one waits the group's spawn delay.
        /// </summary>
        public static void Start()
        {
            _counters = new ThresholdCounters();
            _counters.Add(COUNTER_NAME_GROUP_SPAWN_WAIT, handleGroupSpawnWaitStop);
            _counters.Add(COUNTER_NAME_ATTACK_WAIT, handleAttackWaitStop);
            _counters.Start(COUNTER_NAME_ATTACK_WAIT, null, _ATTACK_TIME);
            _isOverrun = false;
            _isActive = true;
        }

        public static void Pause(GameTime gameTime)
        {
            _counters.Pause(gameTime);
        }

        public static void Continue(GameTime gameTime)
        {
            _counters.Continue(gameTime);
        }
        #endregion

        #region Update
        /// <summary>
        /// Times the next spawn, takes the next group once the current one has spawned and gone,
        /// and moves the katz: one that stands at a tower stays there, a disapurred one is removed,
        /// its points are won and its items dropped, one that reached the home base at the end of
        /// its path overruns it. Collars not claimed in time go.
        /// </summary>
        public static void Update(GameTime gameTime)
        {
            if (!_isActive)
                return;

            if (spawnsToCreate.Count == 0 && currentCharacters.Count == 0 && _hasMoreGroups)
                LoadGroup(SessionManager.NextGroup);

            if (spawnsToCreate.Count > 0 && !_counters.IsCounting(COUNTER_NAME_GROUP_SPAWN_WAIT))
                _counters.Start(COUNTER_NAME_GROUP_SPAWN_WAIT, gameTime, _currentGroup.SpawnDelay.GenerateValue(random));
            _counters.Update(gameTime);

            CharacterAttackController controller = SessionManager.GamePlayScreen as CharacterAttackController;
            foreach (GameCharacter character in currentCharacters.ToArray())
            {
                if (getAttackedTower(character, controller) != null)
                    continue;
                character.Update(gameTime);
                if (character.CanTerm)
                {
                    CharacterStatisticStatus points = character.GetCharacterStatisticStatus(CharacterStatistic.CharacterStatisticType.Points);
                    if (points != null)
                        SessionManager.UpdateGamePoints(points.Value);
                    dropItems(gameTime, character);
                    removeCharacter(character);
                }
                else if (!character.IsDestroyed && character.Path.Count == 0)
                {
                    _isOverrun = true;
                    removeCharacter(character);
                }
            }

            foreach (ClaimItem claim in activeClaims.ToArray())
            {
                claim.Update(gameTime);
                if (claim.IsComplete)
                {
                    activeClaims.Remove(claim);
                    claim.Term();
                }
            }
        }

        private static void removeCharacter(GameCharacter character)
        {
            currentCharacters.Remove(character);
            character.Term();
        }
        #endregion

        #region Attacks
        /// <summary>
        /// The tower a walking katz attacks: the one on the tile it walks to next, when the katz
        /// has come to the line the controller gives for that tower, at most a tile from it, and
        /// the tower does not let it pass; null when there is none.
        /// </summary>
        private static GameItem getAttackedTower(GameCharacter character, CharacterAttackController controller)
        {
            if (controller == null || character.IsFlying || character.IsDestroyed || character.Path.Count == 0)
                return null;
            Point tile = TileManager.GetGameTile(character.Path.Peek().Position);
            GameItem tower = TowerManager.GetTowerAt(tile);
            if (tower == null || tower.IsDestroyed
                || tower.CanMoveHere(TileManager.Map.MapData, TileManager.GetGameTile(character.Position), tile, character))
                return null;
            GameMarker line = controller.GetLinePosition(tower.Id);
            return Vector2.Distance(character.Position, line.Position) <= TileManager.Map.ScaledGameTileSize.X ? tower : null;
        }

        /// <summary>
        /// Each katz at a tower bites it by its Energy, 1 when it has none.
        /// </summary>
        private static void handleAttackWaitStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
            GameTime gameTime = gameModificationArgs.Value;
            CharacterAttackController controller = SessionManager.GamePlayScreen as CharacterAttackController;
            foreach (GameCharacter character in currentCharacters)
            {
                GameItem tower = getAttackedTower(character, controller);
                if (tower != null)
                {
                    CharacterStatisticStatus energy = character.GetCharacterStatisticStatus(CharacterStatistic.CharacterStatisticType.Energy);
                    tower.Damage(gameTime, energy == null ? 1 : energy.Value);
                }
            }
            _counters.Start(COUNTER_NAME_ATTACK_WAIT, gameTime, _ATTACK_TIME);
        }
        #endregion

        #region Collars
        /// <summary>
        /// A katz that disapurrs drops the items it carries, its collar, on its tile.
        /// </summary>
        private static void dropItems(GameTime gameTime, GameCharacter character)
        {
            Point tileSize = TileManager.Map.ScaledGameTileSize;
            Point tile = TileManager.GetGameTile(character.Position + new Vector2(tileSize.X / 2, tileSize.Y / 2));
            foreach (string contentName in character.Content.Definition.InitialItemContentNames)
            {
                ClaimItem claim = new ClaimItem(ContentCacheManager.GetItemContent(contentName));
                claim.Init();
                claim.SetGameTile(tile);
                claim.SetPosition(TileManager.GetPosition(tile));
                claim.Drop(gameTime);
                activeClaims.Add(claim);
            }
        }

        /// <summary>
        /// Claims the collar: what it is worth is paid in coin, and shown among what was reclaimed.
        /// </summary>
        public static void Claim(GameTime gameTime, ClaimItem claim)
        {
            int value = claim.Claim(gameTime);
            activeClaims.Remove(claim);
            claim.Term();
            SessionManager.UpdateGameCurrency(value);
            HudManager.SetReclaimedAmount(HudManager.ReclaimedAmount + value);
        }
        #endregion

        #region Spawning
        /// <summary>
        /// Spawns the next katz of the group at a spawn point that takes it, with the path of its
        /// lane to the home base: walking ones over the open tiles, flying ones straight.
        /// </summary>
        private static void handleGroupSpawnWaitStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
            KeyValuePair<bool, string> spawn = spawnsToCreate[0];
            spawnsToCreate.RemoveAt(0);

            GameCharacter character = new GameCharacter(_characterContents[spawn.Value]);
            character.Init();
            SpawnPoint spawnPoint = MapManager.GetSpawnPoint(spawn.Value, null, false);
            Point start = spawnPoint.Position;
            Rectangle homeArea = TileManager.Map.MapData.HomeArea;
            Point home = TileManager.GetGameTile(new Vector2(homeArea.Right - 1, TileManager.GetPosition(start).Y));
            character.SetPosition(TileManager.GetPosition(start));

            Queue<GameMarker> path = null;
            if (!character.IsFlying)
                path = MapManager.GetMapPath(new GameMarker(character.Position), new GameMarker(TileManager.GetPosition(home)));
            if (path == null)
                path = new Queue<GameMarker>(new[] { new GameMarker(TileManager.GetPosition(home)) });
            character.SetPath(path);

            createdSpawns.Add(character);
            createdCharacters.Add(character);
            currentCharacters.Add(character);

            if (spawn.Key && OnGroupActivated != null)
                OnGroupActivated();
            if (OnCharacterSpawned != null)
                OnCharacterSpawned(character);
        }
        #endregion

        #region Draw
        /// <summary>
        /// Draws the collars and the katz on the map, in map space.
        /// </summary>
        public static void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            foreach (ClaimItem claim in activeClaims)
                claim.Draw(gameTime, spriteBatch);
            foreach (GameCharacter character in currentCharacters)
                character.Draw(gameTime, spriteBatch);
        }
        #endregion
    }
}

using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MK.Characters;
using MK.Common;
using MK.Managers;
using MK.Storage;
using RALLARIO.Common.Define.Content;

namespace MK.Items
{
    /// <summary>
    /// Base of every item placed on the map. It is built from its content (a BaseItem whose
    /// Definition is attached): the statistics and attributes are rolled from the definition's
    /// ranges, the sprites are copies of the content's. An item with a Startable time starts up
    /// for that many milliseconds first. It is destroyed when its Durability runs out.
    /// </summary>
    public class GameItem
    {
        #region Fields

        /// <summary>
        /// The counters whose stop handlers are the handle*Stop methods below.
        /// </summary>
        private static string COUNTER_NAME_STARTUP_WAIT = "STARTUP_WAIT";
        private static string COUNTER_NAME_CYCLE_WAIT = "CYCLE_WAIT";
        private static string COUNTER_NAME_MOVE_WAIT = "MOVE_WAIT";

        protected ThresholdCounters _counters = new ThresholdCounters();

        protected BaseItem item;
        private int _id;

        protected List<ItemStatisticStatus> statistics = new List<ItemStatisticStatus>();
        protected List<ItemAttribute> attributes = new List<ItemAttribute>();

        protected AnimatingSpriteContent idleSprite;
        protected AnimatingSpriteContent usingSprite;
        protected AnimatingSpriteContent destroySprite;
        protected AnimatingSpriteContent drawSprite;

        protected Point _gameTile;
        protected Point _originalGameTile;
        protected Vector2 _position;

        protected bool isInitialized;
        protected bool isStarting;
        /// <summary>
        /// Milliseconds of the start-up phase, the item's Startable attribute.
        /// </summary>
        protected int startTime;
        protected bool isComplete;
        protected bool isAutomated;
        protected bool _isGliding;
        protected bool isInUse;
        /// <summary>
        /// Set when the item is done and its manager may remove it.
        /// </summary>
        protected bool _canTerm;
        protected int effectiveTargetDistance;

        #endregion

        #region Initialization

        public GameItem()
        {
        }

        /// <summary>
        /// Takes a new id and rolls the statistics and attributes from the content's definition.
        /// </summary>
        public GameItem(BaseItem baseItem)
        {
            item = baseItem;
            _id = SessionManager.GetNextId();

            foreach (ItemStatisticRange range in item.Definition.ItemStatistics)
            {
                statistics.Add(new ItemStatisticStatus(item.Definition.GetItemStatistic(range.StatisticType)));
            }
            foreach (ItemAttributeRange range in item.Definition.ItemAttributes)
            {
                attributes.Add(new ItemAttribute(range.AttributeType, range.Range.GenerateValue()));
            }
        }

        /// <summary>
        /// Makes the item ready to play: its sprites, its counters and its start-up phase, which
        /// lasts startTime milliseconds from the first Update.
        /// </summary>
        public virtual void Init()
        {
            InitGraphics();
            addCounters();

            startTime = GetCurrentAttributeValue(ItemAttribute.ItemAttributeType.Startable);
            isAutomated = GetCurrentAttributeValue(ItemAttribute.ItemAttributeType.Automated) > 0;
            isStarting = startTime > 0;
            if (isStarting)
            {
                _counters.Start(COUNTER_NAME_STARTUP_WAIT, null, startTime);
            }
            isInitialized = true;
        }

        /// <summary>
        /// Copies the content's sprites, so each item animates on its own, with their textures.
        /// The idle sprite is drawn first.
        /// </summary>
        protected void InitGraphics()
        {
            idleSprite = copySprite(item.ItemSprite);
            usingSprite = copySprite(item.UsingSprite);
            destroySprite = copySprite(item.DestroySprite);
            drawSprite = idleSprite;
        }

        private static AnimatingSpriteContent copySprite(AnimatingSpriteContent sprite)
        {
            if (sprite == null)
                return null;
            AnimatingSpriteContent copy = (AnimatingSpriteContent)sprite.Clone();
            copy.Texture = ContentCacheManager.GetTexture(copy.TextureName, false);
            return copy;
        }

        private void addCounters()
        {
            _counters.Add(COUNTER_NAME_STARTUP_WAIT, handleStartupStop);
            _counters.Add(COUNTER_NAME_CYCLE_WAIT, handleCycleWaitStop);
            _counters.Add(COUNTER_NAME_MOVE_WAIT, handleMoveWaitStop);
        }

        /// <summary>
        /// Removes all references so that the GameItem can be picked up
        /// and re-used before it is truely removed.
        /// </summary>
        public virtual void Term()
        {
            _counters.Term(null);
            idleSprite = null;
            usingSprite = null;
            destroySprite = null;
            drawSprite = null;
            isInitialized = false;
        }

        #endregion

        #region Properties

        public int Id
        {
            get { return _id; }
        }

        public BaseItem ItemContent
        {
            get { return item; }
        }

        /// <summary>
        /// The tile the item stands on.
        /// </summary>
        public Point GameTile
        {
            get { return _gameTile; }
        }

        public void SetGameTile(Point gameTile)
        {
            _gameTile = gameTile;
        }

        /// <summary>
        /// Where the item is drawn.
        /// </summary>
        public Vector2 Position
        {
            get { return _position; }
        }

        public void SetPosition(Vector2 position)
        {
            _position = position;
        }

        public bool IsStarting
        {
            get { return isStarting; }
        }

        public bool CanTerm
        {
            get { return _canTerm; }
        }

        /// <summary>
        /// True once the item's Durability has run out; an item without Durability lasts.
        /// </summary>
        public bool IsDestroyed
        {
            get
            {
                ItemStatisticStatus status = GetStatisticStatus(ItemStatistic.ItemStatisticType.Durability);
                return status != null && status.CurrentValue <= 0;
            }
        }

        #endregion

        #region Statistics and attributes

        /// <summary>
        /// The status of the item's statistic of that type, or null when it has none.
        /// </summary>
        public ItemStatisticStatus GetStatisticStatus(ItemStatistic.ItemStatisticType type)
        {
            return statistics.Find(delegate(ItemStatisticStatus status) { return status.Statistic.StatisticType == type; });
        }

        /// <summary>
        /// What remains of the statistic, 0 when the item has none of that type.
        /// </summary>
        protected int GetCurrentStatisticRemainingValue(ItemStatistic.ItemStatisticType type)
        {
            ItemStatisticStatus status = GetStatisticStatus(type);
            return status == null ? 0 : status.CurrentValue;
        }

        /// <summary>
        /// The attribute's value, 0 when the item has none of that type.
        /// </summary>
        protected int GetCurrentAttributeValue(ItemAttribute.ItemAttributeType type)
        {
            ItemAttribute attribute = attributes.Find(delegate(ItemAttribute a) { return a.AttributeType == type; });
            return attribute == null ? 0 : attribute.CurrentValue;
        }

        /// <summary>
        /// Adds the amount to what remains of the statistic (a negative amount takes away; it does
        /// not go below 0). An item without that statistic is not changed.
        /// </summary>
        protected void ApplyStatisticModifier(ItemStatistic.ItemStatisticType type, int amount)
        {
            ItemStatisticStatus status = GetStatisticStatus(type);
            if (status != null)
            {
                status.UpdateStatisticsValue(status.CurrentValue + amount);
            }
        }

        #endregion

        #region Game Logic

        /// <summary>
        /// Ends the start-up phase now.
        /// </summary>
        protected void StopStartUp(GameTime gameTime)
        {
            _counters.Stop(COUNTER_NAME_STARTUP_WAIT);
            isStarting = false;
        }

        /// <summary>
        /// Takes the amount off the item's Durability, whatever its sign.
        /// </summary>
        public virtual void Damage(GameTime gameTime, int amount)
        {
            if (amount > 0)
                amount *= -1;
            ApplyStatisticModifier(ItemStatistic.ItemStatisticType.Durability, amount);
        }

        /// <summary>
        /// Whether a character may step onto the item's tile: only onto a Traversable item.
        /// </summary>
        public virtual bool CanMoveHere(Map map, Point fromPosition, Point toPosition, GameCharacter character)
        {
            return GetCurrentAttributeValue(ItemAttribute.ItemAttributeType.Traversable) > 0;
        }

        public virtual void handleStartupStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
            StopStartUp(gameModificationArgs.Value);
        }

        public virtual void handleCycleWaitStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
        }

        public virtual void handleMoveWaitStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
        }

        #endregion

        #region Update and Draw

        /// <summary>
        /// Counts the item's counters down and animates its sprite; a destroyed item plays its
        /// destroy sprite's Disapurr animation.
        /// </summary>
        public virtual void Update(GameTime gameTime)
        {
            _counters.Update(gameTime);
            if (IsDestroyed && destroySprite != null && drawSprite != destroySprite)
            {
                drawSprite = destroySprite;
                drawSprite.PlayAnimation("Disapurr");
            }
            handleSpriteUpdate(gameTime);
        }

        protected virtual void handleSpriteUpdate(GameTime gameTime)
        {
            if (drawSprite != null)
                drawSprite.Update(gameTime);
        }

        public virtual void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            if (drawSprite != null)
                drawSprite.Draw(spriteBatch, _position);
        }

        #endregion

        #region Pause and Resume

        /// <summary>
        /// After a Load: the sprites again and the counters' stop handlers.
        /// </summary>
        public virtual void Resume()
        {
            InitGraphics();
            addCounters();
            isInitialized = true;
        }

        #endregion

        #region Load and Save

        /// <summary>
        /// Writes the id, the content name (after a flag for its presence), the tile and
        /// position, the flags, the statistics (count, then type, value, remaining), the attributes
        /// (count, then type, value, current) and the counters; Load reads the same order.
        /// </summary>
        public virtual void Save(BinaryWriter writer)
        {
            writer.Write(_id);
            if (item == null)
            {
                writer.Write(false);
            }
            else
            {
                writer.Write(true);
                writer.Write(item.Name);
            }
            PointState.Save(_gameTile, writer);
            Vector2State.Save(_position, writer);
            writer.Write(isStarting);
            writer.Write(startTime);
            writer.Write(isComplete);
            writer.Write(isAutomated);
            writer.Write(_isGliding);
            writer.Write(isInUse);
            writer.Write(_canTerm);
            writer.Write(effectiveTargetDistance);
            writer.Write(statistics.Count);
            foreach (ItemStatisticStatus status in statistics)
            {
                writer.Write((int)status.Statistic.StatisticType);
                writer.Write(status.Value);
                writer.Write(status.CurrentValue);
            }
            writer.Write(attributes.Count);
            foreach (ItemAttribute attribute in attributes)
            {
                writer.Write((int)attribute.AttributeType);
                writer.Write(attribute.Value);
                writer.Write(attribute.CurrentValue);
            }
            _counters.Save(writer);
        }

        /// <summary>
        /// Reads what Save wrote; the content comes back by name from the content cache. Resume
        /// then rebuilds the sprites.
        /// </summary>
        public virtual void Load(BinaryReader reader)
        {
            _id = reader.ReadInt32();
            if (reader.ReadBoolean())
            {
                item = ContentCacheManager.GetItemContent(reader.ReadString());
            }
            _gameTile = PointState.Load(reader);
            _position = Vector2State.Load(reader);
            isStarting = reader.ReadBoolean();
            startTime = reader.ReadInt32();
            isComplete = reader.ReadBoolean();
            isAutomated = reader.ReadBoolean();
            _isGliding = reader.ReadBoolean();
            isInUse = reader.ReadBoolean();
            _canTerm = reader.ReadBoolean();
            effectiveTargetDistance = reader.ReadInt32();
            statistics.Clear();
            for (int count = reader.ReadInt32(); count > 0; count--)
            {
                ItemStatistic.ItemStatisticType type = (ItemStatistic.ItemStatisticType)reader.ReadInt32();
                int value = reader.ReadInt32();
                statistics.Add(new ItemStatisticStatus(new ItemStatistic(type, value, reader.ReadInt32())));
            }
            attributes.Clear();
            for (int count = reader.ReadInt32(); count > 0; count--)
            {
                ItemAttribute attribute = new ItemAttribute((ItemAttribute.ItemAttributeType)reader.ReadInt32(), reader.ReadInt32());
                attribute.CurrentValue = reader.ReadInt32();
                attributes.Add(attribute);
            }
            _counters.Load(reader);
        }

        /// <summary>
        /// Writes the id and content name as attributes of the current element.
        /// </summary>
        public virtual void Save(XmlWriter xmlWriter)
        {
            xmlWriter.WriteAttributeString("id", _id.ToString());
            xmlWriter.WriteAttributeString("name", item.Name);
        }

        public virtual void Load(XmlReader xmlReader)
        {
            xmlReader.MoveToAttribute("id");
            _id = int.Parse(xmlReader.Value);
            xmlReader.MoveToAttribute("name");
            item = ContentCacheManager.GetItemContent(xmlReader.Value);
        }

        #endregion
    }
}

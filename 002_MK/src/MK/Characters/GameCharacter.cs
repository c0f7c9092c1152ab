using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using MK.Managers;
using MK.World;
using RALLARIO.Common.Define.Content;

namespace MK.Characters
{
    /// <summary>
    /// A katz at play. It is built from its content, whose Definition is attached: its statistics
    /// are copies of the definition's (Speed gives its speed in pixels a second, Flight above zero
    /// makes it fly, Durability is its health). It walks or flies along its path of markers,
    /// stands still while it sleeps, and disapurrs when its Durability runs out.
    /// </summary>
    public class GameCharacter : GameMarker
    {
        #region Fields

        protected CharacterContent characterContent;
        protected List<CharacterStatisticStatus> statistics = new List<CharacterStatisticStatus>();
        protected Queue<GameMarker> path = new Queue<GameMarker>();

        protected AnimatingSpriteContent idleSprite;
        protected AnimatingSpriteContent walkSprite;
        protected AnimatingSpriteContent destroySprite;
        protected AnimatingSpriteContent drawSprite;

        protected bool _isSleeping;
        protected bool _canTerm;

        #endregion

        #region Initialization

        public GameCharacter()
        {
        }

        /// <summary>
        /// Takes a new id and copies the definition's statistics, each whole.
        /// </summary>
        public GameCharacter(CharacterContent content)
        {
            characterContent = content;
            SetId(SessionManager.GetNextId());
            foreach (CharacterStatistic statistic in content.Definition.Statistics)
            {
                CharacterStatistic copy = (CharacterStatistic)statistic.Clone();
                copy.RemainingValue = copy.Value;
                statistics.Add(new CharacterStatisticStatus(copy));
            }
            CharacterStatisticStatus speed = GetCharacterStatisticStatus(CharacterStatistic.CharacterStatisticType.Speed);
            if (speed != null)
                SetSpeed(speed.Value);
        }

        /// <summary>
        /// Copies the content's sprites with their textures; the katz is drawn walking.
        /// </summary>
        public void Init()
        {
            idleSprite = copySprite(characterContent.IdleSprite);
            walkSprite = copySprite(characterContent.WalkSprite);
            destroySprite = copySprite(characterContent.DestroySprite);
            drawSprite = walkSprite;
        }

        private static AnimatingSpriteContent copySprite(AnimatingSpriteContent sprite)
        {
            if (sprite == null)
                return null;
            AnimatingSpriteContent copy = (AnimatingSpriteContent)sprite.Clone();
            copy.Texture = ContentCacheManager.GetTexture(copy.TextureName, false);
            return copy;
        }

        public void Term()
        {
            idleSprite = null;
            walkSprite = null;
            destroySprite = null;
            drawSprite = null;
        }

        #endregion

        #region Properties

        public CharacterContent Content
        {
            get { return characterContent; }
        }

        /// <summary>
        /// The status of the katz' statistic of that type, or null when it has none.
        /// </summary>
        public CharacterStatisticStatus GetCharacterStatisticStatus(CharacterStatistic.CharacterStatisticType type)
        {
            return statistics.Find(delegate(CharacterStatisticStatus status) { return status.Statistic.StatisticType == type; });
        }

        public bool IsFlying
        {
            get
            {
                CharacterStatisticStatus flight = GetCharacterStatisticStatus(CharacterStatistic.CharacterStatisticType.Flight);
                return flight != null && flight.Value > 0;
            }
        }

        public bool IsSleeping
        {
            get { return _isSleeping; }
        }

        /// <summary>
        /// True once the katz' Durability has run out.
        /// </summary>
        public bool IsDestroyed
        {
            get
            {
                CharacterStatisticStatus durability = GetCharacterStatisticStatus(CharacterStatistic.CharacterStatisticType.Durability);
                return durability != null && durability.RemainingValue <= 0;
            }
        }

        /// <summary>
        /// Set when the katz has disapurred and its manager may remove it.
        /// </summary>
        public bool CanTerm
        {
            get { return _canTerm; }
        }

        /// <summary>
        /// The markers still ahead, the next first.
        /// </summary>
        public Queue<GameMarker> Path
        {
            get { return path; }
        }

        public void SetPath(Queue<GameMarker> path)
        {
            this.path = path;
        }

        #endregion

        #region Game Logic

        /// <summary>
        /// Adds the amount to the katz' Durability: a negative amount hurts. When none is left it
        /// disapurrs.
        /// </summary>
        public void Damage(GameTime gameTime, int amount)
        {
            CharacterStatisticStatus durability = GetCharacterStatisticStatus(CharacterStatistic.CharacterStatisticType.Durability);
            durability.UpdateRemainingValue(durability.RemainingValue + amount);
            if (IsDestroyed && destroySprite != null)
            {
                drawSprite = destroySprite;
                drawSprite.PlayAnimation("Disapurr");
            }
        }

        /// <summary>
        /// Wakes the katz; it walks on.
        /// </summary>
        public void StopSleep(GameTime gameTime)
        {
            _isSleeping = false;
            if (!IsDestroyed)
                drawSprite = walkSprite;
        }

        #endregion

        #region Update and Draw

        /// <summary>
        /// Moves the katz toward the next marker of its path (a marker reached is left behind)
        /// unless it sleeps or has disapurred, and animates it.
        /// </summary>
        public void Update(GameTime gameTime)
        {
            if (IsDestroyed)
            {
                _canTerm = drawSprite == null || drawSprite.IsPlaybackComplete;
            }
            else if (!_isSleeping && path.Count > 0)
            {
                if (MoveToward(gameTime, path.Peek().Position))
                    path.Dequeue();
            }

            if (drawSprite != null)
                drawSprite.Update(gameTime);
        }

        public new void Draw(GameTime gameTime, SpriteBatch spriteBatch)
        {
            if (drawSprite != null)
                drawSprite.Draw(spriteBatch, _position);
        }

        #endregion
    }
}

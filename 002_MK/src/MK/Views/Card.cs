/*
 * Holds the state of one card on a board: its texts, position and attached item, flags for
 * choosing, selecting, locking and spinning, its textures and two named timers. Each texture is
 * set by name through ContentCacheManager. The name is kept so that ReloadTextures can fetch the
 * texture again when it is missing or disposed. The timers live in _counters, which the
 * constructor builds, and SpinCounter and CoolDownCounter look them up by name. StartSpin and
 * StartCoolDown both clear canChoose, and Choose only acts while canChoose is true, so a card that
 * is spinning or cooling down cannot be chosen until canChoose is set again.
 */
using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;

using MK.Common;
using MK.Managers;
using MK.Views;
using RALLARIO.Common.Define.Content;


namespace MK.Views
{
    public partial class Card
    {
        #region Fields

        protected bool isChosen;
        /// <summary>
        /// Gate for Choose; StartSpin and StartCoolDown set it to false.
        /// </summary>
        protected bool canChoose;
        protected bool canSpin;
        protected bool isSelected;
        protected bool canSelect;
        protected bool isLocked;
        protected string text;
        protected string subText;
        protected Vector2 position;
        protected string description;
        protected string canSelectTextureName;
        protected string cannotSelectTextureName;
        protected string coolDownTextureName;
        protected string lockedTextureName;
        /// <summary>
        /// Whatever the board attached to this card (BuildScreen stores an item it casts to
        /// BaseItem); StartSpin clears it to null.
        /// </summary>
        protected object item;
        /// <summary>
        /// The card's named timers, created in the constructor; Pause and Continue pass the game
        /// time to this collection.
        /// </summary>
        protected ThresholdCounters _counters;
        protected int rechargeTime;
        protected string itemContentName;

        public bool IsNew
        {
            get { return _isNew; }
        }

        public Texture2D SpinAvailableTexture
        {
            get { return spinAvailableTexture; }
            set { spinAvailableTexture = value; }
        }

        public Texture2D SpinNotAvailableTexture
        {
            get { return spinNotAvailableTexture; }
            set { spinNotAvailableTexture = value; }
        }

        public Texture2D SpinDownTexture
        {
            get { return spinDownTexture; }
            set { spinDownTexture = value; }
        }

        public AnimatingSpriteContent Tumbler
        {
            get { return tumbler; }
            set { tumbler = value; }
        }

        public int Ordinal
        {
            get { return ordinal; }
            set { ordinal = value; }
        }

        public bool CanSelect
        {
            get { return canSelect; }
            set { canSelect = value; }
        }

        public bool IsSelected
        {
            get { return isSelected; }
            set { isSelected = value; }
        }

        public bool CanChoose
        {
            get { return canChoose; }
            set { canChoose = value; }
        }

        public bool IsChosen
        {
            get { return isChosen; }
            set { isChosen = value; }
        }

        public bool IsLocked
        {
            get { return isLocked; }
            set { isLocked = value; }
        }

        public bool CanSpin
        {
            get { return canSpin; }
            set { canSpin = value; }
        }

        /// <summary>
        /// it gets its own property.. just because
        /// </summary>
        public bool IsSpinning
        {
            // A card counts as spinning exactly while its spin counter is counting, which
            // StartSpin starts.
            get { return SpinCounter.IsCounting; }
        }


        public string Text
        {
            get { return text; }
            set { text = value; }
        }

        public SpriteFont Font
        {
            get { return spriteFont; }
            set { spriteFont = value; }
        }

        public Vector2 Position
        {
            get { return position; }
            set { position = value; }
        }

        public string Description
        {
            get { return description; }
            set { description = value; }
        }


        /// <summary>
        /// Gets the texture shown when the card can be selected
        /// </summary>
        public Texture2D CanSelectTexture { get { return canSelectTexture; } set { canSelectTexture = value; } }

        /// <summary>
        /// The one-argument texture setters pass isTemp as true, while ReloadTextures fetches with
        /// isTemp false.
        /// </summary>
        public void SetCanSelectTexture(String name)
        {
            SetCanSelectTexture(name, true);
        
        }


        public void SetCanSelectTexture(String name, bool isTemp)
        {
            canSelectTextureName = name;
            // The name is stored before the fetch so that ReloadTextures can get the texture again
            // by name.
            canSelectTexture = ContentCacheManager.GetTexture(name,isTemp);

        }


        public Texture2D CannotSelectTexture { get { return cannotSelectTexture; } set { cannotSelectTexture = value; } }


        public void SetCannotSelectTexture(String name, bool isTemp)
        {
            cannotSelectTextureName = name;
            cannotSelectTexture = ContentCacheManager.GetTexture(name, isTemp);
        }


        public void SetCannotSelectTexture(String name)
        {
            SetCannotSelectTexture(name, true);
        }



        public void SetLockedTexture(String name)
        {
            SetLockedTexture(name, true);
        }

        public void SetLockedTexture(String name, bool isTemp)
        {
            lockedTextureName= name;
            lockedTexture = ContentCacheManager.GetTexture(name, isTemp);
        }

        public Texture2D CoolDownTexture { get { return coolDownTexture; } set { coolDownTexture = value; } }

        public void SetCoolDownTexture(String name)
        {
            SetCoolDownTexture(name, true);

        }

        public void SetCoolDownTexture(String name, bool isTemp)
        {

            coolDownTextureName = name;
            coolDownTexture = ContentCacheManager.GetTexture(name, isTemp);
            
        }


        public AnimatingSpriteContent Sprite
        {
            get { return sprite; }
            set { sprite = value; }
        }


        public object Item
        {
            get { return item; }
            set { item = value; }
        }

        /// <summary>
        /// Both counter getters look up their counter by name on every access, so they rely on
        /// createCounters having added counters under these names.
        /// </summary>
        public ThresholdCounter SpinCounter { get { return _counters[COUNTER_NAME_SPIN_STOP]; } }

        public ThresholdCounter CoolDownCounter { get { return _counters[COUNTER_NAME_COOLDOWN_WAIT]; } }

        protected bool _isNew = true;
        protected int ordinal;

        /// <summary>
        /// Used by StartSpin when it is given a delay of 0 or less.
        /// </summary>
        protected int defaultSpinTime = 5000; // default spin time
        public Card()
        {
            // The counters exist from construction on, so SpinCounter and CoolDownCounter can be
            // read before any spin starts.
            _counters = createCounters();
        }

        public Card(string text, string subText):this()
        {
            this.text = text;
            this.subText = subText;
            // The two-text constructor also fetches the small header font used for costs; the
            // default constructor leaves that font unset.
            costFont = FontManager.GetFont("SmallHeaderFont");
        }

        /// <summary>
        /// Keys under which the spin and cool-down counters are looked up in _counters.
        /// </summary>
        private static string COUNTER_NAME_SPIN_STOP = "SPIN_STOP";

        protected static string COUNTER_NAME_COOLDOWN_WAIT = "COOLDOWN_WAIT";
        
        public event EventHandler<EventArgs> SpinStart;
        public event EventHandler<EventArgs> SpinStop;
        public event EventHandler<EventArgs> Selected;
        public event EventHandler<EventArgs> HasFocus;


        #endregion

        /// <summary>
        /// Releases graphics first, then audio.
        /// </summary>
        public virtual void Term()
        {
            TermGraphics();
            TermAudio();
        }

        public void TermAudio()
        {
        }

        public virtual void Pause(GameTime gameTime)
        {
            // Passes the current game time to the counter collection; Continue does the same when
            // play resumes.
            _counters.Pause(gameTime);
        }

        public virtual void Continue(GameTime gameTime)
        {
            _counters.Continue(gameTime);
        }

        public void StartSpin(GameTime gameTime, int delay)
        {
            try
            {
                // A spin marks the card as no longer new, drops its item and blocks Choose.
                _isNew = false;
                item = null;
                canChoose = false;

                // 0 means use default
                if (delay <= 0)
                {
                    // StartSpin(t, -3) therefore spins for 5000, just as StartSpin(t, 0) does.
                    delay = defaultSpinTime;
                }

                // The counter starts before the animation call, so a card with no tumbler still
                // counts down its spin when that call throws.
                SpinCounter.Start(gameTime, delay);
                tumbler.PlayAnimation("Spin");
            }
            catch (NullReferenceException)
            {
                // A card without a tumbler spins unseen.
            }
            catch (Exception e)
            {
                // Any other exception is passed on to the caller.
                throw;
            }
        }

        /// <summary>
        /// A card that can be chosen is chosen, and says so to its Selected handlers; one that is
        /// spinning or cooling down is not.
        /// </summary>
        public void Choose(GameTime gameTime)
        {
            if (!canChoose)
            {
                return;
            }
            // The card is marked chosen before Selected is raised, so handlers already see
            // IsChosen as true.
            isChosen = true;
            if (Selected != null)
            {
                Selected(this, EventArgs.Empty);
            }
        }

        public void StartCoolDown(GameTime gameTime, int delay)
        {
            // A cool-down also clears the new flag and blocks Choose; its delay goes straight to
            // the counter, with no default.
            _isNew = false;
            canChoose = false;

            CoolDownCounter.Start(gameTime, delay);
        }


        public virtual void Draw(SpriteBatch spriteBatch, float scale, bool isSelected, GameTime gameTime)
        {
            // Draws at the card's stored Position, which BuildScreen sets in loadCards.
            Draw(spriteBatch, position, scale, isSelected, gameTime);
        }

        public virtual int GetHeight(MenuScreen screen)
        {
            // The height is one line of the card's Font, so Font has to be set before this is
            // called.
            return Font.LineSpacing;
        }

        public void ReloadTextures()
        {
            // A texture is fetched again only when it is missing or disposed and a non-empty name
            // was recorded. Fetches here pass isTemp as false.
            if (canSelectTexture == null || canSelectTexture.IsDisposed)
            {
                if (canSelectTextureName != null && canSelectTextureName.Length > 0)
                {
                    canSelectTexture = ContentCacheManager.GetTexture(canSelectTextureName, false);
                }
                
            }

            if (cannotSelectTexture == null || cannotSelectTexture.IsDisposed)
            {
                if (cannotSelectTextureName != null && cannotSelectTextureName.Length > 0)
                {
                    cannotSelectTexture = ContentCacheManager.GetTexture(cannotSelectTextureName, false);
                }
            }

            if (coolDownTexture == null || coolDownTexture.IsDisposed)
            {
                if (coolDownTextureName != null && coolDownTextureName.Length > 0)
                {
                    coolDownTexture = ContentCacheManager.GetTexture(coolDownTextureName, false);
                }
            }

            if (lockedTexture == null || lockedTexture.IsDisposed)
            {
                if (lockedTextureName != null && lockedTextureName.Length > 0)
                {
                    lockedTexture = ContentCacheManager.GetTexture(lockedTextureName, false);
                }
            }

            // The tumbler's texture is fetched again from the HUD textures by its TextureName
            // whatever its current state, as long as a tumbler exists.
            if (tumbler != null)
            {
                tumbler.Texture = ContentCacheManager.GetHudTexture(tumbler.TextureName);
            }
        }
        
    }
}

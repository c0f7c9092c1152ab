using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using System.IO;

using RALLARIO.Common.Define.Content;
using MK.Managers;
using MK.Common;

namespace MK.Views
{
    public class CardTumbler:Card
    {
        #region Constants
        /// <summary>
        /// Separate from the base class's private counter name, which this class cannot see.
        /// </summary>
        private static string COUNTER_NAME_SPIN_STOP = "SPIN_STOP";
        #endregion

        #region Fields 

        protected int spinTime;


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


        public ThresholdCounter SpinCounter { get { return _counters[COUNTER_NAME_SPIN_STOP]; } }
        
        public event EventHandler<EventArgs> SpinStart;
        public event EventHandler<EventArgs> SpinStop;

        
        #endregion

        #region Public Methods

        /// <summary>
        /// The spin's end lets the tumbler be chosen and tells the tumbler's own SpinStop handlers.
        /// </summary>
        protected override void handleSpinStop(GameModificationEventArgs<GameTime, object> gameModificationArgs)
        {
            canChoose = true;
            if (SpinStop != null)
            {
                SpinStop(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Unlike Card.StartSpin, a zero or negative delay is not replaced by a default, no
        /// animation is played, and item and the new flag are left alone.
        /// </summary>
        public void StartSpin(GameTime gameTime, int delay)
        {
            canChoose = false;

            SpinCounter.Start(gameTime, delay);
        }

        /// <summary>
        /// Loads the memory block that was written to disk with the Save method.
        /// </summary>
        public override void Load(BinaryReader reader)
        {
            // The read order must match Save: the base block first, then spinTime as a 4-byte
            // Int32.
            base.Load(reader);

            spinTime = reader.ReadInt32();
        }

        /// <summary>
        /// Saves a block of memory to the disk for this class.
        /// </summary>
        public override void Save(BinaryWriter writer)
        {
            // Writes the base block before spinTime so that Load reads back the same layout.
            base.Save(writer);

            writer.Write(spinTime);
        }

        #endregion
    }
}

using System;
using System.Collections.Generic;
using System.Linq;

using System.Xml;

using RALLARIO.Common.Define.Content;

using Microsoft.Xna.Framework;

using MK.Common;
using MK.Managers;
using MK.Items;
using Microsoft.Xna.Framework.Content;
using System.Xml.Serialization;

namespace MK.Storage
{
    /// <summary>
    /// ChallengeState
    /// Base class for all challanges 
    /// </summary>
    public partial class ChallengeState
    {
        /// <summary>
        /// Not written by Save, so the title does not survive an XML round trip.
        /// </summary>
        private string _challengeTitle;

        #region Initialization

        /// <summary>
        /// GamePoints
        /// </summary>
        public int GamePoints;
        public int GameCoin;

        /// <summary>
        /// GameEnergy
        /// </summary>
        public int GameEnergy;

        protected bool isChallengeComplete = false;
        public TimeSpan ChallengeTimer { get { return _challengeTimer; } }

        /// <summary>
        /// SetChallengeTimer
        /// </summary>
        /// <param name="time"></param>
        public void SetChallengeTimer(TimeSpan time)
        {
            _challengeTimer = time;
        }

        /// <summary>
        /// IsChallengeCompete
        /// </summary>
        public bool IsChallengeComplete
        {
            get { return isChallengeComplete; }
        }

        /// <summary>
        /// ChallengeStatusOption
        /// </summary>
        public enum ChallengeStatusOption
        {
            NotStarted, Starting, Started, InProgress,
            ObjectiveComplete, ObjectiveFailed, OutOfTime, Respawn,
            Completing, Completed, Restarting,
            NotCompleting, NotCompleted,
        }

        private bool _hasCompleted = false;

        [ContentSerializerIgnore]
        [XmlIgnore]
        public bool HasCompleted { get { return _hasCompleted;  } }

        /// <summary>
        /// Both the current and the previous status start as NotStarted.
        /// </summary>
        private ChallengeStatusOption _status = ChallengeStatusOption.NotStarted;
        private ChallengeStatusOption _prevStatus = ChallengeStatusOption.NotStarted;

        private int groupIndex;

        // All Buildable items for this challenge
        protected List<GameItem> buildableItems;
        public List<GameItem> BuildableItems { get { return buildableItems; } }

        // All available items for this challenge
        protected List<GameItem> availableItems;
        public List<GameItem> AvailableItems { get { return availableItems; } }

        // Any items required can be removed from this top end
        protected int slotsAvailableForInventory; 
        public int SlotsAvailableForInventory {get { return slotsAvailableForInventory; } }

        protected void CreateRequirementStatusList()
        {
        }

        #endregion

        #region Update and Draw

        /// <summary>
        /// Update
        /// </summary>
        /// <param name="gameTime"></param>
        public void Update(GameTime gameTime)
        {
            // The timer is updated before the objectives are checked, so a time-based check sees
            // the current frame's time.
            UpdateChallengeTimer(gameTime);

            CheckObjectives(gameTime);
        }
        #endregion

        /// <summary>
        /// Resume
        /// </summary>
        public virtual void Resume()
        {
        }

        #region Save/Load
        #region State Init Load and Save

        /// <summary>
        /// Save
        /// </summary>
        /// <param name="xmlWriter"></param>
        public virtual void Save(XmlWriter xmlWriter)
        {
            // Writes only an empty Item element, so points, coin, energy and status are not
            // persisted here.
            xmlWriter.WriteStartElement("Item");
            xmlWriter.WriteEndElement();
        }

        /// <summary>
        /// Load
        /// </summary>
        /// <param name="xmlReader"></param>
        public virtual void Load(XmlReader xmlReader)
        {
            // Load must match Save exactly; ReadStartElement throws XmlException if the reader is
            // not on an Item element. An empty Item element, as Save writes it, has no end tag.
            bool isEmpty = xmlReader.IsEmptyElement;
            xmlReader.ReadStartElement("Item");
            if (!isEmpty)
                xmlReader.ReadEndElement();
        }

        #endregion
        #endregion
    }
}

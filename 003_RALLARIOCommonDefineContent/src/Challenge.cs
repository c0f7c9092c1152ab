/*
 * Holds one challenge as loaded from content: its intent, texts, starting map, time limits,
 * requirement lists, starting and buildable items, rewards and tips. Every list field starts as an
 * empty list, so an optional list left out of the content stays empty rather than null. The
 * Int32Range rewards stay null until content or code sets them. ItemRewards, TimedItemRewards and
 * RandomSets are skipped by the content serializer and hold only what code puts in them. Clone
 * produces a copy whose lists are new.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Xml.Schema;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework;

namespace RALLARIO.Common.Define.Content
{
    /// <summary>
    /// The deserializable content identifying a challenge
    /// </summary>
    public class Challenge
    {
        /// <summary>
        /// Intent has no Optional flag, so content must name one of these values. None is 0, and it
        /// is what a newly constructed Challenge holds.
        /// </summary>
        public enum ChallengeIntent
        {
            None,
            Training,
            Progression,
            Storyline,
            Adventure,
            Arcade,
            Survival,
            MiniGame
        }

        public enum CompletionScopeOption
        {
            None,
            Any,
            All,
            Each
        }

        public enum CompletionIntentOption
        {
            None,
            Collect,
            Capture,
            Destroy,
            Hit,
            Find,
            Stop,
            Start,
            Access,
            Respawn,
            Timed,
            Protect,
            Match
        }

        /// <summary>
        /// The explicit values fix NONE, SELECT and TUMBLER at 0, 1 and 2, so reordering the
        /// members does not change stored numbers. NONE is also what ItemSelectionMethod keeps when
        /// content leaves it out.
        /// </summary>
        public enum ItemSelectionMethodOptions
        {
            NONE = 0,
            SELECT = 1,
            TUMBLER = 2
        }

        private ChallengeIntent intent;
        public ChallengeIntent Intent
        {
            get { return intent; }
            set { intent = value; }
        }

        private bool hasAssists = false;
        [ContentSerializer(Optional = true)]
        public bool HasAssists
        {
            get { return hasAssists; }
            set { hasAssists = value; }
        }

        /// <summary>
        /// Like Title, Description, ObjectiveMessage, CompletionMessage and StartingMapContentName,
        /// Name has no Optional flag, so content must supply it.
        /// </summary>
        private string name;
        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        private string title;
        public string Title
        {
            get { return title; }
            set { title = value; }
        }

        private string description;
        public string Description
        {
            get { return description; }
            set { description = value; }
        }

        private string objectiveMessage;
        public string ObjectiveMessage
        {
            get { return objectiveMessage; }
            set { objectiveMessage = value; }
        }

        private string completionMessage;
        public string CompletionMessage
        {
            get { return completionMessage; }
            set { completionMessage = value; }
        }

        private string failureMessage;
        [ContentSerializer(Optional = true)]
        public string FailureMessage
        {
            get { return failureMessage; }
            set { failureMessage = value; }
        }

        private string musicCueName;
        [ContentSerializer(Optional = true)]
        public string MusicCueName
        {
            get { return musicCueName; }
            set { musicCueName = value; }
        }

        private string startingMapContentName;
        public string StartingMapContentName
        {
            get { return startingMapContentName; }
            set { startingMapContentName = value; }
        }

        /// <summary>
        /// Derived, not stored: any nonzero TimeRequirement makes this true, negative values
        /// included. For example, 90 gives true and 0 gives false. The content serializer skips it.
        /// </summary>
        [ContentSerializerIgnore]
        public bool IsTimeChallenge
        {
            get { return (TimeRequirement != 0); }
        }

        /// <summary>
        /// Stays 0 when content omits TimeRequirement, which leaves IsTimeChallenge false.
        /// </summary>
        private int timeRequirement = 0;
        [ContentSerializer(Optional = true)]
        public int TimeRequirement
        {
            get { return timeRequirement; }
            set { timeRequirement = value; }
        }

        private List<string> characterCards = new List<string>();
        [XmlArray("CharacterCards")]
        [XmlArrayItem("Item", typeof(string))]
        [ContentSerializer(Optional = true)]
        public List<string> CharacterCards
        {
            get { return characterCards; }
            set { characterCards = value; }
        }

        private List<GroupRequirement> groupRequirements = new List<GroupRequirement>();
        [XmlArray("GroupRequirements")]
        [XmlArrayItem("Item", typeof(GroupRequirement))]
        [ContentSerializer(Optional = true)]
        public List<GroupRequirement> GroupRequirements
        {
            get { return groupRequirements; }
            set { groupRequirements = value; }
        }

        /// <summary>
        /// A single string, unlike the neighbouring list members; it is null when content omits it.
        /// </summary>
        private string itemsExcluded;
        [ContentSerializer(Optional = true)]
        public string ItemsExcluded
        {
            get { return itemsExcluded; }
            set { itemsExcluded = value; }
        }

        /// <summary>
        /// ItemRequirements and ChallengeCharacterRequirements share the ChallengeRequirement
        /// element type but are serialized as separate lists.
        /// </summary>
        private List<ChallengeRequirement> itemRequirements = new List<ChallengeRequirement>();
        [ContentSerializer(Optional = true)]
        [XmlArray("ItemRequirements")]
        [XmlArrayItem("Item", typeof(ChallengeRequirement))]
        public List<ChallengeRequirement> ItemRequirements
        {
            get { return itemRequirements; }
            set { itemRequirements = value; }
        }

        private List<ChallengeRequirement> challengeCharacterRequirements = new List<ChallengeRequirement>();
        [XmlArray("ChallengeCharacterRequirements")]
        [ContentSerializer(Optional = true)]
        [XmlArrayItem("Item", typeof(ChallengeRequirement))]
        public List<ChallengeRequirement> ChallengeCharacterRequirements
        {
            get { return challengeCharacterRequirements; }
            set { challengeCharacterRequirements = value; }
        }

        /// <summary>
        /// In XML this list is written under the element name Interactives, not the property name,
        /// so XML files must use Interactives.
        /// </summary>
        private List<string> interactiveContentNames = new List<string>();
        [ContentSerializer(Optional = true)]
        [XmlArray("Interactives")]
        [XmlArrayItem("Item", typeof(string))]
        public List<string> InteractiveContentNames
        {
            get { return interactiveContentNames; }
            set { interactiveContentNames = value; }
        }

        /// <summary>
        /// The field name and the property name differ. The XML element is named
        /// MonInteractiveContent, matching the property.
        /// </summary>
        private List<ContentNameCount> nonInteractiveContent = new List<ContentNameCount>();
        [ContentSerializer(Optional = true)]
        [XmlArray("MonInteractiveContent")]
        [XmlArrayItem("Item", typeof(ContentNameCount))]
        public List<ContentNameCount> MonInteractiveContent
        {
            get { return nonInteractiveContent; }
            set { nonInteractiveContent = value; }
        }

        /// <summary>
        /// List methods such as Contains, IndexOf and Remove match entries here through
        /// MapContent.Equals. That means they compare ContentName, position and Direction only.
        /// </summary>
        private List<MapContent> mapItems = new List<MapContent>();
        [ContentSerializer(Optional = true)]
        [XmlArray("MapItems")]
        [XmlArrayItem("Item", typeof(MapContent))]
        public List<MapContent> MapItems
        {
            get { return mapItems; }
            set { mapItems = value; }
        }

        private ItemSelectionMethodOptions itemSelectionMethod = ItemSelectionMethodOptions.NONE;
        [ContentSerializer(Optional = true)]
        public ItemSelectionMethodOptions ItemSelectionMethod
        {
            get { return itemSelectionMethod; }
            set { itemSelectionMethod = value; }
        }

        private List<ContentNameCount> startingItems = new List<ContentNameCount>();
        [ContentSerializer(Optional = true)]
        [XmlArray("StartingItems")]
        [XmlArrayItem("Item", typeof(ContentNameCount))]
        public List<ContentNameCount> StartingItems
        {
            get { return startingItems; }
            set { startingItems = value; }
        }

        /// <summary>
        /// Starts at 1. With no Optional flag, content must still give a value, and Clone copies
        /// it.
        /// </summary>
        protected int slotsAvailableForInventory = 1;
        public int SlotsAvailableForInventory
        {
            get { return slotsAvailableForInventory; }
            set { slotsAvailableForInventory = value; }
        }

        protected int startingEnergy = 0;
        [ContentSerializer(Optional = true)]
        public int StartingEnergy
        {
            get { return startingEnergy; }
            set { startingEnergy = value; }
        }

        private List<ContentNameCount> buildableItems = new List<ContentNameCount>();
        [ContentSerializer(Optional = true)]
        [XmlArray("BuildableItems")]
        [XmlArrayItem("Item", typeof(ContentNameCount))]
        public List<ContentNameCount> BuildableItems
        {
            get { return buildableItems; }
            set { buildableItems = value; }
        }

        /// <summary>
        /// True for any nonzero TimeBonusRequirement. For example, 30 gives true and 0 gives false.
        /// </summary>
        public bool HasTimeBonus
        {
            get { return (TimeBonusRequirement != 0); }
        }

        /// <summary>
        /// Stays 0 when content omits it, which leaves HasTimeBonus false.
        /// </summary>
        private int timeBonusRequirement = 0;
        [ContentSerializer(Optional = true)]
        public int TimeBonusRequirement
        {
            get { return timeBonusRequirement; }
            set { timeBonusRequirement = value; }
        }

        private List<ContentNameCount> timeRewardEntries = new List<ContentNameCount>();
        [ContentSerializer(Optional = true)]
        [XmlArray("TimeRewardEntries")]
        [XmlArrayItem("Item", typeof(ContentNameCount))]
        public List<ContentNameCount> TimeRewardEntries
        {
            get { return timeRewardEntries; }
            set { timeRewardEntries = value; }
        }

        /// <summary>
        /// Skipped by the content serializer, so after loading this list is empty until code fills
        /// it. Clone copies whatever entries it holds at that moment.
        /// </summary>
        private List<RewardItem> timedItemRewards = new List<RewardItem>();
        [ContentSerializerIgnore]
        public List<RewardItem> TimedItemRewards
        {
            get { return timedItemRewards; }
            set { timedItemRewards = value; }
        }

        /// <summary>
        /// Has no initializer, so it stays null when content omits TimeBonusReward. The Min and Max
        /// accessors below then throw NullReferenceException.
        /// </summary>
        private Int32Range timeBonusReward;

        /// <summary>
        /// Passes straight through to TimeBonusReward and is hidden from both serializers. The
        /// setter changes the range object in place. A Clone holds the same range object, so a
        /// change made here also shows in the clone.
        /// </summary>
        [ContentSerializerIgnore]
        [XmlIgnore()]
        public int TimeBonusRewardMin
        {
            get { return TimeBonusReward.Minimum; }
            set { TimeBonusReward.Minimum = value; }
        }

        [ContentSerializerIgnore]
        [XmlIgnore()]
        public int TimeBonusRewardMax
        {
            get { return TimeBonusReward.Maximum; }
            set { TimeBonusReward.Maximum = value; }
        }

        [ContentSerializer(Optional = true)]
        public Int32Range TimeBonusReward
        {
            get { return timeBonusReward; }
            set { timeBonusReward = value; }
        }

        /// <summary>
        /// Follows the same pattern as timeBonusReward: null until content or code supplies
        /// PointsReward. PointsRewardMin and PointsRewardMax read and write it in place and need it
        /// to be non-null.
        /// </summary>
        private Int32Range pointsReward;

        [ContentSerializerIgnore]
        [XmlIgnore()]
        public int PointsRewardMin
        {
            get { return PointsReward.Minimum; }
            set { PointsReward.Minimum = value; }
        }

        [ContentSerializerIgnore]
        [XmlIgnore()]
        public int PointsRewardMax
        {
            get { return PointsReward.Maximum; }
            set { PointsReward.Maximum = value; }
        }

        [ContentSerializer(Optional = true)]
        public Int32Range PointsReward
        {
            get { return pointsReward; }
            set { pointsReward = value; }
        }

        private List<ContentNameCount> rewardEntries = new List<ContentNameCount>();
        [ContentSerializer(Optional = true)]
        [XmlArray("RewardEntries")]
        [XmlArrayItem("Item", typeof(ContentNameCount))]
        public List<ContentNameCount> RewardEntries
        {
            get { return rewardEntries; }
            set { rewardEntries = value; }
        }

        /// <summary>
        /// ItemRewards and RandomSets are both skipped by the content serializer. Only
        /// RewardEntries and RandomSetEntries are filled from content, and the ignored lists start
        /// empty after loading.
        /// </summary>
        private List<RewardItem> itemRewards = new List<RewardItem>();
        [ContentSerializerIgnore]
        public List<RewardItem> ItemRewards
        {
            get { return itemRewards; }
            set { itemRewards = value; }
        }

        private List<ContentNameCount> randomSetEntries = new List<ContentNameCount>();
        [ContentSerializer(Optional = true)]
        [XmlArray("RandomSetEntries")]
        [XmlArrayItem("Item", typeof(ContentNameCount))]
        public List<ContentNameCount> RandomSetEntries
        {
            get { return randomSetEntries; }
            set { randomSetEntries = value; }
        }

        private List<RandomSet> randomSets = new List<RandomSet>();
        [ContentSerializerIgnore]
        public List<RandomSet> RandomSets
        {
            get { return randomSets; }
            set { randomSets = value; }
        }

        private List<string> tips = new List<string>();
        [ContentSerializer(Optional = true)]
        [XmlArray("Tips")]
        [XmlArrayItem("Item", typeof(string))]
        public List<string> Tips
        {
            get { return tips; }
            set { tips = value; }
        }

        /// <summary>
        /// Builds a new Challenge and copies every field. Strings, numbers and enums are copied by
        /// assignment. Each list is copied with AddRange into the new challenge's own empty list.
        /// Adding or removing entries on the copy therefore leaves this challenge's lists
        /// untouched. However, the list elements and the PointsReward and TimeBonusReward ranges
        /// are the same objects in both. The result is returned as object, so callers cast it back
        /// to Challenge.
        /// </summary>
        public object Clone()
        {
            Challenge newChallenge = new Challenge();

            newChallenge.startingMapContentName = startingMapContentName;

            newChallenge.completionMessage = completionMessage;
            newChallenge.description = description;
            newChallenge.pointsReward = pointsReward;
            newChallenge.timeRequirement = timeRequirement;

            newChallenge.timeBonusReward = timeBonusReward;
            newChallenge.timedItemRewards.AddRange(timedItemRewards);

            newChallenge.groupRequirements.AddRange(groupRequirements);
            newChallenge.itemRequirements.AddRange(itemRequirements);

            newChallenge.interactiveContentNames.AddRange(interactiveContentNames);
            newChallenge.mapItems.AddRange(mapItems);

            // StartingItems, RewardEntries and RandomSetEntries are reached through their
            // properties here. Those getters return the same field lists, so the effect matches
            // the field-based lines.
            newChallenge.StartingItems.AddRange(startingItems);

            newChallenge.RewardEntries.AddRange(rewardEntries);
            newChallenge.itemRewards.AddRange(itemRewards);
            newChallenge.RandomSetEntries.AddRange(randomSetEntries);
            newChallenge.randomSets.AddRange(randomSets);
            newChallenge.name = name;
            newChallenge.title = title;
            newChallenge.objectiveMessage = objectiveMessage;
            newChallenge.startingEnergy = startingEnergy;

            newChallenge.intent = intent;
            newChallenge.hasAssists = hasAssists;
            newChallenge.failureMessage = failureMessage;
            newChallenge.musicCueName = musicCueName;
            newChallenge.characterCards.AddRange(characterCards);
            newChallenge.itemsExcluded = itemsExcluded;
            newChallenge.challengeCharacterRequirements.AddRange(challengeCharacterRequirements);
            newChallenge.nonInteractiveContent.AddRange(nonInteractiveContent);
            newChallenge.itemSelectionMethod = itemSelectionMethod;
            newChallenge.slotsAvailableForInventory = slotsAvailableForInventory;
            newChallenge.buildableItems.AddRange(buildableItems);
            newChallenge.timeBonusRequirement = timeBonusRequirement;
            newChallenge.timeRewardEntries.AddRange(timeRewardEntries);
            newChallenge.tips.AddRange(tips);

            return newChallenge;
        }
    }
}

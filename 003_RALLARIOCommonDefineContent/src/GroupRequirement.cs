/*
 * Describes one group of a challenge as serialized content: a weight range, a list of weighted
 * character requirements, spawn and lane-stagger delays, completion options and an optional link
 * to a following group. The class has no behaviour of its own. The content pipeline or the XML
 * serializer fills it through its get/set properties.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;
namespace RALLARIO.Common.Define.Content
{
    public class GroupRequirement
    {
        public GroupRequirement()
        {}
        #region Constructors
        private Challenge.CompletionIntentOption completionIntent;
        private Challenge.CompletionScopeOption completionScope;
        private Int32Range weightRange;
        /// <summary>
        /// Characters starts as an empty list, so a group loaded without entries yields zero items
        /// rather than null.
        /// </summary>
        private List<WeightedChallengeRequirement> characters = new List<WeightedChallengeRequirement>();
        #region Conventional Variables
        /// <summary>
        /// FillToWeight is marked optional, so when content omits it the value stays at the bool
        /// default of false.
        /// </summary>
        private bool fillToWeight;
        [ContentSerializer(Optional = true)]
        public bool FillToWeight
        {
            get { return fillToWeight; }
            set { fillToWeight = value;}
        }
        private Int32Range spawnDelay;
        public Int32Range SpawnDelay
        {
            get { return spawnDelay; }
            set { spawnDelay = value;}
        }

        /// <summary>
        /// This is optional content, so laneStaggerDelay keeps its field default when the element
        /// is absent.
        /// </summary>
        private Int32Range laneStaggerDelay;
        [ContentSerializer(Optional = true)]
        public Int32Range LaneStaggerDelay
        {
            get { return laneStaggerDelay; }
            set { laneStaggerDelay = value;}
        }
        /// <summary>
        /// CompletionIntent and CompletionScope are optional, so each keeps its enum's default
        /// value when content leaves it out.
        /// </summary>
        [ContentSerializer(Optional = true)]
        public Challenge.CompletionIntentOption CompletionIntent
        {
            get { return completionIntent; }
            set { completionIntent = value;}
        }
        [ContentSerializer(Optional = true)]
        public Challenge.CompletionScopeOption CompletionScope
        {
            get { return completionScope; }
            set { completionScope = value; }
        }
        public Int32Range WeightRange {
          get { return weightRange; }
          set { weightRange = value; }
        }
        [XmlArray("Characters"), XmlArrayItem("Item", typeof(WeightedChallengeRequirement))]
        public List<WeightedChallengeRequirement> Characters
        {
            get { return characters; }
            set { characters = value;}
        }
        /// <summary>
        /// NextGroup lets one group point at another to form a chain. A null value ends the chain,
        /// and null is what it holds when content omits it.
        /// </summary>
        private GroupRequirement nextGroup;
        [ContentSerializer(Optional = true)]
        public GroupRequirement NextGroup {
          get { return nextGroup; }
          set { nextGroup = value; }
        }

        #endregion
        #region Custom Variables
        #endregion
        #region Casting To and From Other Objects
        #endregion
        #region Custom Functions
        #endregion
        #region Extra Functions
        #endregion
        #endregion
    }
}

/*
 * Defines one piece of narrative text with its texture and font names, its intent, its usage
 * limits and the conditions under which it applies. Content holds the text lines, the four
 * qualification lists hold AssetQualifier entries, and the two trigger lists hold NarrativeTrigger
 * entries for beginning and end. NextNarrativeName refers to another narrative only by name. All
 * lists are created up front, so a list left out of content is empty rather than null unless a
 * setter assigns null.
 */
using System.Collections.Generic;

using Microsoft.Xna.Framework.Content;
using System.Xml.Serialization;

namespace RALLARIO.Common.Define.Content
{
    public class Narrative : ContentObject
    {
        public enum NarrativeIntent
        {
            None = 0,
            Narrative,
            Vocal,
            Thought,
            Instruction,
            Effect,
            InstantMessage,
            Tip,
        }
        protected string name;
        protected string description;
        protected List<string> content = new List<string>();

        protected string textureName;
        protected string fontName;

        /// <summary>
        /// These flags default to false when omitted from content.
        /// </summary>
        protected bool isHint;
        protected bool isTaunt;
        protected bool isHumor;
        protected bool isRude;

        protected NarrativeIntent intent;

        /// <summary>
        /// Priority and MaxUses are optional and default to 0 when omitted.
        /// </summary>
        protected int priority;
        protected int maxUses;
        protected int useCount;
        protected string nextNarrativeName;

        protected List<AssetQualifier> conversationQualifications = new List<AssetQualifier>();
        protected List<AssetQualifier> priorNarrativeQualifications = new List<AssetQualifier>();
        protected List<NarrativeTrigger> narrativeBeginTriggers = new List<NarrativeTrigger>();
        protected List<NarrativeTrigger> narrativeEndTriggers = new List<NarrativeTrigger>();

        protected List<AssetQualifier> narratorQualifications = new List<AssetQualifier>();
        protected List<AssetQualifier> targetQualifications = new List<AssetQualifier>();

        /// <summary>
        /// Name and Content have no Optional flag, so content must supply them.
        /// </summary>
        public string Name { get { return name; } set { name = value; } }
        [ContentSerializer(Optional = true)]
        public string Description { get { return description; } set { description = value; } }
        /// <summary>
        /// Each XmlArray and XmlArrayItem pair makes XmlSerializer write the list under its named
        /// element, with one Item element per entry.
        /// </summary>
        [XmlArray("Content"),
        XmlArrayItem("Item", typeof(string))]
        public List<string> Content { get { return content; } set { content = value; } }

        [ContentSerializer(Optional = true)]
        public string TextureName { get { return textureName; } set { textureName = value; } }
        [ContentSerializer(Optional = true)]
        public string FontName { get { return fontName; } set { fontName = value; } }

        [ContentSerializer(Optional = true)]
        public bool IsHint { get { return isHint; } set { isHint = value; } }
        [ContentSerializer(Optional = true)]
        public bool IsTaunt { get { return isTaunt; } set { isTaunt = value; } }
        [ContentSerializer(Optional = true)]
        public bool IsHumor { get { return isHumor; } set { isHumor = value; } }
        [ContentSerializer(Optional = true)]
        public bool IsRude { get { return isRude; } set { isRude = value; } }

        /// <summary>
        /// Intent is not optional, so content must name a value; None is both the first member and
        /// the default.
        /// </summary>
        public NarrativeIntent Intent { get { return intent; } set { intent = value; } }

        [ContentSerializer(Optional = true)]
        public int Priority { get { return priority; } set { priority = value; } }
        [ContentSerializer(Optional = true)]
        public int MaxUses { get { return maxUses; } set { maxUses = value; } }
        /// <summary>
        /// UseCount is excluded from the content serializer, so it always loads as 0 and only
        /// changes at runtime through its setter. It has no XmlIgnore, so XmlSerializer still reads
        /// and writes it.
        /// </summary>
        [ContentSerializerIgnore]
        public int UseCount { get { return useCount; } set { useCount = value; } }

        [ContentSerializer(Optional = true)]
        public string NextNarrativeName { get { return nextNarrativeName; } set { nextNarrativeName = value; } }

        [ContentSerializer(Optional = true)]
        [XmlArray("ConversationQualifications"),
        XmlArrayItem("Item", typeof(AssetQualifier))]
        public List<AssetQualifier> ConversationQualifications { get { return conversationQualifications; } set { conversationQualifications = value; } }

        [ContentSerializer(Optional = true)]
        [XmlArray("PriorNarrativeQualifications"),
        XmlArrayItem("Item", typeof(AssetQualifier))]
        public List<AssetQualifier> PriorNarrativeQualifications { get { return priorNarrativeQualifications; } set { priorNarrativeQualifications = value; } }

        [ContentSerializer(Optional = true)]
        [XmlArray("NarrativeBeginTriggers"),
        XmlArrayItem("Item", typeof(NarrativeTrigger))]
        public List<NarrativeTrigger> NarrativeBeginTriggers { get { return narrativeBeginTriggers; } set { narrativeBeginTriggers = value; } }
        [ContentSerializer(Optional = true)]
        [XmlArray("NarrativeEndTriggers"),
        XmlArrayItem("Item", typeof(NarrativeTrigger))]
        public List<NarrativeTrigger> NarrativeEndTriggers { get { return narrativeEndTriggers; } set { narrativeEndTriggers = value; } }

        /// <summary>
        /// This is the only qualification list without the Optional flag, so the content serializer
        /// expects it even when it is empty.
        /// </summary>
        [XmlArray("NarratorQualifications"),
        XmlArrayItem("Item", typeof(AssetQualifier))]
        public List<AssetQualifier> NarratorQualifications { get { return narratorQualifications; } set { narratorQualifications = value; } }
        [ContentSerializer(Optional = true)]
        [XmlArray("TargetQualifications"),
        XmlArrayItem("Item", typeof(AssetQualifier))]
        public List<AssetQualifier> TargetQualifications { get { return targetQualifications; } set { targetQualifications = value; } }
    }
}

/*
 * Names a piece of content, tags what kind it is and gives a range for how many of it. Every
 * member is optional, so an empty entry loads with a null name, type None and a null CountRange.
 */
using System.Xml.Serialization;
using Microsoft.Xna.Framework.Content;

namespace RALLARIO.Common.Define.Content
{
    public class ContentNameCount
    {
        /// <summary>
        /// None is 0 and is the value used when content omits the type.
        /// </summary>
        public enum ContentType
        {
            None,
            Item,
            ItemDefinition,
            Character,
            CharacterDefiniton,
            Behavior,
            BehaviorDefinition,
            RandomSet,
            RewardItem,
            Interactive,
            Narrative,
            Map,
            Stage
        }

        private string contentName;
        [ContentSerializer(Optional = true)]
        public string ContentName
        {
            get { return contentName; }
            set { contentName = value; }
        }

        private ContentType typeOfContent;
        [ContentSerializer(Optional = true)]
        public ContentType TypeOfContent
        {
            get { return typeOfContent; }
            set { typeOfContent = value; }
        }

        /// <summary>
        /// Null when omitted, so code reading the count must check it first.
        /// </summary>
        private Int32Range countRange;
        [ContentSerializer(Optional = true)]
        public Int32Range CountRange
        {
            get { return countRange; }
            set { countRange = value; }
        }
    }
}

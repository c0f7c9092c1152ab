/*
 * Defines a character type by name and description, together with movement paths, attributes,
 * statistics and the content names of the items it starts with. Every list is created up front, so
 * an optional list left out of content loads as empty. Name, Description, Attributes and
 * Statistics carry no Optional flag, so content must give them.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

using Microsoft.Xna.Framework.Content;

namespace RALLARIO.Common.Define.Content
{
    public class CharacterDefinition : ContentObject
    {
        private string name;
        private string description;
        private List<Movements.MovementPath> movements = new List<Movements.MovementPath>();
        private List<CharacterAttribute> attributes = new List<CharacterAttribute>();
        private List<CharacterStatistic> statistics = new List<CharacterStatistic>();
        private List<string> initialItemContentNames = new List<string>();

        /// <summary>
        /// The property is optional, so this default of 9 survives loading whenever content leaves
        /// MaxCharacterLevel out.
        /// </summary>
        protected int maxCharacterLevel = 9;

        public string Name { get { return name; } set { name = value; } }
        public string Description { get { return description; } set { description = value; } }
        [XmlArray("Movements"),
        XmlArrayItem("Item", typeof(Movements.MovementPath))]
        [ContentSerializer(Optional = true)]
        public List<Movements.MovementPath> Movements { get { return movements; } set { movements = value; } }
        [XmlArray("Attributes"),
        XmlArrayItem("Item", typeof(CharacterAttribute))]
        public List<CharacterAttribute> Attributes { get { return attributes; } set { attributes = value; } }
        [XmlArray("Statistics"),
        XmlArrayItem("Item", typeof(CharacterStatistic))]
        public List<CharacterStatistic> Statistics { get { return statistics; } set { statistics = value; } }
        [XmlArray("InitialItemContentNames"),
        ContentSerializer(Optional = true),
        XmlArrayItem("Item", typeof(string))]
        public List<string> InitialItemContentNames { get { return initialItemContentNames; } set { initialItemContentNames = value; } }
        [ContentSerializer(Optional = true)]
        public int MaxCharacterLevel { get { return maxCharacterLevel; } set { maxCharacterLevel = value; } }
    }
}

/*
 * Holds a named set of audio cue names as content. The list starts empty and is written to XML as
 * a CueNames element with one Item element per name.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace RALLARIO.Common.Define.Content
{
    public class AudioSetContent : ContentObject
    {
        protected string name;
        [Microsoft.Xna.Framework.Content.ContentSerializer(Optional = true)]
        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        protected List<string> cueNames = new List<string>();
        [XmlArray("CueNames")]
        [XmlArrayItem("Item", typeof(string))]        
        public List<string> CueNames
        {
            get { return cueNames; }
            set { cueNames = value; }
        }
    }
}

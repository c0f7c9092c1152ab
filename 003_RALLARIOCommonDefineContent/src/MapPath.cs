/*
 * Gives one named map an ordered path of string entries.
 */
using System.Collections.Generic;
using Microsoft.Xna.Framework.Content;
using System.Xml.Serialization;

namespace RALLARIO.Common.Define.Content
{
    /// <summary>
    /// The deserializable content identifying a map path
    /// </summary>
    public class MapPath
    {
        #region Public Members

        private string mapName;
        public string MapName
        {
            get { return mapName; }
            set { mapName = value; }
        }

        /// <summary>
        /// Starts empty, so Path is an empty list rather than null when content omits it. MapName
        /// has no Optional flag and must be given.
        /// </summary>
        private List<string> path = new List<string>();
        [ContentSerializer(Optional = true)]
        [XmlArray("Path")]
        [XmlArrayItem("Item", typeof(string))]
        public List<string> Path
        {
            get { return path; }
            set { path = value; }
        }

        #endregion

    }
}

/*
 * Group requirement state with a parameterless constructor and Resume, XML Save and XML Load
 * methods whose bodies are empty, so calling them changes nothing.
 */
using System.Xml.Serialization;
using System.Xml;
using MK.Common;
using RALLARIO.Common.Define.Content;
using Microsoft.Xna.Framework.Content;

namespace MK.Storage
{
    public class GroupRequirementState
    {

        public GroupRequirementState( )
        {
          }

        public void Resume()
        {
        }

        public void Save(XmlWriter xmlWriter)
        {
        }

        public void Load(XmlReader xmlReader)
        {
        }
    }
}

/*
 * Describes a movement path as data: a path type, an origin and a speed as 2D vectors, and a list
 * of offsets serialized as an XML Offsets element with Item children. Offsets starts null and
 * PathType starts at None. MovementPaths is a plain list of paths with no members of its own.
 */
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using System.Xml.Serialization;

namespace RALLARIO.Common.Define.Content.Movements
{
    public class MovementPath
    {
        public enum PathTypes
        {
            None,
            Line,
            Flight,
            DiveBomb
        }
        protected PathTypes _pathType;
        public PathTypes PathType
        {
            get { return _pathType; }
            set { _pathType = value; }
        }

        protected Vector2 _origin;
        public Vector2 Origin
        {
            get { return _origin; }
            set { _origin = value; }
        }

        protected Vector2 _speed;
        public Vector2 Speed
        {
            get { return _speed; }
            set { _speed = value; }
        }

        protected List<MovementOffset> _offsets;
        [XmlArray("Offsets")]
        [XmlArrayItem("Item", typeof(MovementOffset))]
        public List<MovementOffset> Offsets
        {
            get { return _offsets; }
            set { _offsets = value; }
        }
    }
    public class MovementPaths : List<MovementPath>
    {
    }
}

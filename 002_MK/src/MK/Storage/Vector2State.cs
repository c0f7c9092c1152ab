using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using MK.Common;


namespace MK.Storage
{
    /// <summary>
    /// Stores the relevant data for Vector2 state, based on the Vector2
    /// struct.  Also contains methods for storing data in a BinaryWriter.
    /// Do not change as it affects save game functionality.
    /// </summary>
    public class Vector2State
    {
        private float x;
        private float y;

        public Vector2State() { }

        public Vector2State(Vector2 vector)
        {
            this.x = vector.X;
            this.y = vector.Y;
        }


        public void Resume()
        {

        }


        /// <summary>
        /// Writes X then Y as 4-byte floats, 8 bytes in total. A reader must read them back in the
        /// same order.
        /// </summary>
        public static void Save(Vector2 vector, BinaryWriter writer)
        {
            writer.Write(vector.X);
            writer.Write(vector.Y);
        }

        /// <summary>
        /// Reads back a vector written by Save: X then Y.
        /// </summary>
        public static Vector2 Load(BinaryReader reader)
        {
            float x = reader.ReadSingle();
            return new Vector2(x, reader.ReadSingle());
        }

        public void Save(XmlWriter xmlWriter)
        {
        }


        public void Load(XmlReader xmlReader)
        {
        }
    }
}

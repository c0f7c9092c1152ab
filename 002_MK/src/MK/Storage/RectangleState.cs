using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using System.IO;
using System.Xml;
using System.Xml.Serialization;


namespace MK.Storage
{
    /// <summary>
    /// Stores the relevant data for Rectangle state, based on the Rectangle
    /// struct.  Also contains methods for storing data in a BinaryWriter.
    /// </summary>
    public class RectangleState
    {
        private int x;
        private int y;
        private int width;
        private int height;

        public RectangleState() { }

        /// <summary>
        /// Copies the four fields out of the struct, so later changes to the source rectangle do
        /// not affect this state.
        /// </summary>
        public RectangleState(Rectangle rect)
        {
            x = rect.X;
            y = rect.Y;
            width = rect.Width;
            height = rect.Height;
        }

        public void Resume()
        {

        }


        /// <summary>
        /// Writes X, Y, Width and Height as 4-byte Int32 values, 16 bytes in total. A reader must
        /// read them in this order. For example, (10,20,30,40) is written as those four ints in
        /// sequence.
        /// </summary>
        public static void Save(Rectangle rect, BinaryWriter writer)
        {
            writer.Write(rect.X);
            writer.Write(rect.Y);
            writer.Write(rect.Width);
            writer.Write(rect.Height);
        }

        /// <summary>
        /// Reads back a rectangle written by Save: X, Y, Width, Height.
        /// </summary>
        public static Rectangle Load(BinaryReader reader)
        {
            int x = reader.ReadInt32();
            int y = reader.ReadInt32();
            int width = reader.ReadInt32();
            return new Rectangle(x, y, width, reader.ReadInt32());
        }

        public void Save(XmlWriter xmlWriter)
        {
        }


        public void Load(XmlReader xmlReader)
        {
        }
    }
}

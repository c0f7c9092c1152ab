/*
 * Binary helpers for an XNA Point: Save writes X and then Y as Int32 values, and Load reads them
 * back in that order, eight bytes per point. The instance Resume and XML methods are empty.
 */
using System.IO;
using System.Xml.Serialization;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Content;


namespace MK.Storage
{
    public class PointState
    {
        public PointState( )
        {
        }

        public void Resume()
        {
        }

        public static void Save( Point point, BinaryWriter writer )
        {
			writer.Write(point.X);
			writer.Write(point.Y);
		}

        /// <summary>
        /// Reads back a point written by Save: X then Y.
        /// </summary>
        public static Point Load(BinaryReader reader)
        {
            // Two 4-byte reads; a stream that ends early throws EndOfStreamException.
            int x = reader.ReadInt32();
            return new Point(x, reader.ReadInt32());
        }

        public void Save(System.Xml.XmlWriter xmlWriter)
        {
        }

        public void Load(System.Xml.XmlReader xmlReader)
        {
        }
    
    }
}

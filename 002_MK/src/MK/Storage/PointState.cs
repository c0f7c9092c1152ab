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

        /// <summary>
        /// Writes X then Y as two Int32 values; a reader must take them back in that order.
        /// </summary>
        public static void Save( Point point, BinaryWriter writer )
        {
			writer.Write(point.X);
			writer.Write(point.Y);
		}

        public void Save(System.Xml.XmlWriter xmlWriter)
        {
        }

        public void Load(System.Xml.XmlReader xmlReader)
        {
        }
    
    }
}

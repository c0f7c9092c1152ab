/*
 * Writes an Int32Range to a binary stream behind a presence flag. A null range writes false alone;
 * otherwise it writes true, followed by the minimum, maximum, both pin flags and the value. The
 * instance Resume and XML methods are empty.
 */
using System.IO;
using RALLARIO.Common.Define.Content;
using System.Xml.Serialization;
using Microsoft.Xna.Framework.Content;

namespace MK.Storage
{
    public class Int32RangeState
    {
        public Int32RangeState( )
        {
        }

        public void Resume()
        {
        }

        public static void Save( Int32Range item, BinaryWriter writer)
        {
            if (item == null) 
            {
                writer.Write(false);
                return;
            }
            writer.Write(true);
            writer.Write(item.Minimum);
            writer.Write(item.Maximum);
            writer.Write(item.IsPinnable);
            writer.Write(item.IsPinned);
            writer.Write(item.Value);
        }

        public void Save(System.Xml.XmlWriter xmlWriter)
        {
        }

        public void Load(System.Xml.XmlReader xmlReader)
        {
        }
    }

}

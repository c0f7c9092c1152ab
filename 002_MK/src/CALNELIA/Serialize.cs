/*
 * Static helpers that turn objects into XML text, XML files, binary streams or binary files, and
 * back again. XML writing uses XmlSerializer keyed on the object's runtime type, and XML reading
 * uses the type T. Binary work uses BinaryFormatter, and every binary read goes through
 * TypeBinder. TypeBinder only resolves type names reachable from T through base types, element
 * types, generic arguments and serializable instance fields. The file-writing variants create or
 * overwrite their target, and XML file reading funnels into XmlDeSerialize.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.Serialization;
using System.Xml.Serialization;
using System.IO;
using System.Xml;
using System.Runtime.Serialization.Formatters.Binary;

namespace CALNELIA {
    /// <summary>
    /// 将类对象序列化成注定类型
    /// 或者将序列化以后的内容反序列化成类对象
    /// </summary>
    public abstract class Serialize {
        /// <summary>
        /// 将类对象序列化成XML格式的字符串
        /// </summary>
        /// <param name="o">对象</param>
        /// <returns>XML格式化以后的字符串</returns>
        public static string XmlString(object o) {
            using (System.IO.StringWriter writer = new System.IO.StringWriter()) {
                // The serializer is built from o.GetType(), so a null o throws
                // NullReferenceException and a derived object is written with its own type.
                System.Xml.Serialization.XmlSerializer xz = new System.Xml.Serialization.XmlSerializer(o.GetType());
                xz.Serialize(writer, o);
                string ret = writer.ToString();
                writer.Close();
                writer.Dispose();
                return ret;
            }
        }//end XmlString

        /// <summary>
        /// 将类对象序列化成XML格式的字符串
        /// 并保存到文件
        /// </summary>
        /// <param name="o">对象</param>
        public static void XmlSave(string filename, object o) {
            using (System.IO.FileStream fs = new System.IO.FileStream(filename, System.IO.FileMode.Create)) {
                System.Xml.Serialization.XmlSerializer xz = new System.Xml.Serialization.XmlSerializer(o.GetType());
                xz.Serialize(fs, o);
                fs.Flush();
                fs.Close();
                fs.Dispose();
            }
        }//end XmlSave

        /// <summary>
        /// 将类对象远程化成流形
        /// </summary>
        /// <param name="o">对象</param>
        /// <returns>流对象</returns>
        public static MemoryStream BinaryStream(object o) {
            System.Runtime.Serialization.Formatters.Binary.BinaryFormatter t = new BinaryFormatter();
            MemoryStream m = new MemoryStream();
            m.Seek(0, SeekOrigin.Begin);
            t.Serialize(m, o);
            // Rewound after writing so the caller reads from the start; the caller owns the
            // returned stream.
            m.Seek(0, SeekOrigin.Begin);
            return m;
        }//end BinaryStream

        /// <summary>
        /// 将类对象序列化成二进制文件
        /// 并保存到文件
        /// </summary>
        /// <param name="o">对象</param>
        public static void BinarySave(string filename, object o) {
            using (System.IO.FileStream fs = new System.IO.FileStream(filename, FileMode.Create)) {
                System.Runtime.Serialization.Formatters.Binary.BinaryFormatter bf = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
                bf.Serialize(fs, o);
                fs.Flush();
                fs.Close();
                fs.Dispose();
            }
        }//end BinarySave

        /// <summary>
        /// 基础的XML反序列化函数
        /// </summary>
        public static T XmlDeSerialize<T>(string xmlString) {
            System.Xml.Serialization.XmlSerializer xz = new System.Xml.Serialization.XmlSerializer(typeof(T));
            StringReader rr = new StringReader(xmlString);
            XmlReaderSettings settings = new XmlReaderSettings();
            // DTDs are prohibited and no resolver is set, so a document carrying a DOCTYPE fails
            // to deserialize instead of loading external content.
            settings.DtdProcessing = DtdProcessing.Prohibit;
            settings.XmlResolver = null;
            object o = xz.Deserialize(XmlReader.Create(rr, settings));
            return (T)o;
        }//end XmlDeSerialize

        /// <summary>
        /// XML反序列化到文件
        /// </summary>
        public static T XmlFileDeSerialize<T>(string xmlfile) {
            // Reads the whole file into a string and reuses XmlDeSerialize, so the same DTD
            // restrictions apply.
            using (System.IO.StreamReader sr = new StreamReader(xmlfile)) {
                string xmlString = sr.ReadToEnd();
                T ret = XmlDeSerialize<T>(xmlString);
                sr.Close();
                sr.Dispose();
                return ret;
            }
        }//end XmlFileDeSerialize

        /// <summary>
        /// 基础的二进制反序列化函数
        /// </summary>
        public static T BinaryDeSerialize<T>(System.IO.Stream s) {
            System.Runtime.Serialization.Formatters.Binary.BinaryFormatter bf = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
            // The binder limits which type names the stream may refer to; any other name throws
            // SerializationException.
            bf.Binder = new TypeBinder(typeof(T));
            object o = bf.Deserialize(s);
            return (T)o;
        }//

        /// <summary>
        /// 反序列化二进制文件到实例
        /// </summary>
        public static T BinaryDeSerialize<T>(string filename) {
            // A missing file returns default(T), which is null for reference types, instead of
            // throwing.
            FileInfo fi = new FileInfo(filename);
            if (fi.Exists) {
                using (FileStream fs = fi.OpenRead()) {
                    System.Runtime.Serialization.Formatters.Binary.BinaryFormatter bf = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
                    bf.Binder = new TypeBinder(typeof(T));
                    object o = bf.Deserialize(fs);
                    fs.Close();
                    fs.Dispose();
                    return (T)o;
                }
            } else {
                return default(T);
            }
        }//end BinaryDeSerializa

        /// <summary>
        /// 二进制反序列化只认可要求的类型及其字段能持有的类型
        /// </summary>
        private class TypeBinder : SerializationBinder {
            /// <summary>
            /// Every type the binder accepts. It also serves as the visited set that stops
            /// recursion on self-referencing types, such as a node class with a field of its own
            /// type.
            /// </summary>
            private List<Type> _Types = new List<Type>();

            public TypeBinder(Type t) {
                _Add(t);
            }

            /// <summary>
            /// Walks base types, element types, generic arguments and the types of instance fields
            /// not marked NonSerialized. Walking base types also brings in private fields declared
            /// in base classes, which GetFields on the derived type does not return.
            /// </summary>
            private void _Add(Type t) {
                if (t == null || _Types.Contains(t)) return;
                _Types.Add(t);
                _Add(t.BaseType);
                _Add(t.GetElementType());
                foreach (Type a in t.GetGenericArguments()) _Add(a);
                foreach (FieldInfo f in t.GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic))
                    if (!f.IsNotSerialized) _Add(f.FieldType);
            }

            /// <summary>
            /// Matches on the full type name only and ignores the assembly name. Only declared
            /// types were collected, so a field declared as a base type or interface that holds an
            /// object of another type fails here.
            /// </summary>
            public override Type BindToType(string assemblyName, string typeName) {
                Type t = _Types.Find(x => x.FullName == typeName);
                if (t == null) throw new SerializationException(typeName);
                return t;
            }
        }
    }
}

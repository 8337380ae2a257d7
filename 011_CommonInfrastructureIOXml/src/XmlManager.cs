/*
 * Reads and writes objects of type T as XML through XmlSerializer, either one object or a List of
 * them. Each path overload opens a FileStream and hands it to the matching stream overload, which
 * does the work inside a using block, so every stream is disposed when the call ends, including
 * streams passed in by callers. Each call builds a new serializer into the shared field before
 * using it.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.IO;

namespace CommonInfrastructure.IO.Xml
{
    public class XmlManager<T> : ISerializationManager<T>
    {
        private XmlSerializer _formatter;

        public T Load(string path)
        {
            // FileMode.Open throws if the file does not exist; the stream overload disposes the
            // new stream.
            return Load(new FileStream(path, FileMode.Open));
        }

        public T Load(Stream stream)
        {
            using (stream)
            {
                try
                {
                    _formatter = new XmlSerializer(typeof(T));
                    return (T)_formatter.Deserialize(stream);
                }
                catch (System.InvalidOperationException e)
                {
                    throw e;
                }
            }
        }

        public IEnumerable<T> LoadRange(string path)
        {
            // The file must hold a serialized List<T>, the layout SaveRange writes, not a single
            // entity saved by Save.
            return LoadRange(new FileStream(path, FileMode.Open));
        }

        public IEnumerable<T> LoadRange(Stream stream)
        {
            using (stream)
            {
                try
                {
                    _formatter = new XmlSerializer(typeof(List<T>));
                    return (List<T>)_formatter.Deserialize(stream);
                }
                catch (System.InvalidOperationException e)
                {
                    throw e;
                }
            }
        }

        public void Save(string path, T entity)
        {
            // FileMode.Create replaces any existing file, so earlier content is lost even if
            // serialization then fails.
            Save(new FileStream(path, FileMode.Create), entity);
        }

        public void Save(Stream stream, T entity)
        {
            using (stream)
            {
                try
                {
                    _formatter = new XmlSerializer(typeof(T));
                    _formatter.Serialize(stream, entity);
                }
                catch (InvalidOperationException e)
                {
                    throw e;
                }
            }
        }

        public void SaveRange(string path, IEnumerable<T> entities)
        {
            SaveRange(new FileStream(path, FileMode.Create), entities);
        }

        public void SaveRange(Stream stream, IEnumerable<T> entities)
        {
            using (stream)
            {
                try
                {
                    _formatter = new XmlSerializer(typeof(List<T>));
                    // Copying into a List<T> matches the type the serializer was built for; a null
                    // sequence is passed on as null.
                    _formatter.Serialize(stream, entities == null ? null : new List<T>(entities));
                }
                catch (InvalidOperationException e)
                {
                    throw e;
                }
            }
        }
    }
}

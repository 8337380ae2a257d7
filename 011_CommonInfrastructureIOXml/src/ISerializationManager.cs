/*
 * Defines a contract for reading and writing entities of one type, singly or as a sequence, with
 * each operation offered for both a file path and an already open stream.
 */
using System.Collections.Generic;

namespace CommonInfrastructure.IO.Xml
{
    public interface ISerializationManager<TEntity>
    {
        TEntity Load(string path);
        TEntity Load(System.IO.Stream stream);
        IEnumerable<TEntity> LoadRange(string path);
        IEnumerable<TEntity> LoadRange(System.IO.Stream stream);
        void Save(string path, TEntity entity);
        void Save(System.IO.Stream stream, TEntity entity);
        void SaveRange(string path, IEnumerable<TEntity> entities);
        void SaveRange(System.IO.Stream stream, IEnumerable<TEntity> entities);
    }
}

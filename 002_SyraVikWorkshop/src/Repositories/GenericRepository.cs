/*
 * Keeps entities in an in-memory list and raises an event after each single or range addition.
 * Derived repositories such as ProjectRepository reach the list through the protected field to add
 * removal.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using CommonInfrastructure.Pattern.Data.GenericRepository;

namespace SyraVik.Workshop.Repositories
{
    public class GenericRepository<T> :
        ICanAddEntity<T>, ICanAddRangeEntities<T>,
        ICanGetEntities<T>,
        ICanSearchEntity<T>,
        ICanSearchEntities<T>
    {
        protected readonly List<T> Entities;

        public event Action<T> Added;
        public event Action<IEnumerable<T>> AddedRange;

        public GenericRepository() => Entities = new List<T>();

        /// <summary>
        /// The list is built from the sequence, so later changes to the caller's collection do not
        /// reach the repository.
        /// </summary>
        public GenericRepository(IEnumerable<T> entities) => Entities = new List<T>(entities);

        public void Add(T entity)
        {
            Entities.Add(entity);
            Added?.Invoke(entity);
        }

        public void AddRange(IEnumerable<T> entities)
        {
            Entities.AddRange(entities);
            AddedRange?.Invoke(entities);
        }

        public IEnumerable<T> Get() => Entities;

        /// <summary>
        /// Single throws when no entity or more than one entity matches, so the predicate must pick
        /// out exactly one.
        /// </summary>
        public T Find(Predicate<T> predicate) => Entities.Single(x => predicate(x));

        /// <summary>
        /// Where is lazy, so the result reflects the list at the time it is enumerated.
        /// </summary>
        public IEnumerable<T> FindAll(Predicate<T> predicate) => Entities.Where(x => predicate(x));
    }
}

/*
 * Keeps CAN interfaces in memory in insertion order, identified by their byte Number, and raises
 * an event for each add, edit and removal. Each stored interface is subscribed to, so any property
 * change it reports is raised again as Edited, and removal unsubscribes it. The number helpers
 * search 0 to 255 for a value no stored interface uses, either from 0 upward or outward from a
 * given number with wrap-around.
 */
using System;
using System.Collections.Generic;
using SyraVik.Workshop.BufferManagement;
using CommonInfrastructure.Pattern.Data.GenericRepository;

namespace SyraVik.Workshop.Repositories
{
    public class CanInterfaceRepository : ICanAddEntity<CanInterface>,
                                          ICanAddRangeEntities<CanInterface>,
                                          ICanEditEntity<CanInterface>,
                                          ICanContainsByKey<byte>,
                                          ICanGetEntities<CanInterface>,
                                          ICanGetEntity<CanInterface, byte>,
                                          ICanRemoveEntity<CanInterface>,
                                          ICanRemoveAllEntities<CanInterface>
    {
        #region Fields

        private readonly List<CanInterface> _entities;

        #endregion
        #region Events

        public event Action<CanInterface> Added;
        public event Action<IEnumerable<CanInterface>> AddedRange;
        public event Action<CanInterface> Edited;
        public event Action<CanInterface> Removed;
        public event Action RemovedAll;

        #endregion
        #region Constructors

        public CanInterfaceRepository() => _entities = new List<CanInterface>();

        /// <summary>
        /// Entities passed here are subscribed to as in AddRange, so their changes raise Edited.
        /// </summary>
        public CanInterfaceRepository(IEnumerable<CanInterface> entities) : this() => AddRange(entities);

        #endregion
        #region Methods

        public void Add(CanInterface entity)
        {
            _entities.Add(entity);
            entity.PropertyChanged += EntityOnPropertyChanged;

            Added?.Invoke(entity);
        }

        public void AddRange(IEnumerable<CanInterface> entities)
        {
            // Subscribes before storing; entities is enumerated again by List.AddRange and by any
            // AddedRange handler, so a lazily built sequence is evaluated each time.
            foreach (var entity in entities) entity.PropertyChanged += EntityOnPropertyChanged;

            _entities.AddRange(entities);

            AddedRange?.Invoke(entities);
        }

        /// <summary>
        /// Linear scan over all stored interfaces; Add does not check whether a number is already
        /// taken.
        /// </summary>
        public bool ContainsByKey(byte key)
        {
            foreach (var entity in _entities)
                if (entity.Number == key)
                    return true;

            return false;
        }

        /// <summary>
        /// Stores nothing, because the entity is already changed in place; only Edited is raised.
        /// </summary>
        public void Edit(CanInterface entity)
        {
            Edited?.Invoke(entity);
        }

        public IEnumerable<CanInterface> Get() => _entities;

        public byte GetAvailableNumber()
        {
            // A list of 256 entries throws. Otherwise the lowest number no interface uses is
            // returned: with 0, 1 and 3 in use, the loop passes 0 and 1 and returns 2.
            if (_entities.Count == 256)
                throw new InvalidOperationException("Данная операция не возможно, текущий набор уже имеет максимальное количество");

            byte number = 0;

            while (number <= 255)
            {
                if (ContainsByKey(number)) number++;
                else break;
            }

            return number;
        }

        public CanInterface GetByKey(byte key)
        {
            // Returns the first interface with that number and throws ArgumentOutOfRangeException
            // when none has it, so ContainsByKey can be used first to avoid the exception.
            foreach (var entity in _entities)
                if (entity.Number == key)
                    return entity;

            throw new ArgumentOutOfRangeException(nameof(key));
        }

        /// <summary>
        /// Walks upward with wrap-around from the number after the one given; for 255 it checks 0
        /// first. The loop ends on returning to the given number, which is returned only when every number is used.
        /// </summary>
        public byte GetNextAvailableNumber(byte number)
        {
            var start = number;
            do
            {
                // With 5 and 6 in use, 4 gives 7. With 255 given and 0 free, the result is 0.
                number = (byte) (number == 255 ? 0 : number + 1);

                if (!ContainsByKey(number))
                    break;
            } while (number != start);

            return number;
        }

        /// <summary>
        /// Walks downward with wrap-around; for 0 it checks 255 first, and the loop ends on
        /// returning to the given number.
        /// </summary>
        public byte GetPreviousAvailableNumber(byte number)
        {
            var start = number;
            do
            {
                // With 2 and 3 in use, 4 gives 1. With 0 given and 255 free, the result is 255.
                number = (byte) (number == 0 ? 255 : number - 1);

                if (!ContainsByKey(number))
                    break;
            } while (number != start);

            return number;
        }

        public void Remove(CanInterface entity)
        {
            // An entity that is not in the list is ignored: it is not unsubscribed and no Removed
            // event is raised.
            if (!_entities.Remove(entity))
                return;

            entity.PropertyChanged -= EntityOnPropertyChanged;

            Removed?.Invoke(entity);
        }

        public void RemoveAll()
        {
            // Every entity is unsubscribed before the clear, so removed interfaces no longer raise
            // Edited here; a single RemovedAll is raised, not one Removed per entity.
            foreach (var entity in _entities)
                entity.PropertyChanged -= EntityOnPropertyChanged;

            _entities.Clear();

            RemovedAll?.Invoke();
        }

        /// <summary>
        /// The sender is cast to CanInterface, which holds because this handler is attached only in
        /// Add and AddRange.
        /// </summary>
        private void EntityOnPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e) =>
            Edit((CanInterface) sender);

        #endregion
    }
}

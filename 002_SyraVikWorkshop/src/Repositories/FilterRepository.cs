/*
 * Keeps filters in an ordered list whose order is their hierarchy, and raises events for adds,
 * edits, removals and reordering. Each stored filter is subscribed to, so its property changes
 * raise Edited. EnableAll and DisableAll set a flag that silences those per-filter events and then
 * raise one EditedRange for the whole list. Four move methods change a filter's position by index
 * and raise HierarchyChanged.
 */
using System;
using System.Collections.Generic;
using SyraVik.Workshop.Filters;
using CommonInfrastructure.Pattern.Data.GenericRepository;

namespace SyraVik.Workshop.Repositories
{
    public class FilterRepository : IFilterRepository,
                                    ICanAddEntity<Filter>,
                                    ICanAddRangeEntities<Filter>,
                                    ICanEditEntity<Filter>,
                                    ICanEditRangeEntities<Filter>,
                                    ICanGetEntities<Filter>,
                                    ICanRemoveEntity<Filter>,
                                    ICanRemoveAllEntities<Filter>,
                                    ICanSearchEntity<Filter>,
                                    ICanSearchEntities<Filter>
    {
        #region Fields

        private readonly List<Filter> _entities;

        /// <summary>
        /// True only while EnableAll or DisableAll is setting Enabled, so EntityOnPropertyChanged
        /// does not raise Edited for each filter.
        /// </summary>
        private bool _propertyChangedHandle;

        #endregion
        #region Events

        public event Action<Filter> Added;
        public event Action<IEnumerable<Filter>> AddedRange;
        public event Action<Filter> Edited;
        public event Action<IEnumerable<Filter>> EditedRange;
        public event Action HierarchyChanged;
        public event Action<Filter> Removed;
        public event Action RemovedAll;

        #endregion
        #region Constructors

        public FilterRepository() => _entities = new List<Filter>();

        #endregion
        #region Methods

        public void Add(Filter entity)
        {
            entity.PropertyChanged += EntityOnPropertyChanged;
            _entities.Add(entity);
            Added?.Invoke(entity);
        }

        public void AddRange(IEnumerable<Filter> entities)
        {
            foreach (var entity in entities) entity.PropertyChanged += EntityOnPropertyChanged;

            _entities.AddRange(entities);
            AddedRange?.Invoke(entities);
        }

        public void DropDownAt(int index)
        {
            // Moves the filter at index to the end, and the ones after it shift up by one: in [A,
            // B, C], index 0 gives [B, C, A].
            var buffer = _entities[index];
            _entities.RemoveAt(index);
            _entities.Add(buffer);

            HierarchyChanged?.Invoke();
        }

        public void DropAt(int index)
        {
            // Swaps with the next filter, so index must be below Count − 1: [A, B, C] at 1 gives
            // [A, C, B].
            var buffer = _entities[index];
            _entities[index] = _entities[index + 1];
            _entities[index + 1] = buffer;

            HierarchyChanged?.Invoke();
        }

        public void DisableAll()
        {
            // The flag is set before the loop and cleared after it, and EditedRange then receives
            // the live list itself.
            _propertyChangedHandle = true;
            _entities.ForEach(x => x.Enabled = false);
            _propertyChangedHandle = false;

            EditedRange?.Invoke(_entities);
        }

        public void Edit(Filter entity)
        {
            Edited?.Invoke(entity);
        }

        public void EditRange(IEnumerable<Filter> entities)
        {
            EditedRange?.Invoke(entities);
        }

        public void EnableAll()
        {
            _propertyChangedHandle = true;
            _entities.ForEach(x => x.Enabled = true);
            _propertyChangedHandle = false;

            EditedRange?.Invoke(_entities);
        }

        /// <summary>
        /// Returns null when no filter matches, as List.Find does for reference types.
        /// </summary>
        public Filter Find(Predicate<Filter> predicate) => _entities.Find(predicate);

        public IEnumerable<Filter> FindAll(Predicate<Filter> predicate) => _entities.FindAll(predicate);

        public IEnumerable<Filter> Get() => _entities;

        public IEnumerable<Filter> GetEnabled() => FindAll(x => x.Enabled);

        /// <summary>
        /// key must hold a boxed int, which is an index into the ordered list; any other type makes
        /// the cast throw.
        /// </summary>
        public Filter GetByKey(object key) => _entities[(int) key];

        public void RiseTopAt(int index)
        {
            // Moves the filter at index to the front: [A, B, C] at 2 gives [C, A, B].
            var buffer = _entities[index];
            _entities.RemoveAt(index);
            _entities.Insert(0, buffer);

            HierarchyChanged?.Invoke();
        }

        public void RiseAt(int index)
        {
            // Swaps with the previous filter, so index must be at least 1: [A, B, C] at 2 gives
            // [A, C, B].
            var buffer = _entities[index];
            _entities[index] = _entities[index - 1];
            _entities[index - 1] = buffer;

            HierarchyChanged?.Invoke();
        }

        public void Remove(Filter entity)
        {
            // A filter that is not in the list is ignored: it is not unsubscribed and no event is
            // raised.
            if (!_entities.Remove(entity)) return;
            entity.PropertyChanged -= EntityOnPropertyChanged;
            Removed?.Invoke(entity);
        }

        public void RemoveAll()
        {
            foreach (var entity in _entities) entity.PropertyChanged -= EntityOnPropertyChanged;

            _entities.Clear();
            RemovedAll?.Invoke();
        }

        private void EntityOnPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (!_propertyChangedHandle)
                Edited?.Invoke((Filter) sender);
        }

        #endregion
    }
}

/*
 * Holds messages to be sent in a list and stamps each added message with its first due time, the
 * current time plus its Period in milliseconds. Events report additions, edits and removals. Edit
 * changes nothing itself; it only raises Edited for an entity the caller has already changed.
 */
using System;
using System.Collections.Generic;
using SyraVik.Workshop.Servers;
using SyraVik.Workshop.Units;
using CommonInfrastructure.Communication.Channels;
using CommonInfrastructure.Pattern.Data.GenericRepository;

namespace SyraVik.Workshop.Repositories
{
    public class SendMessageRepository :
        ICanAddEntity<SendMessage>,
        ICanAddRangeEntities<SendMessage>,
        ICanEditEntity<SendMessage>,
        ICanGetEntities<SendMessage>,
        ICanGetEntity<SendMessage, int>,
        ICanRemoveEntity<SendMessage>,
        ICanRemoveRangeEntities<SendMessage>,
        ICanRemoveAllEntities<SendMessage>
    {
        private readonly List<SendMessage> _entities;

        public event Action<SendMessage> Added;
        public event Action<IEnumerable<SendMessage>> AddedRange;
        public event Action<SendMessage> Edited;
        public event Action<SendMessage> Removed;
        public event Action RemovedAll;

        public SendMessageRepository(Server server) => _entities = new List<SendMessage>();

        public void Add(SendMessage entity)
        {
            // For example, Period 250 added at 12:00:00.000 gives a DateTime of 12:00:00.250.
            entity.DateTime = DateTime.Now.AddMilliseconds(entity.Period);
            _entities.Add(entity);
            Added?.Invoke(entity);
        }

        public void AddRange(IEnumerable<SendMessage> entities)
        {
            // Every entity is stamped before any is stored, each from its own reading of
            // DateTime.Now.
            foreach (var entity in entities)
                entity.DateTime = DateTime.Now.AddMilliseconds(entity.Period);

            _entities.AddRange(entities);
            AddedRange?.Invoke(entities);
        }

        public void Edit(SendMessage entity) => Edited?.Invoke(entity);

        public IEnumerable<SendMessage> Get() => _entities;

        /// <summary>
        /// The key is a list index, not a message id. It shifts when earlier items are removed, and
        /// an index out of range throws ArgumentOutOfRangeException.
        /// </summary>
        public SendMessage GetByKey(int key) => _entities[key];

        public void Remove(SendMessage entity)
        {
            if (!_entities.Remove(entity))
                return;

            Removed?.Invoke(entity);
        }

        public void RemoveAll()
        {
            _entities.Clear();
            RemovedAll?.Invoke();
        }

        public void RemoveRange(IEnumerable<SendMessage> entities)
        {
            // Each entity goes through Remove, so Removed fires once per removed item and entities
            // not in the list are skipped.
            foreach (var entity in entities)
                Remove(entity);
        }
    }
}

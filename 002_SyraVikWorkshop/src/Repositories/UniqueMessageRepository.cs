/*
 * Keeps at most one message per native protocol id in a dictionary keyed by that id. A message
 * whose id is already stored replaces the old one without an event, and Added fires only when a
 * new id appears.
 */
using System;
using System.Collections.Generic;
using SyraVik.Workshop.Units;
using CommonInfrastructure.Pattern.Data.GenericRepository;

namespace SyraVik.Workshop.Repositories
{
    public class UniqueMessageRepository :
        ICanAddEntity<Message>,
        ICanContainsByKey<uint>,
        ICanGetEntity<Message, uint>,
        ICanGetEntities<Message>,
        ICanRemoveAllEntities<Message>
    {
        private Dictionary<uint, Message> _entities;

        #region Events

        public event Action<Message> Added;
        public event Action RemovedAll;

        #endregion

        #region Constructor

        public UniqueMessageRepository() => _entities = new Dictionary<uint, Message>();

        #endregion

        #region Interface implementation

        public void Add(Message entity)
        {
            // A repeated id overwrites the stored message, so the repository always holds the
            // latest message for each id.
            if (_entities.ContainsKey(entity.ProtocolMessage.IdNative))
                _entities[entity.ProtocolMessage.IdNative] = entity;
            else
            {
                _entities.Add(entity.ProtocolMessage.IdNative, entity);
                Added?.Invoke(entity);
            }
        }

        public bool ContainsByKey(uint key) => _entities.ContainsKey(key);

        public Message GetByKey(uint key)
        {
            // A missing key throws ArgumentOutOfRangeException naming the parameter, so callers
            // can check ContainsByKey first.
            if (!_entities.ContainsKey(key))
                throw new ArgumentOutOfRangeException(nameof(key));

            return _entities[key];
        }

        /// <summary>
        /// Values is the dictionary's live collection, so it reflects later adds and clears while
        /// it is held.
        /// </summary>
        public IEnumerable<Message> Get() => _entities.Values;

        public void RemoveAll() => _entities.Clear();

        #endregion
    }
}

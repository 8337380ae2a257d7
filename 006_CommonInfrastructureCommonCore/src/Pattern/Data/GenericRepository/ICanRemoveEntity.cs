using System;
using System.Collections.Generic;

namespace CommonInfrastructure.Pattern.Data.GenericRepository
{
    public interface ICanRemoveEntity<T>
    {
        event Action<T> Removed;

        void Remove(T entity);
    }
}

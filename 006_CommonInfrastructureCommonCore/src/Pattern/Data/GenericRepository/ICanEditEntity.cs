using System;
using System.Collections.Generic;

namespace CommonInfrastructure.Pattern.Data.GenericRepository
{
    public interface ICanEditEntity<T>
    {
        event Action<T> Edited;

        void Edit(T entity);
    }
}

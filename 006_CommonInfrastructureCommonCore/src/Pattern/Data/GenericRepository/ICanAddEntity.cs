using System;
using System.Collections.Generic;

namespace CommonInfrastructure.Pattern.Data.GenericRepository
{
    public interface ICanAddEntity<T>
    {
        event Action<T> Added;

        void Add(T entity);
    }
}

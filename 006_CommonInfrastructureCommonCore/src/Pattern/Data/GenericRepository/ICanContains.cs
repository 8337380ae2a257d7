using System;
using System.Collections.Generic;

namespace CommonInfrastructure.Pattern.Data.GenericRepository
{
    public interface ICanContains<T>
    {
        bool ContainsByKey(T entity);
    }
}

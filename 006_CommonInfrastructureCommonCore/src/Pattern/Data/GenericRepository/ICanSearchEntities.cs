using System;
using System.Collections.Generic;

namespace CommonInfrastructure.Pattern.Data.GenericRepository
{
    public interface ICanSearchEntities<T>
    {
        IEnumerable<T> FindAll(Predicate<T> predicate);
    }
}

using System;
using System.Collections.Generic;

namespace CommonInfrastructure.Pattern.Data.GenericRepository
{
    public interface ICanAddRangeEntities<T>
    {
        event Action<IEnumerable<T>> AddedRange;

        void AddRange(IEnumerable<T> entities);
    }
}

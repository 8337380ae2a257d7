using System;
using System.Collections.Generic;

namespace CommonInfrastructure.Pattern.Data.GenericRepository
{
    public interface ICanRemoveRangeEntities<T>
    {
        void RemoveRange(IEnumerable<T> entities);
    }
}

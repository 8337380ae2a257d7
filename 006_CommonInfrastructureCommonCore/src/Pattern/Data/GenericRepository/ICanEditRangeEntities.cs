using System;
using System.Collections.Generic;

namespace CommonInfrastructure.Pattern.Data.GenericRepository
{
    public interface ICanEditRangeEntities<T>
    {
        event Action<IEnumerable<T>> EditedRange;

        void EditRange(IEnumerable<T> entities);
    }
}

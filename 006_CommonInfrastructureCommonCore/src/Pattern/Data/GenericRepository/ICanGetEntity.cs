using System;
using System.Collections.Generic;

namespace CommonInfrastructure.Pattern.Data.GenericRepository
{
    public interface ICanGetEntity<T, TKey>
    {
        T GetByKey(TKey key);
    }
}

using System;
using System.Collections.Generic;

namespace CommonInfrastructure.Pattern.Data.GenericRepository
{
    public interface ICanContainsByKey<TKey>
    {
        bool ContainsByKey(TKey key);
    }
}

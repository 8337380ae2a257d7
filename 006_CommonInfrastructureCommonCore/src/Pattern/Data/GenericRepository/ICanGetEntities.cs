using System;
using System.Collections.Generic;

namespace CommonInfrastructure.Pattern.Data.GenericRepository
{
    public interface ICanGetEntities<T>
    {
        IEnumerable<T> Get();
    }
}

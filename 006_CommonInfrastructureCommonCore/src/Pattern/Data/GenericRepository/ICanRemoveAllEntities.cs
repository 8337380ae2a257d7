using System;
using System.Collections.Generic;

namespace CommonInfrastructure.Pattern.Data.GenericRepository
{
    public interface ICanRemoveAllEntities<T>
    {
        event Action RemovedAll;

        void RemoveAll();
    }
}

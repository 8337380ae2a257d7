using System;
using System.Collections.Generic;

namespace CommonInfrastructure.Pattern.Data.GenericRepository
{
    public interface ICanSearchEntity<T>
    {
        T Find(Predicate<T> predicate);
    }
}

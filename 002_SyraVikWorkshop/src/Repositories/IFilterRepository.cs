/*
 * Extends the generic Filter repository capabilities with index-based moves (drop, drop down,
 * rise, rise to top). It also adds bulk enable and disable, a query for enabled filters and a
 * HierarchyChanged event.
 */
using System;
using System.Collections.Generic;
using SyraVik.Workshop.Filters;
using CommonInfrastructure.Pattern.Data.GenericRepository;

namespace SyraVik.Workshop.Repositories
{
    public interface IFilterRepository : ICanAddEntity<Filter>, ICanAddRangeEntities<Filter>, ICanEditEntity<Filter>, ICanEditRangeEntities<Filter>, ICanGetEntities<Filter>, ICanRemoveEntity<Filter>, ICanRemoveAllEntities<Filter>, ICanSearchEntity<Filter>, ICanSearchEntities<Filter>
    {
        event Action HierarchyChanged;

        void DropDownAt(int index);

        void DropAt(int index);

        void DisableAll();

        void EnableAll();

        IEnumerable<Filter> GetEnabled();

        void RiseTopAt(int index);

        void RiseAt(int index);
    }
}

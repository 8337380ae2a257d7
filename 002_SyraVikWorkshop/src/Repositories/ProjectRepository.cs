/*
 * Adds lookup by project Id and removal to the generic list repository. Each removed project is
 * disposed, so callers must not use a project after removing it.
 */
using System;
using System.Collections.Generic;
using SyraVik.Workshop.Projects;
using CommonInfrastructure.Pattern.Data.GenericRepository;

namespace SyraVik.Workshop.Repositories
{
    /// <summary>   Репозиторий для хранения проектов. </summary>
    public class ProjectRepository : GenericRepository<Project>,
        ICanGetEntity<Project, Guid>,
        ICanRemoveEntity<Project>,
        ICanRemoveAllEntities<Project>
    {
        #region Events

        public event Action<Project> Removed;
        public event Action RemovedAll;

        #endregion

        #region Interface implementations

        /// <inheritdoc cref="ICanGetEntity{TEntity,TKey}.GetByKey"/>
        public Project GetByKey(Guid key) => Find(x => x.Id == key);

        /// <inheritdoc cref="ICanRemoveEntity{TEntity}.Remove"/>
        public void Remove(Project entity)
        {
            // A project that is not in the list makes Remove return false, and then it is neither
            // disposed nor reported.
            if (!Entities.Remove(entity))
                return;

            entity.Dispose();
            Removed?.Invoke(entity);
        }

        /// <inheritdoc cref="ICanRemoveAllEntities{TEntity}.RemoveAll"/>
        public void RemoveAll()
        {
            // Every project is disposed before the list is cleared, and only RemovedAll fires, not
            // Removed for each project.
            foreach (var entity in Entities)
                entity.Dispose();

            Entities.Clear();
            RemovedAll?.Invoke();
        }

        #endregion
    }
}

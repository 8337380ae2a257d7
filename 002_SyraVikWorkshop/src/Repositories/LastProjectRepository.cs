/*
 * Keeps up to ten recent project file paths in the persisted application settings, newest first,
 * and remembers the folder of the last path added. Adding a path already in the list keeps its
 * place, but the settings are saved and Added is raised anyway.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using CommonInfrastructure.Pattern.Data.GenericRepository;

namespace SyraVik.Workshop.Repositories
{
    using Settings = SyraVik.Workshop.Properties.Settings;

    public class LastProjectRepository : ICanAddEntity<string>, ICanContains<string>, ICanGetEntities<string>
    {
        public event Action<string> Added;

        public LastProjectRepository()
        {
            // When the setting is null, an empty collection is created so that ContainsByKey,
            // Insert and Get work from the first call.
            if (Settings.Default.LastProjects == null)
                Settings.Default.LastProjects = new System.Collections.Specialized.StringCollection();
        }

        public void Add(string entity)
        {
            // The folder is updated on every add, whether or not the path is new to the list.
            Settings.Default.ProjectPath = new FileInfo(entity).DirectoryName;

            if (!ContainsByKey(entity))
            {
                // With ten entries, index 9 (the oldest) is removed, then the path is put first; the
                // list never grows past ten.
                if (Settings.Default.LastProjects.Count == 10)
                    Settings.Default.LastProjects.RemoveAt(9);

                Settings.Default.LastProjects.Insert(0, entity);
            }

            Settings.Default.Save();

            Added?.Invoke(entity);
        }

        public bool ContainsByKey(string entity) => Settings.Default.LastProjects.Contains(entity);

        public IEnumerable<string> Get() => Settings.Default.LastProjects.Cast<string>();
    }
}

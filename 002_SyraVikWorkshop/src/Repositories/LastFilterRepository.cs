/*
 * Keeps up to ten recent filter file paths, newest first, in the persisted application settings,
 * and records the folder of the last added path. Adding a path that is already listed leaves the
 * order unchanged, yet still saves the settings and raises Added.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using CommonInfrastructure.Pattern.Data.GenericRepository;

namespace SyraVik.Workshop.Repositories
{
    using Settings = SyraVik.Workshop.Properties.Settings;

    public class LastFilterRepository : ICanAddEntity<string>, ICanContains<string>, ICanGetEntities<string>
    {
        public event Action<string> Added;

        public LastFilterRepository()
        {
            // The setting can be null. An empty collection is put in its place so that Contains,
            // Insert and Cast never meet null.
            if (Settings.Default.LastFilters == null)
                Settings.Default.LastFilters = new System.Collections.Specialized.StringCollection();
        }

        public void Add(string entity)
        {
            // The folder is stored even when the path is already listed. It is derived with
            // FileInfo, which throws on an invalid path before the list is changed.
            Settings.Default.FilterPath = new FileInfo(entity).DirectoryName;

            if (!ContainsByKey(entity))
            {
                // At the cap of ten, the tenth (oldest) entry is dropped before the new path is put
                // first, so the count never exceeds ten.
                if (Settings.Default.LastFilters.Count == 10)
                    Settings.Default.LastFilters.RemoveAt(9);

                Settings.Default.LastFilters.Insert(0, entity);
            }

            Settings.Default.Save();

            Added?.Invoke(entity);
        }

        public bool ContainsByKey(string entity) => Settings.Default.LastFilters.Contains(entity);

        public IEnumerable<string> Get() => Settings.Default.LastFilters.Cast<string>();
    }
}

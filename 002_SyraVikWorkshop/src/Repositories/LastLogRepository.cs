/*
 * Keeps the ten most recent log file paths, newest first, in the persisted application settings,
 * together with the folder of the last path added. A repeated path does not move to the top, but
 * the settings are still saved and Added still fires.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using CommonInfrastructure.Pattern.Data.GenericRepository;

namespace SyraVik.Workshop.Repositories
{
    using Settings = SyraVik.Workshop.Properties.Settings;

    public class LastLogRepository : ICanAddEntity<string>, ICanContains<string>, ICanGetEntities<string>
    {
        public event Action<string> Added;

        public LastLogRepository()
        {
            // A null setting is replaced with an empty collection, so the later calls on LastLogs
            // can rely on it existing.
            if (Settings.Default.LastLogs == null)
                Settings.Default.LastLogs = new System.Collections.Specialized.StringCollection();
        }

        public void Add(string entity)
        {
            // DirectoryName comes from FileInfo, so a path it rejects throws here, before the list
            // or the settings are saved.
            Settings.Default.LogPath = new FileInfo(entity).DirectoryName;


            if (!Settings.Default.LastLogs.Contains(entity))
            {
                // At ten entries, index 9 (the oldest) is removed before the new path is put first, so
                // the list stays at ten.
                if (Settings.Default.LastLogs.Count == 10)
                    Settings.Default.LastLogs.RemoveAt(9);

                Settings.Default.LastLogs.Insert(0, entity);
            }

            Settings.Default.Save();

            Added?.Invoke(entity);
        }

        public bool ContainsByKey(string entity) => Settings.Default.LastLogs.Contains(entity);

        public IEnumerable<string> Get() => Settings.Default.LastLogs.Cast<string>();
    }
}

/*
 * Bundles the three recent-file lists, for filters, logs and projects. Each list is created once
 * here and kept in the application settings by its own repository.
 */
using SyraVik.Workshop.Repositories;

namespace SyraVik.Workshop.Managers
{
    /// <summary>   Менеджер для последних фалов . </summary>
    public class LastFileManager
    {
        public LastFilterRepository FilterRepository { get; }
        public LastLogRepository LogRepository { get; }
        public LastProjectRepository ProjectRepository { get; }

        public LastFileManager()
        {
            FilterRepository = new LastFilterRepository();
            LogRepository = new LastLogRepository();
            ProjectRepository = new LastProjectRepository();
        }
    }
}

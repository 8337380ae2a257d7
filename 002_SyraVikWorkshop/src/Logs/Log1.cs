/*
 * Keeps a list of long indexes tied to a project. The constructor creates the list empty, and
 * FillIndexList clears it.
 */
using SyraVik.Workshop.Converters;
using SyraVik.Workshop.Filters;
using SyraVik.Workshop.Managers;
using SyraVik.Workshop.Projects;
using CommonInfrastructure.Common.Progresses;
using System.Collections.Generic;

namespace SyraVik.Workshop.Logs
{
    public class Log1
    {
        private readonly Project _project;
        
        public List<long> IndexList { get; private set; }

        public Log1(Project project)
        {
            _project = project;
            Initialize();
        }

        private void Initialize()
        {
            IndexList = new List<long>();
        }

        public void FillIndexList()
        {
            IndexList.Clear();
        }
    }
}

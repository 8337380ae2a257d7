/*
 * Creates, loads and saves the filters of one project, keeping them in a FilterRepository. New
 * filters are built from a filter type and get the project through their constructors. Filters
 * read from an XML file get the project assigned afterwards, then are appended to the repository
 * or replace its contents. Saving writes either a given list or every stored filter through the
 * same XML manager.
 */
using SyraVik.Workshop.Filters;
using SyraVik.Workshop.Repositories;
using System.Collections.Generic;
using System.Linq;
using CommonInfrastructure.IO.Xml;

namespace SyraVik.Workshop.Managers
{
    public class FilterManager
    {
        private readonly Projects.Project _project;
        private readonly XmlManager<Filter> _xmlManager;
        public FilterRepository Repository { get; }

        public FilterManager(Projects.Project project)
        {
            _project = project;
            _xmlManager = new XmlManager<Filter>();
            Repository = new FilterRepository();
        }

        /// <summary>   Создать фильтр. </summary>
        /// <param name="type"> Тип создаваемого фильтра. </param>
        public void CreateFilter(EFilterType type)
        {
            // A type without a case here adds no filter and raises no error.
            switch (type)
            {
                case EFilterType.General:
                    Repository.Add(new GeneralFilter(_project));
                    break;

                case EFilterType.System:
                    Repository.Add(new SystemFilter(_project));
                    break;

                case EFilterType.Application:
                    Repository.Add(new ApplicationFilter(_project));
                    break;

                case EFilterType.Boot:
                    Repository.Add(new BootFilter(_project));
                    break;

                case EFilterType.Motor:
                    Repository.Add(new MotorFilter(_project));
                    break;

                case EFilterType.Object:
                    Repository.Add(new ObjectFilter(_project));
                    break;

                case EFilterType.Info:
                    Repository.Add(new InfoFilter(_project));
                    break;

                case EFilterType.File:
                    Repository.Add(new FileFilter(_project));
                    break;
            }
        }

        /// <summary>
        /// Adds the filters of the file, or replaces the current ones with them.
        /// </summary>
        public void Load(string path, bool replace = false)
        {
            // The file is read in full before the repository is touched, so if loading throws, the
            // current filters stay as they were even when replace is true.
            var filters = _xmlManager.LoadRange(path).ToList();
            // Each loaded filter is tied to this manager's project before it enters the
            // repository, just as CreateFilter passes the project to each new filter.
            filters.ForEach(x => x.Project = _project);

            // Clearing happens only after a successful load. For example, with two stored filters
            // and a file of three, replace gives three filters and no replace gives five.
            if (replace) Repository.RemoveAll();
            Repository.AddRange(filters);
        }

        /// <summary>
        /// Without a list every filter is saved.
        /// </summary>
        public void Save(string path, IEnumerable<Filter> filters = null) => _xmlManager.SaveRange(path, filters ?? Repository.Get());
    }
}

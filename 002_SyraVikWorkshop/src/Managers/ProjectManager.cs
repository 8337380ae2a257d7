/*
 * Loads and saves a Project as XML at a given path through an XmlManager, and holds a
 * ProjectRepository that Load and Save leave untouched.
 */
using SyraVik.Workshop.Projects;
using SyraVik.Workshop.Repositories;
using CommonInfrastructure.IO.Xml;

namespace SyraVik.Workshop.Managers
{
    public class ProjectManager
    {
        private readonly XmlManager<Project> _xmlManager;
        
        public ProjectRepository Repository { get; }

        public ProjectManager()
        {
            _xmlManager = new XmlManager<Project>();
            Repository = new ProjectRepository();
        }

        public Project Load(string path)
        {
            return _xmlManager.Load(path);
        }

        public void Save(string path, Project project)
        {
            _xmlManager.Save(path, project);
        }
    }
}

/*
 * Keeps the messages to be sent in a repository bound to the project's server, and moves them to
 * and from XML files.
 */
using SyraVik.Workshop.Analyzers;
using SyraVik.Workshop.Projects;
using SyraVik.Workshop.Repositories;
using SyraVik.Workshop.Units;
using CommonInfrastructure.IO.Xml;
using System.Collections.Generic;

namespace SyraVik.Workshop.Managers
{
    public class SendMessageManager
    {
        private readonly Project _project;
        private readonly XmlManager<SendMessage> _xmlManager;
        
        public SendMessageRepository Repository { get; }

        public SendMessageManager(Project project)
        {
            _project = project;
            _xmlManager = new XmlManager<SendMessage>();
            Repository = new SendMessageRepository(_project.Server);
        }

        /// <summary>
        /// Adds the loaded messages to the repository, or replaces its messages with them.
        /// </summary>
        public IEnumerable<SendMessage> Load(string path, bool replace)
        {
            var messages = _xmlManager.LoadRange(path);

            // Without replace, the existing messages stay and the loaded ones are added as well.
            // Nothing here checks for duplicates.
            if (replace) Repository.RemoveAll();
            Repository.AddRange(messages);

            return messages;
        }

        /// <summary>
        /// Without a list every message is saved.
        /// </summary>
        public void Save(string path, IEnumerable<SendMessage> messages = null)
        {
            // Only null falls back to the repository, so an empty list saves no messages.
            _xmlManager.SaveRange(path, messages ?? Repository.Get());
        }
    }
}

/*
 * Holds a repository of CanInterface entries, either empty or seeded from a given sequence,
 * alongside an XML manager for CanInterface objects that each constructor creates.
 */
using System.Collections.Generic;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Repositories;
using CommonInfrastructure.Communication.Channels;
using CommonInfrastructure.IO.Xml;

namespace SyraVik.Workshop.Managers
{
    public class CanInterfaceManager
    {
        private readonly XmlManager<CanInterface> _xmlManager;
        public CanInterfaceRepository Repository { get; }

        public CanInterfaceManager()
        {
            _xmlManager = new XmlManager<CanInterface>();
            Repository = new CanInterfaceRepository();
        }

        /// <summary>
        /// Seeds the repository with the given interfaces instead of starting it empty.
        /// </summary>
        public CanInterfaceManager(IEnumerable<CanInterface> interfaces)
        {
            _xmlManager = new XmlManager<CanInterface>();
            Repository = new CanInterfaceRepository(interfaces);
        }
    }
}

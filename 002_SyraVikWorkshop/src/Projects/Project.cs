/*
 * Holds one workspace's settings together with the managers that work on it, each built with a
 * reference back to the project so they can reach one another and the settings. Assigning Settings
 * rebuilds the CAN interface list from the new settings and then raises PropertyChanged, which the
 * server uses to rebuild its listener on the new port. Disposing releases the server and the file
 * manager.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using SyraVik.Workshop.Analyzers;
using SyraVik.Workshop.Annotations;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Converters;
using SyraVik.Workshop.Filters;
using SyraVik.Workshop.Logs;
using SyraVik.Workshop.Managers;
using SyraVik.Workshop.Servers;
using SyraVik.Workshop.Settings;
using CommonInfrastructure.Common.Helpers;
using CommonInfrastructure.Common.Progresses;
using CommonInfrastructure.IO;
using CommonInfrastructure.Pattern.Data.GenericRepository;

namespace SyraVik.Workshop.Projects
{
    [Serializable]
    public class Project : IDisposable, INotifyPropertyChanged
    {
        #region Fields

        private ProjectSettings _settings;

        #endregion
        #region Properties

        public Guid Id { get; }
        public string Name { get; set; }
        public string Path { get; set; }

        public CanInterfaceManager CanInterfaceManager { get; }
        public DateTimeAnalyzer DateTimeAnalyzer { get; }
        public FileManager FileManager { get; }
        public Managers.FilterManager FilterManager { get; }
        public LogTest LogTest { get; }
        public Log Log { get; }
        public MessageConverter MessageConverter { get; }
        public Managers.MessageManager MessageManager { get; }
        public SendMessageManager SendMessageManager { get; }
        public Server Server { get; }
        public PercentProgress Progress { get; }

        public ProjectSettings Settings
        {
            // Reading before any assignment returns ApplicationSettings.DefaultProjectSettings,
            // and stores it so later reads return that same object.
            get => _settings ?? (_settings = ApplicationSettings.DefaultProjectSettings);
            set
            {
                // When value compares equal to the current settings, nothing is rebuilt and no
                // event is raised.
                if (_settings == value)
                    return;

                _settings = value;

                #region Workaround InterfaceManager

                // The repository is emptied and refilled rather than edited in place: RemoveAll
                // raises RemovedAll once, and each Add raises Added for a new CanInterface that
                // wraps one settings entity and is tied to this project.
                CanInterfaceManager.Repository.RemoveAll();

                foreach (var entity in _settings.CanInterfaces)
                    CanInterfaceManager.Repository.Add(new CanInterface(entity, this));

                #endregion

                // Raised only after the interfaces are rebuilt, with the name "Settings", so a
                // handler that reads the project already sees the new interfaces.
                OnPropertyChanged();
            }
        }

        #endregion
        #region Events

        public event PropertyChangedEventHandler PropertyChanged;

        #endregion
        #region Constructors

        /// <summary>
        /// Server is built first, and its initialization reads Settings.Port, so the default
        /// settings are loaded at that point if none were assigned. CanInterfaceManager must exist
        /// before any assignment to Settings, because the setter uses it.
        /// </summary>
        public Project()
        {
            Id = Guid.NewGuid();
            Progress = new PercentProgress();

            Server = new Server(this);
            CanInterfaceManager = new CanInterfaceManager();
            FileManager = new FileManager(this);
            FilterManager = new Managers.FilterManager(this);
            MessageConverter = new MessageConverter(this);
            DateTimeAnalyzer = new DateTimeAnalyzer(this);
            MessageManager = new MessageManager(this);
            SendMessageManager = new SendMessageManager(this);
            LogTest = new LogTest(this);
        }

        public Project(string name) : this() => Name = name;

        #endregion
        #region Methods

        /// <summary>
        /// Only the server and the file manager are disposed here.
        /// </summary>
        public void Dispose()
        {
            Server?.Dispose();
            FileManager?.Dispose();
        }

        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        #endregion
    }
}

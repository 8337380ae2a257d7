/*
 * Keeps the application settings as a static instance that is loaded lazily and serialized to a
 * hidden Settings.xml in the application base directory. The Settings getter loads on first use,
 * and Load first writes defaults when the file is missing. Each instance that is created, loaded
 * or assigned gets NeedToSave subscribed, so every property change rewrites the whole file. The
 * setter also saves at once and raises SettingsChanged.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Xml.Serialization;

namespace SyraVik.Workshop.Settings
{
    public static class Manager
    {
        #region STRINGS

        private const string FileName = "Settings.xml";

        #endregion

        #region VARIABLES

        private static string _path;
        private static Settings _settings;
        private static XmlSerializer _formatter;

        #endregion

        #region PROPERTIES

        public static Settings Settings
        {
            get
            {
                if (_settings != null)
                    return _settings;
                Load();
                return _settings;
            }
            set
            {
                // Assigning null fails in InitEvents before anything is saved.
                _settings = value;
                InitEvents();
                Save();
                SettingsChanged?.Invoke();
            }
        }

        public static string Path => _path;

        #endregion

        #region EVENTS

        public static event Action SettingsChanged;

        #endregion

        #region METHODS

        #region PUBLIC

        static Manager()
        {
            _path = AppDomain.CurrentDomain.BaseDirectory + $"\\{FileName}";
            _formatter = new XmlSerializer(typeof(Settings));
        }

        public static void Create()
        {
            _settings = new Settings();
            InitEvents();
            Save();
        }

        public static void Load()
        {
            // A missing file is first written with defaults, then read back like any other file.
            if (!File.Exists(_path))
                Create();
            using (var fileStream = new FileStream(_path, FileMode.Open))
                _settings = (Settings) _formatter.Deserialize(fileStream);
            // Subscribes the newly deserialized instance so that its changes are saved.
            InitEvents();
        }

        public static void Save()
        {
            // The file is stored hidden, and a hidden file cannot be opened with FileMode.Create,
            // so its attributes are reset before writing.
            // Goes through the property, so if nothing is loaded yet this loads or creates the
            // file first.
            var settings = Settings;
            if (File.Exists(_path))
                File.SetAttributes(_path, FileAttributes.Normal);
            // FileMode.Create truncates an existing file, so the whole settings object is written
            // out each time.
            using (var fileStream = new FileStream(_path, FileMode.Create, FileAccess.ReadWrite))
            {
                _formatter.Serialize(fileStream, settings);
            }

            File.SetAttributes(_path, FileAttributes.Hidden);
        }

        #endregion

        #region PRIVATE

        private static void InitEvents()
        {
            _settings.PropertyChanged += NeedToSave;
        }

        private static void NeedToSave(object sender, PropertyChangedEventArgs e)
        {
            Save();
        }

        #endregion

        #endregion
    }
}

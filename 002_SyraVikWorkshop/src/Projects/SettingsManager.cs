/*
 * Loads the application settings lazily from an XML file in the application's base directory and
 * keeps that file in step with them. The first read loads the file, or writes and hides a fresh
 * default when the file is missing or fails to load. From then on, every property change of the
 * loaded object saves the whole object again. Assigning a new object saves it and raises
 * SettingsChanged.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using SyraVik.Workshop.Settings;
using CommonInfrastructure.IO.Xml;

namespace SyraVik.Workshop.Projects
{
    public static class SettingsManager
    {
        #region Constants

        /// <summary>
        /// Settings/Manager keeps its own settings in Settings.xml beside it, so these have their
        /// own file.
        /// </summary>
        private const string FileName = "ApplicationSettings.xml";

        #endregion
        #region Fields

        /// <summary>
        /// Set once in the static constructor to the base directory, a backslash and FileName.
        /// </summary>
        private static readonly string Path;

        private static ApplicationSettings _settings;

        #endregion
        #region Accessors

        private static readonly XmlManager<ApplicationSettings> XmlManager;

        #endregion
        #region Events

        public static event Action SettingsChanged;

        #endregion
        #region Properties

        public static ApplicationSettings Settings
        {
            get
            {
                if (_settings == null)
                {
                    if (File.Exists(Path))
                    {
                        try
                        {
                            _settings = XmlManager.Load(Path);
                        }
                        catch (InvalidOperationException)
                        {
                            // Only an InvalidOperationException from loading leads to recreation:
                            // the user is told the settings were not recognised, the file is
                            // deleted, and a fresh default is written and hidden. Any other
                            // exception reaches the caller of the getter.
                            MessageBox.Show("Настройки были не распознаны, будут пересозданы");

                            File.Delete(Path);

                            _settings = new ApplicationSettings();
                            XmlManager.Save(Path, _settings);
                            File.SetAttributes(Path, FileAttributes.Hidden);
                        }
                    }
                    else
                    {
                        _settings = new ApplicationSettings();
                        XmlManager.Save(Path, _settings);
                        File.SetAttributes(Path, FileAttributes.Hidden);
                    }

                    // Subscribed on first load, so later changes to this object are saved through
                    // SettingsOnPropertyChanged. The lazy load does not raise SettingsChanged.
                    _settings.PropertyChanged += SettingsOnPropertyChanged;
                }

                return _settings;
            }

            set
            {
                // Assigning the current object again does nothing: there is no save and no event.
                if (value == _settings)
                    return;

                _settings = value;
                _settings.PropertyChanged += SettingsOnPropertyChanged;
                XmlManager.Save(Path, _settings);

                SettingsChanged?.Invoke();
            }
        }

        #endregion
        #region  Constructors

        static SettingsManager()
        {
            Path = AppDomain.CurrentDomain.BaseDirectory + "\\" + FileName;
            XmlManager = new XmlManager<ApplicationSettings>();
        }

        #endregion
        #region Methods

        /// <summary>
        /// Saves _settings, not the sender, so it writes whichever object is current when the
        /// change arrives.
        /// </summary>
        private static void SettingsOnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            XmlManager.Save(Path, _settings);
        }

        #endregion
    }
}

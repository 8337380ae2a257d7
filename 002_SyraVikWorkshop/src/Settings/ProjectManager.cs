/*
 * Loads and saves project settings as XML at a path the caller chooses, using one shared
 * XmlSerializer built in the static constructor.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace SyraVik.Workshop.Settings
{
    public static class ProjectManager
    {
        #region VARIABLES

        private static XmlSerializer _formatter;

        #endregion

        #region METHODS

        #region PUBLIC

        static ProjectManager()
        {
            _formatter = new XmlSerializer(typeof(ProjectSettings));
        }

        public static ProjectSettings Load(string path)
        {
            // The file must exist. A missing file or invalid XML throws to the caller, since
            // nothing is caught here.
            using (var fileStream = new FileStream(path, FileMode.Open))
                return (ProjectSettings) _formatter.Deserialize(fileStream);
        }

        public static void Save(string path, ProjectSettings settings)
        {
            using (var buffer = new MemoryStream())
            {
                // Serialization errors are shown to the user and passed on to the caller; the
                // project is serialized to memory first, so the file is left untouched then.
                try
                {
                    _formatter.Serialize(buffer, settings);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + "\n" + ex.StackTrace);
                    throw;
                }

                // FileMode.Create replaces any existing content of the file with the buffered XML.
                using (var fileStream = new FileStream(path, FileMode.Create, FileAccess.ReadWrite))
                    buffer.WriteTo(fileStream);
            }
        }

        #endregion

        #endregion
    }
}

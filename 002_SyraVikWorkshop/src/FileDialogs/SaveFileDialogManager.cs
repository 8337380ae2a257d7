/*
 * Keeps one preconfigured SaveFileDialog per key, all built in the static constructor. Open shows
 * the dialog for a key and returns a flag with the chosen path. For three keys it restores and
 * then saves the last used folder in the application settings.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using SyraVik.Workshop.Properties;

namespace SyraVik.Workshop.FileDialogs
{
    public static class SaveFileDialogManager
    {
        /// <summary>
        /// The keys are resource extension strings plus one description string, and they must be
        /// distinct, because a duplicate Add throws in the static constructor and the type then
        /// fails to initialise.
        /// </summary>
        public static Dictionary<string, SaveFileDialog> SaveFileDialogs { get; }

        static SaveFileDialogManager()
        {
            SaveFileDialogs = new Dictionary<string, SaveFileDialog>();
            Initialize();
        }

        private static void Initialize()
        {
            SaveFileDialogs.Add(Resources.ExtensionProject, new SaveFileDialog()
            {
                DefaultExt = Resources.ExtensionProject,
                Filter = $"Файл проекта(*.{Resources.ExtensionProject})|*.{Resources.ExtensionProject}",
                Title = "Сохранить файл проекта",
                CheckPathExists = true
            });

            SaveFileDialogs.Add(Resources.ExtensionCan, new SaveFileDialog()
            {
                DefaultExt = Resources.ExtensionCan,
                Filter = $"Файл лога(*.{Resources.ExtensionCan})|*.{Resources.ExtensionCan}",
                Title = "Сохранить файл лога",
                CheckPathExists = true
            });

            // This key offers three formats and defaults to the CAN extension. Its key differs
            // from the three that the directory helpers check, so its folder is neither restored
            // nor saved.
            SaveFileDialogs.Add(Resources.ExtensionsLog, new SaveFileDialog()
            {
                DefaultExt = Resources.ExtensionCan,
                Filter = $"Файл CAN(*.{Resources.ExtensionCan})|*.{Resources.ExtensionCan}|Файл OpenXml-Excel(*.{Resources.ExtensionXlsx})|*.{Resources.ExtensionXlsx}|Файл Csv(*.{Resources.ExtensionCsv})|*.{Resources.ExtensionCsv}",
                Title = "Сохранить файл лога",
                CheckPathExists = true
            });

            SaveFileDialogs.Add(Resources.ExtensionFilter, new SaveFileDialog()
            {
                DefaultExt = Resources.ExtensionFilter,
                Filter = $"Файл фильтра(*.{Resources.ExtensionFilter})|*.{Resources.ExtensionFilter}",
                Title = "Сохранить файл фильтра (фильтров)",
                CheckPathExists = true
            });

            // SendMessagesDataGridView asks for its dialog by this description.
            SaveFileDialogs.Add("Данные отправляемых сообщений (*.syravik_send_messages)", new SaveFileDialog()
            {
                DefaultExt = "syravik_send_messages",
                Filter = "Данные отправляемых сообщений (*.syravik_send_messages)|*.syravik_send_messages",
                Title = "Сохранить отправляемые сообщения",
                CheckPathExists = true
            });
        }

        public static Tuple<bool, string> Open(string extension)
        {
            // An unknown key fails before any dialog is shown.
            if(!SaveFileDialogs.ContainsKey(extension))
                throw new ArgumentOutOfRangeException(nameof(extension), extension, "В словаре не найденно такое расширение");

            using (var dialog = SaveFileDialogs[extension])
            {
                // Keys without a stored folder get null here.
                dialog.InitialDirectory = GetInitialDirectory(extension);

                // Cancel or any result other than OK returns (false, null) and leaves the settings
                // unchanged.
                var result = dialog.ShowDialog() == DialogResult.OK;
                if (!result)
                    return new Tuple<bool, string>(false, null);

                // The folder is remembered only after a confirmed choice.
                SetInitialDirectory(extension, dialog.FileName);
                return new Tuple<bool, string>(true, dialog.FileName);
            }
        }

        private static string GetInitialDirectory(string extension)
        {
            if (extension == Resources.ExtensionFilter)
                return Properties.Settings.Default.FilterPath;

            if (extension == Resources.ExtensionProject)
                return Properties.Settings.Default.ProjectPath;

            if (extension == Resources.ExtensionCan)
                return Properties.Settings.Default.LogPath;

            return null;
        }

        private static void SetInitialDirectory(string extension, string path)
        {
            // This takes the folder of the chosen path, so C:\Data\a.ext gives C:\Data.
            var dir = new FileInfo(path).DirectoryName;
            if(extension == Resources.ExtensionFilter)
                Properties.Settings.Default.FilterPath = dir;

            if (extension == Resources.ExtensionProject)
                Properties.Settings.Default.ProjectPath = dir;

            if (extension == Resources.ExtensionCan)
                Properties.Settings.Default.LogPath = dir;

            // Save persists the settings on every confirmed Open, even when no branch above
            // matched.
            Properties.Settings.Default.Save();
        }
    }
}

/*
 * Keeps one preconfigured WinForms OpenFileDialog per file kind in a static dictionary and shows
 * it on request. For three of the kinds it also remembers the folder of the last chosen file. The
 * static constructor builds the dictionary through Initialize before any member is used. Open
 * looks a dialog up by key, seeds its starting folder from user settings through
 * GetInitialDirectory, shows it, and on OK writes the chosen file's folder back through
 * SetInitialDirectory. The three small classes above carry a processing choice (all of a file, an
 * index range or a time range), told apart by their Method value.
 */
using SyraVik.Workshop.Enums;
using SyraVik.Workshop.Properties;
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms; 
using SyraVik.Workshop.BufferManagement;
using CommonInfrastructure.Common.Core.Units;

namespace SyraVik.Workshop.FileDialogs
{
    /// <summary>
    /// Processing choice with no range; callers tell it apart from the ranged kinds by Method
    /// alone.
    /// </summary>
    public class AllFileProcessingMethod : IFileProcessing
    {
        public EFileProcessingMethod Method => EFileProcessingMethod.All;
    }

    public class IndexRangeFileProcessingMethod : IFileProcessing
    {
        public EFileProcessingMethod Method => EFileProcessingMethod.Index;
        /// <summary>
        /// Index range given at construction; it has no setter, so it stays fixed afterwards.
        /// </summary>
        public IntRange Range { get; }

        public IndexRangeFileProcessingMethod(IntRange range) => Range = range;
    }

    public class TimeRangeFileProcessingMethod : IFileProcessing
    {
        public EFileProcessingMethod Method => EFileProcessingMethod.Time;
        /// <summary>
        /// Time window given at construction; read-only afterwards.
        /// </summary>
        public Range<DateTime> Range { get; }

        public TimeRangeFileProcessingMethod(Range<DateTime> range) => Range = range;
    }


    /// <summary>
    /// Класс предоставляет возможность выбора и открытия файла даилогом CommonDialog
    /// </summary>
    public static class OpenFileDialogManager
    {
        /// <summary>
        /// Словарь хранит расширение фала для ключа и его экземпляр OpenFileDialog для значения
        /// </summary>
        public static Dictionary<string, OpenFileDialog> OpenFileDialogs { get; }

        static OpenFileDialogManager()
        {
            // The dictionary must exist before Initialize fills it, so these two steps keep this
            // order.
            OpenFileDialogs = new Dictionary<string, OpenFileDialog>();
            Initialize();
        }

        public static Tuple<bool, string> Open(string extension)
        {
            // Keys are the exact strings added in Initialize; a key that was never added raises
            // ArgumentOutOfRangeException here rather than the indexer's KeyNotFoundException.
            if (!OpenFileDialogs.ContainsKey(extension))
                throw new ArgumentOutOfRangeException(nameof(extension), extension,
                    "В словаре не найденно такое расширение");
            
            using (var openFileDialog = OpenFileDialogs[extension])
            {
                // For keys that GetInitialDirectory does not map, it yields null, so the dialog
                // gets no starting folder from the settings.
                openFileDialog.InitialDirectory = GetInitialDirectory(extension);
                // Any result other than OK, such as Cancel, returns false with a null path and
                // saves no settings.
                if (openFileDialog.ShowDialog() != DialogResult.OK)
                    return new Tuple<bool, string>(false, null);
                // The folder is remembered only after a successful pick, before the path is
                // returned.
                SetInitialDirectory(extension, openFileDialog.FileName);
                return new Tuple<bool, string>(true, openFileDialog.FileName);
            }
        }

        private static void Initialize()
        {
            // Словарь с экземплярами OpenFileDialog в зависимости от типа файла
            OpenFileDialogs.Add(Resources.ExtensionProject, new OpenFileDialog
            {
                // Расширение по умолчанию
                DefaultExt = Resources.ExtensionProject,
                // Фильтра в формате файл(расширение)| фильтр| файл(расширение)| фильтр
                Filter = $"Файл проекта(*.{Resources.ExtensionProject})|*.{Resources.ExtensionProject}",
                // Заголовок окна 
                Title = "Открыть файл проекта",
                CheckFileExists = true,
                CheckPathExists = true,
                Multiselect = false
            });

            // Each Add throws on a duplicate key, so the resource extensions for project, log and
            // filter files must all differ. Because Initialize runs from the static constructor,
            // such a failure would leave the whole class unusable.
            OpenFileDialogs.Add(Resources.ExtensionCan, new OpenFileDialog
            {
                DefaultExt = Resources.ExtensionCan,
                Filter = $"Файл лога(*.{Resources.ExtensionCan})|*.{Resources.ExtensionCan}",
                Title = "Открыть файл лога",
                CheckFileExists = true,
                CheckPathExists = true,
                Multiselect = false
            });

            OpenFileDialogs.Add(Resources.ExtensionFilter, new OpenFileDialog
            {
                DefaultExt = Resources.ExtensionFilter,
                Filter = $"Файл фильтра(*.{Resources.ExtensionFilter})|*.{Resources.ExtensionFilter}",
                Title = "Открыть файл фильтра (фильров)",
                CheckFileExists = true,
                CheckPathExists = true,
                Multiselect = false
            });

            // SendMessagesDataGridView asks for its dialog by this description.
            OpenFileDialogs.Add("Данные отправляемых сообщений (*.syravik_send_messages)", new OpenFileDialog
            {
                DefaultExt = "syravik_send_messages",
                Filter = "Данные отправляемых сообщений (*.syravik_send_messages)|*.syravik_send_messages",
                Title = "Открыть отправляемые сообщения",
                CheckFileExists = true,
                CheckPathExists = true,
                Multiselect = false
            });
        }
        /// <summary>
        /// Maps a key to the saved folder setting for filter, project or log files and returns null
        /// for every other key, including the send-messages description.
        /// </summary>
        private static string GetInitialDirectory(string extension)
        {
            if (extension == Resources.ExtensionFilter)
                return Properties.Settings.Default.FilterPath;
            if (extension == Resources.ExtensionProject)
                return Properties.Settings.Default.ProjectPath;
            if(extension == Resources.ExtensionCan)
                return Properties.Settings.Default.LogPath;
            return null;
        }
        private static void SetInitialDirectory(string extension, string path)
        {
            // Only the folder part of the chosen path is kept, never the file name.
            var directoryName = new FileInfo(path).DirectoryName;
            if (extension == Resources.ExtensionFilter)
                Properties.Settings.Default.FilterPath = directoryName;
            if (extension == Resources.ExtensionProject)
                Properties.Settings.Default.ProjectPath = directoryName;
            if (extension == Resources.ExtensionCan)
                Properties.Settings.Default.LogPath = directoryName;
            // Settings are saved on every successful pick, even for keys that changed none of the
            // three folders.
            Properties.Settings.Default.Save();
        }
    }
}

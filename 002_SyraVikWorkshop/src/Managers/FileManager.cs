using System;
using System.Collections.Generic;
using System.IO;
using ClosedXML.Excel;
using SyraVik.Workshop.BufferManagement;
using SyraVik.Workshop.Enums;
using SyraVik.Workshop.FileDialogs;
using SyraVik.Workshop.Projects;
using SyraVik.Workshop.Properties;
using SyraVik.Workshop.Repositories;
using SyraVik.Workshop.Settings;
using SyraVik.Workshop.Windows;
using CommonInfrastructure.Common.Core.Units;
using CommonInfrastructure.Common.Progresses;
using System.Linq;

namespace SyraVik.Workshop.Managers
{
    /// <summary>   Менеджер фалов лога. </summary>
    public class FileManager : IDisposable
    {
        /// <summary>
        /// Gives access to the log ranges, progress, message positions and converter used by Save.
        /// </summary>
        private Projects.Project _project;

        public FileRepository Repository { get; private set; }

        public event Action Created;
        public event Action Loaded;
        public event Action Saved;

        public FileManager(Projects.Project project) => _project = project;

        /// <summary>   Выполняет определяемые приложением задачи, связанные с удалением, высвобождением или сбросом неуправляемых ресурсов. </summary>
        public void Dispose()
        {
            Repository?.Dispose();
        }

        /// <summary>   Создать файл лога. </summary>
        /// <param name="path"> Путь к файлу. </param>
        public void Create(string path)
        {
            Repository?.Dispose();
            // FileMode.Create truncates an existing file. The previous repository is disposed
            // first to release its stream.
            Repository = new FileRepository(new FileStream(path, FileMode.Create));

            Created?.Invoke();
        }

        /// <summary>   Загрузить файл лога. </summary>
        /// <param name="path"> Путь к файлу. </param>
        public void Load(string path)
        {
            Repository?.Dispose();
            // OpenOrCreate keeps existing content and creates the file when it is absent.
            Repository = new FileRepository(new FileStream(path, FileMode.OpenOrCreate));

            Loaded?.Invoke();
        }

        /// <summary>   Сохранить файл лога. </summary>
        /// <param name="path"> Путь к файлу. </param>
        public void Save(string path)
        {
            // Nothing is written and Saved is not raised when the dialog is cancelled; Saved is
            // raised only after the OK path.
            using (var fileDialog = new FileWindow(_project))
            {
                if (fileDialog.ShowDialog() != System.Windows.Forms.DialogResult.OK)
                    return;

                var ranges = new List<Range<int>>();
                // Both bounds stay -1 when no log range overlaps the request, and then ranges
                // stays empty.
                int minValue = -1, maxValue = -1;

                switch (fileDialog.Result.Method)
                {
                    // Сохранить с указанного индекса до индекса
                    case EFileProcessingMethod.Index:
                        // Clips each log range to the requested index window, e.g. log range 5..20
                        // with window 10..30 gives 10..20.
                        var indexRange = ((IndexRangeFileProcessingMethod)fileDialog.Result).Range;

                        foreach (var range in _project.LogTest.Ranges)
                        {
                            // пропускаем, если возникает пересечение вне заданного диапазона
                            if (range.End < indexRange.Start
                                || range.Start > indexRange.End)
                                continue;

                            // Если начало лога меньше указанного интервала в начале,
                            // то берем начало указанного
                            minValue = range.Start >= indexRange.Start ? range.Start : indexRange.Start;

                            // Если конец лога меньше указанного интервала в конце,
                            // то берем конец лога
                            maxValue = range.End <= indexRange.End ? range.End : indexRange.End;

                            // добавляем в выходящей лист
                            ranges.Add(new Range<int>(minValue, maxValue));
                        }
                        break;

                    // Сохранить с указанного времени до времени
                    case EFileProcessingMethod.Time:
                        var timeRange = ((TimeRangeFileProcessingMethod)fileDialog.Result).Range;
                        var mtStart = -1;
                        var mtEnd = -1;

                        // Positions are found by exact tick equality only; a time that matches no
                        // message leaves the bound at -1.
                        foreach (var item in _project.MessageManager.PositionDateTimeMessages)
                        {
                            if (item.Value == timeRange.Start.Ticks)
                                mtStart = item.Key;

                            if (item.Value == timeRange.End.Ticks)
                                mtEnd = item.Key;

                            // если определены начальный и конечный дата/время,
                            // то выходим из цикла
                            if (mtEnd != -1 && mtStart != -1)
                                break;
                        }

                        // If only the end was not found, mtEnd stays -1 and every range is
                        // skipped; if only the start was not found, ranges are clipped from -1.
                        foreach (var range in _project.LogTest.Ranges)
                        {
                            // пропускаем, если возникает пересечение вне заданного диапазона
                            if (range.End < mtStart
                                || range.Start > mtEnd)
                                continue;

                            // Если начало лога меньше указанного интервала в начале,
                            // то берем начало указанного
                            minValue = range.Start >= mtStart ? range.Start : mtStart;

                            // Если конец лога меньше указанного интервала в конце,
                            // то берем конец лога
                            maxValue = range.End <= mtEnd ? range.End : mtEnd;

                            // добавляем в выходящей лист
                            ranges.Add(new Range<int>(minValue, maxValue));
                        }

                        break;

                    default:
                        // Any other method exports every log range unchanged.
                        ranges.AddRange(_project.LogTest.Ranges);
                        break;
                }

                // Установка параметров прогресс бара
                _project.Progress.Set(0, ranges.Count, 0);

                // Определить формат выводимого файла
                var extension = System.IO.Path.GetExtension(path).Remove(0, 1);

                // сохранить в формате .can
                if (extension == Resources.ExtensionCan)
                    SaveToCan(path, ranges);

                // сохранить в формате .csv
                if (extension == Resources.ExtensionCsv)
                    SaveToCsv(path, ranges);

                // сохранить в формате .xlsx
                if (extension == Resources.ExtensionXlsx)
                    SaveToCloseXml(path, ranges);
            }

            Saved?.Invoke();
        }

        /// <summary>   Сохранить файл лога. </summary>
        /// <param name="path"> Путь к файлу. </param>
        public void Save(string path, IEnumerable<Range<int>> positionRanges)
        {
            if (Repository == null)
                throw new InvalidOperationException("Репозиторий null");

            // Установка параметров прогресс бара
            _project.Progress.Set(0, positionRanges.Count(), 0);

            // создать файловый репозиторий
            var repository = new FileRepository(new FileStream(path, FileMode.Create));

            // добавить ranges
            foreach (var range in positionRanges)
            {
                // The second argument of GetRange is a count, so End - Start + 1 is passed here,
                // as in SaveToCan.
                repository.AddRange(Repository.GetRange(range.Start, range.End - range.Start + 1));

                // Увеличение прогресса на 1
                _project.Progress.ChangeValue(_project.Progress.Value + 1);
            }

            // Disposing closes the file stream so the output is flushed.
            repository.Dispose();

            // This overload resets progress itself; the dialog path does not.
            _project.Progress.Reset();

            Saved?.Invoke();
        }

        private void SaveToCan(string path, IEnumerable<Range<int>> positionRanges)
        {
            // Создать выходной файл
            var repository = new FileRepository(new FileStream(path, FileMode.Create));

            // Заполнить его данными на основе listIndexes
            foreach (var range in positionRanges)
            {
                // Ranges are inclusive, so a count of End - Start + 1 is used, e.g. 10..20 copies
                // 11 positions.
                repository.AddRange(this.Repository.GetRange(range.Start, range.End - range.Start + 1));

                // Увеличение прогресса на 1
                _project.Progress.ChangeValue(_project.Progress.Value + 1);
            }

            // Disposing closes the file stream so the output is flushed.
            repository.Dispose();
        }

        private void SaveToCloseXml(string path, IEnumerable<Range<int>> positionRanges)
        {
            using (var workbook = new XLWorkbook())
                {
                    var sheet = workbook.Worksheets.Add("Log");
                    // заполнить заголовки
                    var headers = new string[SettingsManager.Settings.LogSettings.ControlGridColumnsCustomized.Length];

                    foreach (var column in SettingsManager.Settings.LogSettings.ControlGridColumnsCustomized)
                        headers[column.Index] = column.Header;

                    SetRowValues(sheet, 1, headers);

                    // Row 1 holds the headers; data starts at row 2, since rows are 1-based.
                    var line = 2;

                    // заполнить значения
                    foreach (var range in positionRanges)
                    {
                        // Inclusive bounds, matching SaveToCan.
                        for (var i = range.Start; i <= range.End; i++)
                        {
                            var arrayMessage = _project.MessageConverter.ConvertMessageToArrayStringsForLogListView(i);

                            SetRowValues(sheet, line, arrayMessage);

                            line++;
                        }

                        // Увеличение прогресса на 1
                        _project.Progress.ChangeValue(_project.Progress.Value + 1);
                    }

                    workbook.SaveAs(path);
                }
        }

        /// <summary>   Устанавливает построчные значения. </summary>
        /// <param name="sheet">    Лист работы с книгой. </param>
        /// <param name="row">      Индекс текущей строки. </param>
        /// <param name="data">     Коллекция данных для записи. </param>
        private void SetRowValues(IXLWorksheet sheet, int row, IReadOnlyList<string> data)
        {
            foreach (var column in SettingsManager.Settings.LogSettings.ControlGridColumnsCustomized)
            {
                // Excel columns are 1-based, so column index 0 goes to column 1.
                sheet.Cell(row, column.Index + 1).SetValue(data[column.Index]);
            }
        }

        private void SaveToCsv(string path, IEnumerable<Range<int>> positionRanges)
        {
            using (var streamWriter = new StreamWriter(path))
            {
                // сохраняем заголовки колонок
                streamWriter.WriteLine(string.Concat(SettingsManager.Settings.LogSettings.ControlGridColumnsCustomized.Select(x => x.Header + ";")));

                foreach (var range in positionRanges)
                {
                    // Inclusive bounds, matching the other exporters.
                    for (int i = range.Start; i <= range.End; i++)
                    {
                        var str = string.Concat(_project.MessageConverter.ConvertMessageToArrayStringsForLogListView(i).Select(x => x + ";"));

                        streamWriter.WriteLine(str);
                    }

                    // Увеличение прогресса на 1
                    _project.Progress.ChangeValue(_project.Progress.Value + 1);
                }
            }
        }
    }
}

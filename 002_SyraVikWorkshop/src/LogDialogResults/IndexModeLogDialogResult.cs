/*
 * Selection result that keeps only an inclusive index range, StartIndex to EndIndex, which the
 * caller sets after construction. GetConfirmed filters the file manager's positions by that range.
 * The stream overload ignores the stream and generates the range directly.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using SyraVik.Workshop.Enums;
using SyraVik.Workshop.Files;
using SyraVik.Workshop.Interfaces;


namespace SyraVik.Workshop.LogDialogResults
{
    public class IndexModeLogDialogResult : ILogDialogResult
    {
        private readonly FileManager _fileManager;
        public EDialogActionTypeMode Mode => EDialogActionTypeMode.Index;

        /// <summary>
        /// Начало обрезки
        /// </summary>
        public int StartIndex { get; set; }

        /// <summary>
        /// Конец обрезки
        /// </summary>
        public int EndIndex { get; set; }

        public IndexModeLogDialogResult() { }

        public IndexModeLogDialogResult(FileManager fileManager)
        {
            _fileManager = fileManager ?? throw new NullReferenceException(nameof(fileManager));
        }

        /// <summary>
        /// Both ends are inclusive, matching the range built by the stream overload.
        /// </summary>
        public bool IsConfirmed(int index) => index >= StartIndex && index <= EndIndex;

        public IEnumerable<int> GetConfirmed() => _fileManager.PositionMessageList.Where(IsConfirmed);

        public IEnumerable<int> GetConfirmed(FileStream stream)
        {
            // The +1 makes the end inclusive: StartIndex 3 and EndIndex 5 give count 3, yielding
            // 3, 4, 5. If EndIndex is StartIndex - 1, the result is empty. If it is lower, count
            // is negative and Enumerable.Range throws ArgumentOutOfRangeException.
            var count = EndIndex - StartIndex + 1;
            return Enumerable.Range(StartIndex, count);
        }
    }
}

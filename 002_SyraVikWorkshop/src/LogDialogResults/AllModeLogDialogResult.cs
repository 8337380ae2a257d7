/*
 * Selection result that accepts every log message. IsConfirmed is always true, GetConfirmed
 * returns the file manager's whole position list, and the stream overload yields every 16-byte
 * block index.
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
    public class AllModeLogDialogResult : ILogDialogResult
    {
        public EDialogActionTypeMode Mode => EDialogActionTypeMode.All;
        private readonly FileManager _fileManager;

        public AllModeLogDialogResult() { }

        public AllModeLogDialogResult(FileManager fileManager)
        {
            _fileManager = fileManager ?? throw new NullReferenceException("fileManager");
        }

        public bool IsConfirmed(int index) => true;

        public IEnumerable<int> GetConfirmed() => _fileManager.PositionMessageList;

        /// <summary>
        /// Integer division drops a partial tail, so a 50-byte stream gives 3 and yields 0, 1, 2.
        /// </summary>
        public IEnumerable<int> GetConfirmed(FileStream stream) => Enumerable.Range(0, (int) (stream.Length / 16));
    }
}

/*
 * Describes a log dialog's outcome: its action mode, which indexes were confirmed, and a
 * stream-based overload that may return null.
 */
using System.Collections.Generic;
using System.IO;
using SyraVik.Workshop.Annotations;
using SyraVik.Workshop.Enums;

namespace SyraVik.Workshop.Interfaces
{
    public interface ILogDialogResult
    {
        EDialogActionTypeMode Mode { get; }
        bool IsConfirmed(int index);
        IEnumerable<int> GetConfirmed();
        [CanBeNull]
        IEnumerable<int> GetConfirmed(FileStream stream);
    }
}

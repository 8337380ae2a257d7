/*
 * Lists three modes: All = 0, Time = 1 and Index = 2.
 */
namespace SyraVik.Workshop.Enums
{
    public enum EDialogActionTypeMode
    {
        All,
        Time,
        Index
    }
}

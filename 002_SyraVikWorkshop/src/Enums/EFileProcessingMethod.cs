/*
 * Index = 1 and Time = 2 here, the reverse of EDialogActionTypeMode.
 */
namespace SyraVik.Workshop.Enums
{
    public enum EFileProcessingMethod
    {
        All,
        Index,
        Time
    }
}

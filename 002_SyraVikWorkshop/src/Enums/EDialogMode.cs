/*
 * Defines two modes: Save = 0 and Load = 1.
 */
namespace SyraVik.Workshop.Enums
{
    public enum EDialogMode
    {
        Save,
        Load
    }
}

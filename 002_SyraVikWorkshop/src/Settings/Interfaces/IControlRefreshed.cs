/*
 * Gives implementers one read-only, unsigned refresh period.
 */
namespace SyraVik.Workshop.Settings.Interfaces
{
    public interface IControlRefreshed
    {
        uint RefreshPeriod { get; }
    }
}

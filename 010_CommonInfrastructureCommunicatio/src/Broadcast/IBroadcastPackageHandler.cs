/*
 * Contract for code that consumes broadcast packages and reports the package size it expects.
 */
namespace CommonInfrastructure.Communication.Channels.Broadcast
{
    public interface IBroadcastPackageHandler
    {
        int PackageSize { get; }
        void HandlePackage(byte[] package);
    }
}

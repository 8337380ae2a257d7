/*
 * Contract for a source that supplies the bytes of a broadcast message.
 */
namespace CommonInfrastructure.Communication.Channels.Broadcast
{
    public interface IBroadcastPackageProvider
    {
        byte[] GetBroadcastMessage();
    }
}

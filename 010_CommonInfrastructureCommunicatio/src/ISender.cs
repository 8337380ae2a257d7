/*
 * Contract for writing byte blocks, exposing the send timeout to callers.
 */
namespace CommonInfrastructure.Communication.Channels
{
    public interface ISender
    {
        void Send(byte[] data);
        int SendTimeout { get; }
    }
}

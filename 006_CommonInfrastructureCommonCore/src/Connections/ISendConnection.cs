/*
 * Adds sending byte arrays and a send timeout to the connection contract.
 */
namespace CommonInfrastructure.Common.Core.Connections
{
    public interface ISendConnection : IConnection
    {
        void Send(byte[] data);
        int SendTimeout { get; }
    }
}

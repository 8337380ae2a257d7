/*
 * A Communication for UDP that only passes its socket to the base constructor.
 */
using System.Net.Sockets;

namespace CommonInfrastructure.Communication.Sockets.Udp
{
    public abstract class UdpChannel : Communication
    {
        protected UdpChannel(Socket socket) : base(socket)
        {
        }
    }
}

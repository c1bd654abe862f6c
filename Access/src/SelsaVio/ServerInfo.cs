/*
 * Holds one public string constant, PushVERSION, and no other members.
 */
using System.Net.Sockets;
using zkemkeeper;

namespace SelsaVio
{
    class ServerInfo
    {
        public const string PushVERSION = "1.0.0";
    }
}

/*
 * Holds two version strings as compile-time constants.
 */
namespace SelsaVio
{
    class ServerInfo
    {
        public const string VERSIONPush = "1.0.0";

        public const string VERSION = "5.0.26";
    }
}

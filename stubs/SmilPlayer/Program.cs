// Stand-in for SMIL media players (devices, not available here): starts the REST player API for 003's pushRest.
// Start: mono SmilPlayer.exe <address> [folder=./player]   (the REST API listens on <address>:8080)
using System;
using System.Threading;

namespace SmilPlayer
{
    static class Program
    {
        static void Main(string[] args)
        {
            string address = args.Length > 0 ? args[0] : "127.0.0.1", folder = args.Length > 1 ? args[1] : "player";
            using (new RestPlayer(address, 8080, folder))
            {
                Console.WriteLine("SMIL player stand-in: REST on http://" + address + ":8080/v2/, files in " + folder);
                Thread.Sleep(Timeout.Infinite);
            }
        }
    }
}

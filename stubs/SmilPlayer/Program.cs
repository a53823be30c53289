// Stand-in for SMIL media players (devices, not available here): starts the REST API (003's pushRest) and the ADAPI SOAP interface (003's pushAdapi).
// Start: mono SmilPlayer.exe <address> [folder=./player] [adapiPort=80]   (REST on <address>:8080, ADAPI on <address>:adapiPort)
using System;
using System.Threading;

namespace SmilPlayer
{
    static class Program
    {
        static void Main(string[] args)
        {
            string address = args.Length > 0 ? args[0] : "127.0.0.1", folder = args.Length > 1 ? args[1] : "player";
            int adapiPort = args.Length > 2 ? int.Parse(args[2]) : 80;
            using (new RestPlayer(address, 8080, folder))
            using (new AdapiPlayer(address, adapiPort, folder))
            {
                Console.WriteLine("SMIL player stand-in: REST on http://" + address + ":8080/v2/, ADAPI on http://" + address + ":" + adapiPort + "/, files in " + folder);
                Thread.Sleep(Timeout.Infinite);
            }
        }
    }
}

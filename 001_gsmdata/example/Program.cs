/*
 * Sends one SMS through the modem on the port given first, under reference 1, then after three
 * seconds prints its delivery status and the modem's last error text.
 */
using System;
using System.Threading;

namespace gsmdata
{
    // Usage: GsmExample PORT NUMBER TEXT
    static class Program
    {
        static void Main(string[] args)
        {
            GSMModem modem = new GSMModem();
            modem.OpenPort(args[0]);
            Console.WriteLine("sent: " + modem.SendSMS(args[1], args[2], 1));
            Thread.Sleep(3000);
            Console.WriteLine("status: " + modem.GetSMSStatus(1));
            Console.WriteLine("errorMessage: " + modem.errorMessage);
            modem.ClosePort();
        }
    }
}

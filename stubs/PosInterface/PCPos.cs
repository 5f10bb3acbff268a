// Stand-in for the Asan Pardakht PC-POS library and its card terminal on the LAN (a device that
// is not to be had here), with only the members that Weight calls. It keeps the LAN endpoint,
// approves a positive whole amount, throws on any other and reports each step on the console.
using System;
using System.Globalization;

namespace PosInterface
{
    public class PCPos
    {
        string endpoint;

        public void InitLAN(string ip, int port)
        {
            endpoint = ip + ":" + port;
            Console.WriteLine("PCPos: terminal at " + endpoint);
        }

        public void DoSyncPayment(string amount, string payId, string extra, DateTime date)
        {
            if (endpoint == null)
                throw new InvalidOperationException("PCPos: no terminal, call InitLAN first");
            if (!long.TryParse(amount, NumberStyles.None, CultureInfo.InvariantCulture, out long value) || value <= 0)
                throw new ArgumentException("PCPos: payment declined, invalid amount '" + amount + "'");
            Console.WriteLine("PCPos: " + endpoint + " approved " + value + " (" + payId + ", " + date.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) + ")");
        }

        public void OnFinish(string text)
        {
            Console.WriteLine("PCPos: finished " + text);
        }

        public void Stop()
        {
            Console.WriteLine("PCPos: stopped " + endpoint);
            endpoint = null;
        }
    }
}

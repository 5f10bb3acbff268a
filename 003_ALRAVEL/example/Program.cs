using System;

namespace ALRAVEL
{
    // The COM host's part. Usage: AlravelExample.exe serial|tcp/ip PORT PAYID AMOUNT
    static class Program
    {
        static void Main(string[] args)
        {
            IPOS2PC pos = new POS2PC();
            int code = pos.SendToPOS(args[0], args[1], args[2], args[3], "", out string text);
            Console.WriteLine("code: " + code);
            Console.WriteLine("OK_RetValue: " + text);
        }
    }
}

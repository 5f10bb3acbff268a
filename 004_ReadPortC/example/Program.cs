/*
 * Opens the serial port named first, with the given settings or defaults of 9600 baud, 8 data
 * bits, parity 0 and 1 stop bit, waits two seconds for data, then prints one read as hex or text.
 */
using System;
using System.Threading;

namespace ReadPortC
{
    // Usage: ReadPortExample.exe PORT [Hex|Text] [BAUD] [DATABITS] [PARITY 0|1|2] [STOPBITS 1|2]
    static class Program
    {
        static void Main(string[] args)
        {
            string Arg(int i, string fallback) => args.Length > i ? args[i] : fallback;
            ClassReadPort reader = new ClassReadPort();
            reader.OpenPort(args[0], Arg(2, "9600"), Arg(3, "8"), Arg(4, "0"), Arg(5, "1"));
            Thread.Sleep(2000);
            reader.funcReadSerial(Arg(1, "Hex"));
            Console.WriteLine(reader.xBufferRead);
            reader.closePort();
        }
    }
}

// Stand-in for a GSM modem (a device that is not to be had here), for tests and hand runs. It
// serves one end of a socat pair: answers each AT command line with OK, and ERROR to what it
// does not know; takes SMS after AT+CMGS in PDU mode (checking each PDU) and in text mode;
// answers +CMGS with a rising reference and, for a PDU that asks for a status report, sends a
// delivery report (+CDS) afterwards when AT+CNMI routes reports (its fourth value 1). It prints
// each message it received.
// Usage: GsmModem PORT
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;

public sealed class GsmModemStandIn
{
    /// <summary>
    /// Commands outside this set get ERROR here, while a real modem answers far more of the AT
    /// command set.
    /// </summary>
    public readonly HashSet<string> Known = new HashSet<string> { "AT", "ATE0", "ATE1", "AT&W", "AT+CMGF", "AT+CNMI", "AT+CLIP", "AT+CPMS", "AT+CMGL", "AT+CMGD", "AT+CSMP", "AT+CMGS" };
    public readonly List<string> Received = new List<string>();
    readonly Dictionary<string, string[]> parts = new Dictionary<string, string[]>();
    readonly FileStream line;
    bool textMode, reports;
    int reference;

    public GsmModemStandIn(string port)
    {
        line = new FileStream(port, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 0);
        new Thread(Serve) { IsBackground = true }.Start();
    }

    public static void Main(string[] args)
    {
        new GsmModemStandIn(args[0]);
        Thread.Sleep(Timeout.Infinite);
    }

    public void Send(string text)
    {
        byte[] bytes = Encoding.ASCII.GetBytes(text);
        lock (line)
        {
            line.Write(bytes, 0, bytes.Length);
            line.Flush();
        }
    }

    string ReadUntil(char end)
    {
        var text = new StringBuilder();
        int c;
        while ((c = line.ReadByte()) != end)
        {
            if (c < 0)
                throw new EndOfStreamException();
            text.Append((char)c);
        }
        return text.ToString();
    }

    void Serve()
    {
        try
        {
            while (true)
            {
                string command = ReadUntil('\r').Trim('\n', ' ');
                string name = command.Split('=')[0];
                if (command.Length == 0)
                    continue;
                if (!Known.Contains(name))
                    Send("\r\nERROR\r\n");
                else if (name != "AT+CMGS")
                {
                    if (name == "AT+CMGF")
                        textMode = command == "AT+CMGF=1";
                    if (name == "AT+CNMI")
                        reports = command.Split(',').ElementAtOrDefault(3) == "1";
                    Send("\r\nOK\r\n");
                }
                else
                {
                    Send("\r\n> ");
                    string body = ReadUntil('\x1A').TrimEnd('\r', '\n');
                    string argument = command.Substring(8);
                    string reportAddress = null;
                    if (textMode ? Take(argument.Trim('"'), body, 1, 1, "") : TakePdu(argument, body, out reportAddress))
                        Answer(reportAddress);
                    else
                        Send("\r\nERROR\r\n");
                }
            }
        }
        catch (Exception e) when (e is IOException || e is ObjectDisposedException)
        {
            // the other end of the cable is gone
        }
    }

    void Answer(string reportAddress)
    {
        reference = reference % 255 + 1;
        int mr = reference;
        Send("\r\n+CMGS: " + mr + "\r\n\r\nOK\r\n");
        if (reportAddress == null || !reports)
            return;
        new Thread(() =>
        {
            Thread.Sleep(300);
            string now = SemiOctets(DateTime.Now.ToString("yyMMddHHmmss") + "00");
            try
            {
                Send("\r\n+CDS: 25\r\n0006" + mr.ToString("X2") + reportAddress + now + now + "00\r\n");
            }
            catch (Exception e) when (e is IOException || e is ObjectDisposedException)
            {
            }
        }) { IsBackground = true }.Start();
    }

    static string SemiOctets(string digits)
    {
        var swapped = new StringBuilder();
        for (int i = 0; i < digits.Length; i += 2)
            swapped.Append(digits[i + 1]).Append(digits[i]);
        return swapped.ToString();
    }

    // Checks an SMS-SUBMIT PDU; the report address is the destination field when a status
    // report is asked for.
    bool TakePdu(string announced, string hex, out string reportAddress)
    {
        reportAddress = null;
        try
        {
            byte[] o = Convert.FromHexString(hex);
            int p = 1 + o[0];
            byte first = o[p];
            int digits = o[p + 2];
            int addressLength = 2 + (digits + 1) / 2;
            string number = SemiOctets(hex.Substring(2 * (p + 4), 2 * (addressLength - 2))).Substring(0, digits);
            int q = p + 2 + addressLength;
            int validity = new[] { 0, 7, 1, 7 }[(first >> 3) & 3];
            byte[] data = o.Skip(q + 3 + validity).ToArray();
            // Only UCS-2 user data (coding 0x08) is accepted; a PDU in the 7-bit default alphabet
            // or with 8-bit data gets ERROR here, though a real modem sends it.
            if (int.Parse(announced) != o.Length - p || (first & 3) != 1 || !number.All(char.IsDigit)
                || o[q + 1] != 0x08 || o[q + 2 + validity] != data.Length)
                return false;
            int start = 0, part = 1, total = 1;
            string key = number;
            if ((first & 0x40) != 0)
            {
                start = 1 + data[0];
                if (data[1] != 0 || data[2] != 3 || data[5] < 1 || data[5] > data[4])
                    return false;
                key = number + "/" + data[3];
                part = data[5];
                total = data[4];
            }
            if ((data.Length - start) % 2 != 0)
                return false;
            if ((first & 0x20) != 0)
                reportAddress = hex.Substring(2 * (p + 2), 2 * addressLength);
            return Take(number, Encoding.BigEndianUnicode.GetString(data, start, data.Length - start), part, total, key);
        }
        catch (Exception e) when (e is FormatException || e is IndexOutOfRangeException || e is ArgumentException || e is OverflowException)
        {
            return false;
        }
    }

    bool Take(string number, string text, int part, int total, string key)
    {
        lock (Received)
        {
            if (total > 1)
            {
                Console.WriteLine("SMS to " + number + ", part " + part + " of " + total + ": " + text);
                if (!parts.TryGetValue(key, out string[] texts) || texts.Length != total)
                    parts[key] = texts = new string[total];
                texts[part - 1] = text;
                if (texts.Contains(null))
                    return true;
                parts.Remove(key);
                text = string.Concat(texts);
            }
            Console.WriteLine("SMS to " + number + ": " + text);
            Received.Add(number + ": " + text);
        }
        return true;
    }
}

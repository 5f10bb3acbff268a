/*
 * Checks POS2PC.SendToPOS against the POS_PC library: the return code, the semicolon-separated
 * result text and the settings left in Globals. The asserts fix the field order: status, pay id,
 * three empty fields, reason code, amount, terminal, a trace number one above the previous sale's,
 * an 8-character date, a 6-character time and an empty last field.
 */
using System.Linq;
using ALRAVEL;
using POS_PC;
using Xunit;

public class POS2PCTests
{
    readonly IPOS2PC pos = new POS2PC();

    [Fact]
    public void ApprovedSaleOverSerialReturnsTheFieldsInOrder()
    {
        // The kind is matched in any case, and Globals keeps it lower-cased.
        Assert.Equal(0, pos.SendToPOS("Serial", "COM5", "77", "125000", "bar", out string first));
        Assert.Equal(0, pos.SendToPOS("serial", "COM5", "78", "9", "bar", out string second));
        string[] fields = second.Split(';');

        Assert.Equal("serial", Globals.POSPC_CommunicationType);
        Assert.Equal(12, fields.Length);
        Assert.Equal(new[] { "SUCCESS", "78", "", "", "", "00", "9", "COM5" }, fields.Take(8));
        Assert.Equal(int.Parse(first.Split(';')[8]) + 1, int.Parse(fields[8]));
        Assert.Equal(8, fields[9].Length);
        Assert.Equal(6, fields[10].Length);
        Assert.Equal("", fields[11]);
    }

    [Fact]
    public void PortNameAndKindFallBack()
    {
        pos.SendToPOS("serial", "ttyS0", "1", "100", "", out string serial);
        // ttyS0 is not used as the port name; COM3 is used in its place.
        Assert.Equal("COM3", serial.Split(';')[7]);

        pos.SendToPOS("bluetooth", "COM4", "1", "100", "", out string network);
        // An unknown kind falls back to tcp/ip on socket port 10204 with a 180000 ms receive
        // timeout, and the terminal field then shows that socket port.
        Assert.Equal("tcp/ip", Globals.POSPC_CommunicationType);
        Assert.Equal("10204", Globals.POSPC_TCPCOMMU_SocketPortNumebr);
        Assert.Equal(180000, Globals.POSPC_TCPCOMMU_SocketRecTimeout);
        Assert.Equal("10204", network.Split(';')[7]);
    }

    [Fact]
    public void DeclinedSaleReturnsItsCodeAndNoText()
    {
        Assert.Equal((int)Transaction.return_codes.invalid_amount, pos.SendToPOS("tcp/ip", "COM3", "77", "abc", "", out string text));
        Assert.Equal("", text);
    }
}

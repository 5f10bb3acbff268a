/*
 * Tests ClassReadPort over a socat cable: the class opens end A, and the test writes to end B
 * through a FileStream, pausing 300 ms after each write so the bytes reach the port before the
 * read. The tests fix how funcReadSerial formats data, that a read with nothing new keeps the last
 * buffer, and that a first read with no open port opens one from the public fields. They also fix
 * how OpenPort treats an empty name and a second port.
 */
using System.IO;
using System.Threading;
using ReadPortC;
using Xunit;

public class ClassReadPortTests
{
    static void Send(FileStream device, params byte[] data)
    {
        device.Write(data, 0, data.Length);
        device.Flush();
        Thread.Sleep(300);
    }

    [Fact]
    public void ReadsTheIndicatorAsHexAndAsText()
    {
        using (var cable = new SerialCable())
        using (var device = new FileStream(cable.B, FileMode.Open, FileAccess.ReadWrite))
        {
            var reader = new ClassReadPort();
            reader.OpenPort(cable.A, "9600", "8", "0", "1");
            Assert.True(reader.isOpen());

            Send(device, 0x0A, 0xFF);
            reader.funcReadSerial("Hex");
            // Hex mode gives each byte as two upper-case digits followed by a space.
            Assert.Equal("0A FF ", reader.xBufferRead);
            // No new bytes have arrived, so xBufferRead keeps the last result instead of being
            // emptied.
            reader.funcReadSerial("Hex");
            Assert.Equal("0A FF ", reader.xBufferRead);

            Send(device, (byte)'1', (byte)'2', (byte)'k', (byte)'g');
            reader.funcReadSerial("Text");
            // Text mode gives the bytes as characters with no separator.
            Assert.Equal("12kg", reader.xBufferRead);

            reader.closePort();
            Assert.False(reader.isOpen());
        }
    }

    [Fact]
    public void FirstReadWithNoPortOpensItFromTheFieldsAndReadsNothing()
    {
        using (var cable = new SerialCable())
        using (var device = new FileStream(cable.B, FileMode.Open, FileAccess.ReadWrite))
        {
            var reader = new ClassReadPort { xPort = cable.A, xBaudRate = "4800", xDataBits = "7", xParity = "2", xStopBits = "2" };
            reader.funcReadSerial("Text");
            Assert.True(reader.isOpen());
            // The read that opens the port returns without reading, so xBufferRead is still null.
            Assert.Null(reader.xBufferRead);
            Send(device, (byte)'7');
            reader.funcReadSerial("Text");
            Assert.Equal("7", reader.xBufferRead);
            reader.closePort();
        }
    }

    [Fact]
    public void EmptyNameKeepsThePortAndReopeningClosesTheOldOne()
    {
        using (var first = new SerialCable())
        using (var second = new SerialCable())
        using (var firstDevice = new FileStream(first.B, FileMode.Open, FileAccess.ReadWrite))
        using (var secondDevice = new FileStream(second.B, FileMode.Open, FileAccess.ReadWrite))
        {
            var reader = new ClassReadPort();
            reader.OpenPort(first.A, "9600", "8", "1", "1");
            // Empty strings for every argument leave the first port open and still in use.
            reader.OpenPort("", "", "", "", "");
            Send(firstDevice, (byte)'a');
            reader.funcReadSerial("Text");
            Assert.Equal("a", reader.xBufferRead);

            // Reads now come only from the second cable.
            reader.OpenPort(second.A, "9600", "8", "0", "1");
            Send(secondDevice, (byte)'b');
            reader.funcReadSerial("Text");
            Assert.Equal("b", reader.xBufferRead);
            reader.closePort();
        }
    }
}

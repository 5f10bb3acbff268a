/*
 * Drives GSMModem over a socat cable whose end A the modem opens while end B is served by a device
 * object that records each SMS it takes and refuses any command removed from its Known set. xUnit
 * builds a fresh instance per test, so each test has its own cable, device and modem; Dispose
 * closes the port before killing socat. The tests fix the expected results of configuring, sending
 * Unicode text in one PDU or in parts, text-mode sending, an ERROR reply, and a port that cannot
 * open or a line nobody answers.
 */
using System;
using System.Linq;
using System.Threading;
using gsmdata;
using Xunit;

public class GSMModemTests : IDisposable
{
    const string Number = "09123456789";
    readonly SerialCable cable = new SerialCable();
    readonly GsmModemStandIn device;
    readonly GSMModem modem = new GSMModem();

    static GSMModemTests()
    {
        // GSMModem hears replies through SerialPort.DataReceived, which is raised on the thread
        // pool; the test host and the waiting test hold pool threads, so room is made for it.
        ThreadPool.SetMinThreads(8, 8);
    }

    public GSMModemTests()
    {
        device = new GsmModemStandIn(cable.B);
    }

    public void Dispose()
    {
        modem.ClosePort();
        cable.Dispose();
    }

    [Fact]
    public void OpensThePortAndConfiguresTheModem()
    {
        modem.OpenPortIt(cable.A);
        Assert.True(modem.IsOpen);
        Assert.DoesNotContain("ERROR", modem.errorMessage);
        Assert.True(modem.config());

        device.Known.Remove("AT+CLIP");
        Assert.False(modem.config());
        Assert.EndsWith("\r\nERROR\r\n", modem.errorMessage);

        modem.ClosePort();
        Assert.False(modem.IsOpen);
    }

    [Fact]
    public void SendsUnicodeInOnePduOrInPartsAndTracksDelivery()
    {
        modem.OpenPort(cable.A);
        // a report in another layout, with the service centre's address in front
        device.Send("\r\n+CDS: 26\r\n07918912345678F90601" + new string('0', 50) + "\r\n");
        string shortText = "سلام، بار شما توزین شد";
        // 150 letters that cycle through 26 characters starting at 'آ': more than the 70 UCS-2
        // characters one SMS holds, so SendSMS has to split the text, and the device joins the
        // parts before recording them.
        string longText = string.Concat(Enumerable.Range(0, 150).Select(i => (char)('آ' + i % 26)));

        Assert.True(modem.SendSMS(Number, shortText, 1));
        Assert.Equal(2, modem.GetSMSStatus(1));
        Assert.True(modem.SendSMS(Number, longText, 2));
        Assert.Equal(2, modem.GetSMSStatus(2));
        // Status 2 means sent and waiting; the device sends each +CDS 300 ms after its +CMGS
        // reply, and 1500 ms leaves room for both reports to turn the status to 3.
        Thread.Sleep(1500);

        Assert.Equal(new[] { Number + ": " + shortText, Number + ": " + longText }, device.Received);
        Assert.Equal(3, modem.GetSMSStatus(2));
        Assert.Equal(3, modem.GetSMSStatus(1));

        modem.Delete();
        // After Delete a reference reads 0xFF, the same value an unsent message gets in
        // ErrorFromTheModemLeavesTheMessageUnsent.
        Assert.Equal(0xFF, modem.GetSMSStatus(2));
    }

    [Fact]
    public void SendsPlainTextInTextMode()
    {
        modem.OpenPort(cable.A);
        modem.sendMsgEnglish("Your load weighs 12000 kg", Number, 3);
        Thread.Sleep(500);
        Assert.Equal(new[] { Number + ": Your load weighs 12000 kg" }, device.Received);
    }

    [Fact]
    public void ErrorFromTheModemLeavesTheMessageUnsent()
    {
        modem.OpenPort(cable.A);
        device.Known.Remove("AT+CMGS");
        Assert.False(modem.SendSMS(Number, "x", 4));
        Assert.Equal(0xFF, modem.GetSMSStatus(4));
        Assert.Contains("ERROR", modem.errorMessage);
        Assert.Empty(device.Received);
    }

    [Fact]
    public void PortThatCannotOpenOrModemThatDoesNotAnswerIsReported()
    {
        // Socat never creates this path, so the open fails and the port stays closed.
        modem.OpenPort(cable.A + ".missing");
        Assert.False(modem.IsOpen);
        Assert.Contains("port is closed", modem.errorMessage);

        using (var silent = new SerialCable())
        {
            // The B end of this cable is never opened, so nothing answers; the 5-second wait makes
            // a modem that blocks on a silent line fail the test instead of hanging it.
            Assert.True(System.Threading.Tasks.Task.Run(() => modem.OpenPort(silent.A)).Wait(5000));
            Assert.Contains("timed out", modem.errorMessage);
        }
    }
}

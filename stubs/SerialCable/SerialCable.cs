// Stand-in for a serial cable, for tests: a socat null-modem pair of pseudo-terminals whose
// ends are the links A and B (in a new temporary folder unless named). What one end writes,
// the other reads. Under Mono a port on a pty opens only with stubs/ptyioctl.so in LD_PRELOAD.
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;

public sealed class SerialCable : IDisposable
{
    readonly Process socat;
    public readonly string A, B;

    public SerialCable(string a = null, string b = null)
    {
        string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(dir);
        A = Path.GetFullPath(a ?? Path.Combine(dir, "A"));
        B = Path.GetFullPath(b ?? Path.Combine(dir, "B"));
        socat = Process.Start(new ProcessStartInfo("socat", "pty,raw,echo=0,link=" + A + " pty,raw,echo=0,link=" + B) { UseShellExecute = false });
        for (int i = 0; i < 100 && !(File.Exists(A) && File.Exists(B)); i++)
            Thread.Sleep(50);
    }

    public void Dispose()
    {
        if (!socat.HasExited)
            socat.Kill();
        socat.WaitForExit();
    }
}

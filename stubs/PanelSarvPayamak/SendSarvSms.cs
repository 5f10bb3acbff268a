// Stand-in for the Sarv Payamak web-service client (an outside SMS panel that no run may reach),
// with only the members that Weight calls: SendPayam leaves in mok a message id that rises from
// call to call, or a failure text when the user, the recipient or the text is empty.
using System;
using System.Threading;

namespace PanelSarvPayamak
{
    public class SendSarvSms
    {
        static long lastId;

        public string mok;

        public void SendPayam(string user, string password, string to, string from, string text)
        {
            if (string.IsNullOrEmpty(user) || string.IsNullOrEmpty(to) || string.IsNullOrEmpty(text))
            {
                mok = "failed: user, recipient and text are required";
                return;
            }
            mok = Interlocked.Increment(ref lastId).ToString();
            Console.WriteLine("Sarv Payamak: SMS " + mok + " from " + from + " to " + to + ": " + text);
        }
    }
}

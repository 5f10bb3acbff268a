// Stand-in for the bank's PC-POS library and its card terminal (a device that is not to be had
// here), with only the members that ALRAVEL and Weight call. The terminal is simulated plainly:
// a positive whole amount is approved, any other amount is declined.
using System;
using System.Globalization;
using System.Threading;

namespace POS_PC
{
    public static class Globals
    {
        public static string POSPC_CommunicationType;
        public static string POSPC_TCPCOMMU_SocketPortNumebr;
        public static int POSPC_TCPCOMMU_SocketRecTimeout;
    }

    public class Transaction
    {
        public enum return_codes
        {
            SUCCESS,
            operation_completed_succesfully,
            invalid_amount
        }

        static int lastTraceNumber;

        public string PC_PORT_Name;
        public int PC_PORT_BaudRate;
        public int PC_PORT_ReadTimeout;

        public string AccountNo, BIN, PAN, ReasonCode, SerialTransaction, TerminalNo, TraceNumber, TransactionDate, TransactionTime;

        // An approved sale: the account is the pay id, the serial the amount, the terminal the
        // serial port or TCP port in use; the stand-in reads no card, so BIN and PAN stay empty.
        public return_codes Debits_Goods_And_Service(string amount, string payId, string extra)
        {
            AccountNo = BIN = PAN = ReasonCode = SerialTransaction = TerminalNo = TraceNumber = TransactionDate = TransactionTime = "";
            if (!long.TryParse(amount, NumberStyles.None, CultureInfo.InvariantCulture, out long value) || value <= 0)
                return return_codes.invalid_amount;
            DateTime now = DateTime.Now;
            AccountNo = payId;
            ReasonCode = "00";
            SerialTransaction = value.ToString(CultureInfo.InvariantCulture);
            TerminalNo = Globals.POSPC_CommunicationType == "serial" ? PC_PORT_Name : Globals.POSPC_TCPCOMMU_SocketPortNumebr;
            TraceNumber = Interlocked.Increment(ref lastTraceNumber).ToString("D6");
            TransactionDate = now.ToString("yyyyMMdd", CultureInfo.InvariantCulture);
            TransactionTime = now.ToString("HHmmss", CultureInfo.InvariantCulture);
            return return_codes.SUCCESS;
        }

        public return_codes Payment(string amount, string payId, string extra)
        {
            return_codes code = Debits_Goods_And_Service(amount, payId, extra);
            return code == return_codes.SUCCESS ? return_codes.operation_completed_succesfully : code;
        }
    }
}

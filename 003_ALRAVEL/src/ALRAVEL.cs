/*
 * Runs a card debit through the POS_PC library and reports the result to COM clients. Port
 * settings are normalized first, then written partly to static POS_PC.Globals, which later calls
 * share, and partly to a fresh Transaction object. The library's return code comes back as an int,
 * and a semicolon-joined result string is filled only on success.
 */
using System;
using System.Linq;
using POS_PC;

namespace ALRAVEL
{
    [System.Runtime.InteropServices.ComVisible(true)]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class POS2PC : IPOS2PC
    {
        public int SendToPOS(string Pos_PortKind, string Pos_PortName, string PayID, string PayAmount, string PayDesc, out string OK_RetValue)
        {
            POS_PC.Transaction trnObj = new POS_PC.Transaction();
            POS_PC.Transaction.return_codes iReturnCode;

            // The check is case-sensitive, so any name lacking "COM", such as "com1", falls back
            // to COM3.
            if (!Pos_PortName.Contains("COM"))
            {
                Pos_PortName = "COM3";
            }
            // The match ignores case, so "SERIAL" is accepted here, and any other kind falls back
            // to tcp/ip.
            if (Pos_PortKind.ToLower() != "serial" && Pos_PortKind.ToLower() != "tcp/ip")
            {
                Pos_PortKind = "tcp/ip";
            }
            POS_PC.Globals.POSPC_CommunicationType = Pos_PortKind;
            if (Pos_PortKind.ToLower() == "tcp/ip")
            {
                POS_PC.Globals.POSPC_CommunicationType = "tcp/ip";
                POS_PC.Globals.POSPC_TCPCOMMU_SocketPortNumebr = "10204";
                POS_PC.Globals.POSPC_TCPCOMMU_SocketRecTimeout = 180000; // 180 seconds
            }
            else
            {
                POS_PC.Globals.POSPC_CommunicationType = "serial";
                trnObj.PC_PORT_Name = Pos_PortName;
                trnObj.PC_PORT_BaudRate = 115200;
                trnObj.PC_PORT_ReadTimeout = 180000; // 180 seconds
            }

            OK_RetValue = "";
            iReturnCode = trnObj.Debits_Goods_And_Service(PayAmount, PayID, "");
            if (iReturnCode == POS_PC.Transaction.return_codes.SUCCESS)
            {
                // The enum adds its name, such as "SUCCESS", and the third field is always empty,
                // giving 11 fields, each ending in ";".
                OK_RetValue = iReturnCode + ";"
               + trnObj.AccountNo + ";"
               + ";"
               + trnObj.BIN + ";"
               + trnObj.PAN + ";"
               + trnObj.ReasonCode + ";"
               + trnObj.SerialTransaction + ";"
               + trnObj.TerminalNo + ";"
               + trnObj.TraceNumber + ";"
               + trnObj.TransactionDate + ";"
               + trnObj.TransactionTime + ";";

                return (int)iReturnCode;
            }
            else
            {
                // On failure callers get only the numeric code.
                OK_RetValue = "";
                return (int)iReturnCode;
            }
        }//public int SendToPOS

    }//public class POS2PC : IPOS2PC
    /// <summary>
    /// With ClassInterfaceType.None, COM clients reach SendToPOS only through this interface.
    /// </summary>
    public interface IPOS2PC
    {
        int SendToPOS(string Pos_PortKind, string Pos_PortName, string PayID, string PayAmount, string PayDesc, out string OK_RetValue);
    }
}

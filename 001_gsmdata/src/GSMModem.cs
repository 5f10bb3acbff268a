/*
 * Drives a GSM modem over a serial port with AT commands to send SMS messages, mostly as UCS-2
 * PDUs split into concatenated parts, and tracks each part's delivery. OpenPort opens the port and
 * runs config, whose commands, like all others, go through ExecCommand: it writes a line and spins
 * until the background ReadResponse thread, woken by port_DataReceived through receiveNow, puts a
 * reply ending in OK, ERROR or the "> " prompt into result. SendSMS takes the next smsPacket slot,
 * encodes the number into pduData and hands off to sendMsg, which stores each part's +CMGS
 * reference with status 2. ReadResponse raises matching slots to 3 when "+CDS:" reports arrive,
 * and GetSMSStatus reads the slots back. OpenPort must come first, since receiveNow exists only
 * after it.
 */
using System;
using System.IO.Ports;
using System.Threading;


namespace gsmdata
{
    public class GSMModem
    {
        /// <summary>
        /// One slot per sent part: status is 0 when empty, 1 when SendSMS claims the first slot of
        /// a message, 2 once the modem accepts the part and 3 after its delivery report; partID
        /// holds the reference the modem returned.
        /// </summary>
        private struct SMSPacketStruct
        {
            public byte status;
            public byte smsID;
            public int partID;
        }
        /// <summary>
        /// Fields of an SMS-SUBMIT PDU: DA holds the address already encoded as hex text, and each
        /// byte field is written as two hex digits.
        /// </summary>
        private struct pduPacket
        {
            public byte SCA;
            public byte PDUType;
            public byte MR;
            public string DA;
            public byte PID;
            public byte DCS;
            public byte VP;
            public byte UDL;
            public byte UHD;
            public byte UD;
        }
        /// <summary>
        /// Shared by SendSMS and sendMsg: SendSMS writes DA and sendMsg rewrites UDL for each part,
        /// so two sends must not overlap.
        /// </summary>
        private pduPacket pduData = new pduPacket();
        private SerialPort port = new SerialPort();
        private SMSPacketStruct[] smsPacket = new SMSPacketStruct[1024];
        /// <summary>
        /// Index of the slot in use; -1 means none, so the first SendSMS takes slot 0. Delete is
        /// the only reset.
        /// </summary>
        private int smsPacketCounter = -1;

        /// <summary>
        /// Collects command replies and exception texts; config and sendMsgEnglish clear it at the
        /// start, so afterwards it holds that run's transcript.
        /// </summary>
        public String errorMessage;

        /// <summary>
        /// These defaults feed only the multi-part path of sendMsg: PDU type 0x71 is 0x31 plus the
        /// 0x40 bit that flags a user data header, and DCS 0x08 selects UCS-2. The reader thread is
        /// created here but started by the first ExecCommand; as a background thread it does not
        /// keep the process alive.
        /// </summary>
        public GSMModem()
        {
            pduData.SCA = 0x00;
            pduData.PDUType = 0x71;
            pduData.MR = 0x00;
            pduData.PID = 0x00;
            pduData.DCS = 0x08;
            pduData.VP = 0xAA;

            RepThread = new Thread(ReadResponse) { IsBackground = true };
        }
        /// <summary>
        /// Errors while closing are appended to errorMessage, not thrown. One handler subscription
        /// is removed per call, matching the one each OpenPort adds.
        /// </summary>
        public void ClosePort()
        {
            try
            {
                port.Close();
                port.DataReceived -= new SerialDataReceivedEventHandler(port_DataReceived);                              
            }
            catch (Exception er)
            {
                errorMessage = errorMessage + er.Message;
            }
        }
        /// <summary>
        /// Encodes exactly 11 digits as a GSM address of type 91 (international): 0B counts the
        /// digits, each pair is swapped, and F pads the odd last digit. A shorter number makes
        /// Array.Copy throw.
        /// </summary>
        private string convertNo2Hex(string strNo)
        {
            Char[] newPhoneNo = new Char[(strNo.Length) + 1];
            Array.Copy(strNo.ToCharArray(), newPhoneNo, 11);
            newPhoneNo[newPhoneNo.Length - 1] = 'F';
            // Swapping each pair puts the first digit of the pair in the low nibble of its byte,
            // as the semi-octet address format requires.
            for (int i = 0; i < (newPhoneNo.Length - 1); i = i + 2)
            {
                Char tmp = newPhoneNo[i + 1];
                newPhoneNo[i + 1] = newPhoneNo[i];
                newPhoneNo[i] = tmp;
            }
            return string.Format("0B91{0}{1}{2}{3}{4}{5}{6}{7}{8}{9}{10}{11}",
                newPhoneNo[0], newPhoneNo[1], newPhoneNo[2], newPhoneNo[3], newPhoneNo[4],
                newPhoneNo[5], newPhoneNo[6], newPhoneNo[7], newPhoneNo[8], newPhoneNo[9],
                newPhoneNo[10], newPhoneNo[11]);
        }
        /// <summary>
        /// Same encoding as convertNo2Hex but with type 81; SendSMS uses this one. For example
        /// "12345678901" pads to "12345678901F", swaps to "2143658709F1" and returns
        /// "0B812143658709F1".
        /// </summary>
        private string convertNo2Hex2(string strNo)
        {
            Char[] newPhoneNo = new Char[(strNo.Length) + 1];
            Array.Copy(strNo.ToCharArray(), newPhoneNo, 11);
            newPhoneNo[newPhoneNo.Length - 1] = 'F';
            for (int i = 0; i < (newPhoneNo.Length - 1); i = i + 2)
            {
                Char tmp = newPhoneNo[i + 1];
                newPhoneNo[i + 1] = newPhoneNo[i];
                newPhoneNo[i] = tmp;
            }
            return string.Format("0B81{0}{1}{2}{3}{4}{5}{6}{7}{8}{9}{10}{11}",
                newPhoneNo[0], newPhoneNo[1], newPhoneNo[2], newPhoneNo[3], newPhoneNo[4],
                newPhoneNo[5], newPhoneNo[6], newPhoneNo[7], newPhoneNo[8], newPhoneNo[9],
                newPhoneNo[10], newPhoneNo[11]);
        }

        /// <summary>
        /// Signals the static readNow event on character data; any exception is swallowed.
        /// </summary>
        private static void DataReceived(object sender, SerialDataReceivedEventArgs e)
        {
            try
            {
                if (e.EventType == SerialData.Chars)
                {
                    readNow.Set();
                    return;
                }
            }
            catch
            {}
        }
        /// <summary>
        /// Clears all 1024 slots and rewinds the counter, so GetSMSStatus then returns 0xFF for
        /// every ID and the next SendSMS reuses slot 0.
        /// </summary>
        public void Delete()
        {
            smsPacketCounter = -1;
            Array.Clear(smsPacket, 0, smsPacket.Length);
        }
        /// <summary>
        /// Writes the body after the text-mode "&gt; " prompt. Ctrl-Z (0x1A) submits and ESC (0x1B)
        /// cancels, so both are stripped from the body and the only Ctrl-Z is the one written after
        /// it. The modem's final reply is not awaited here.
        /// </summary>
        private void writeSMSText(string matn)
        {
            string text = (matn ?? string.Empty).Replace("\u001A", "").Replace("\u001B", "");
            port.Write(text + "\r");
            port.Write(new Byte[] { 0x1a }, 0, 1);
            port.Write("\r" + "\r");
        }

        /// <summary>
        /// Created by OpenPort, set by port_DataReceived and waited on by the reader thread.
        /// </summary>
        private AutoResetEvent receiveNow;
        private Thread RepThread;
        /// <summary>
        /// Written by the reader thread and polled by ExecCommand; volatile makes the spin loop see
        /// each new value.
        /// </summary>
        private volatile string result;
        /// <summary>
        /// This sends one command and then spins until the reader thread sets result, or fails as
        /// a failed write does once responseTimeout milliseconds have passed. The reader
        /// thread is started on the first call. Results are recognised only by their text, so
        /// replies are matched to commands only by their order.
        /// </summary>
        private string ExecCommand(string command, int responseTimeout, string errorMessage)
        {
            try
            {
                Console.WriteLine(command);
                // Clearing the event and result before writing drops earlier signals and replies,
                // so only text after this write can end the wait. Before OpenPort receiveNow is
                // null, and the throw becomes the error string below.
                receiveNow.Reset();
                result = string.Empty;
                port.Write(command + "\r");
                // The thread is started once; its loop has no exit, so IsAlive stays true
                // afterwards.
                if (!RepThread.IsAlive)
                    RepThread.Start();
                DateTime timeout = DateTime.Now.AddMilliseconds(responseTimeout);
                // The reader's "ERROR:NO REPLY", set after 15 s without data, also ends this wait.
                while (result == string.Empty)
                    if (DateTime.Now > timeout)
                        throw new TimeoutException();
                Console.WriteLine(result);
                return result;
            }
            catch (Exception er)
            {
                // The parameter hides the field, hence this. The returned text contains "ERROR",
                // so callers' Contains checks treat it as a failure.
                this.errorMessage = this.errorMessage + errorMessage + " " + er.Message + Environment.NewLine;
                return "ERROR:EXEC CMD";
            }
        }
        private static AutoResetEvent readNow = new AutoResetEvent(false);

        /// <summary>
        /// The least advanced of all parts with this smsID decides the result. For example, parts
        /// with status 2 and 3 give 2, and parts with 1 and 2 give 1. Empty slots (status 0) are
        /// skipped; if no part matches, the result is 0xFF.
        /// </summary>
        public byte GetSMSStatus(int smsID)
        {
            byte returnVal = 0xFF;
            for (int i = 0; i < smsPacket.Length; i++)
            {
                if (smsPacket[i].smsID == smsID && smsPacket[i].status != 0)
                    returnVal = Math.Min(returnVal, smsPacket[i].status);
            }
            return returnVal;
        }

        public void OpenPortIt(string portName)
        {
            OpenPort(portName);
        }
        /// <summary>
        /// Settings are applied and config runs even if Open fails; its first write then throws
        /// inside ExecCommand and config's false is not passed on. config clears errorMessage
        /// first, so the open error is replaced by config's own, and callers learn of failure from
        /// IsOpen or errorMessage.
        /// </summary>
        public SerialPort OpenPort(string p_strPortName)
        {
            receiveNow = new AutoResetEvent(false);
            try
            {
                port.PortName = p_strPortName;
                port.BaudRate = 115200;
                // Each call adds another subscription.
                port.DataReceived += new SerialDataReceivedEventHandler(port_DataReceived);
                port.Open();
                port.DtrEnable = true;
                port.RtsEnable = true;
            }
            catch (Exception err)
            {
                errorMessage = errorMessage + err.Message;
            }
            config();
            return port;
        }


        /// <summary>
        /// Runs on the SerialPort event thread and only wakes ReadResponse, which does all reading
        /// so replies are assembled in one place. Eof events are ignored.
        /// </summary>
        private void port_DataReceived(object sender, SerialDataReceivedEventArgs e)
        {
            try
            {
                if (e.EventType == SerialData.Chars)
                {
                    receiveNow.Set();
                }
            }
            catch (Exception er)
            {
                this.errorMessage = this.errorMessage + er.Message;
            }
        }
        /// <summary>
        /// Runs on RepThread, gathering modem output into a buffer only this thread touches.
        /// </summary>
        private void ReadResponse()
        {
            string buffer = string.Empty;
            while (true)
            {
                // 15 s without data counts as no reply even when no command is pending;
                // ExecCommand clears result before each write, so an idle timeout is discarded.
                if (receiveNow.WaitOne(15000,false))
                {
                    buffer = buffer + port.ReadExisting();
                    // Delivery reports are parsed only once 64 characters after "+CDS:" have
                    // arrived, so a report is never read half-received. A report whose character
                    // at offset 62 is a carriage return is taken as complete; in any other, only
                    // "+CDS:" is dropped, unread.
                    while (buffer.Contains("+CDS:") && (buffer.Length >= (buffer.IndexOf("+CDS:") + 64)))
                    {
                        int p = buffer.IndexOf("+CDS:");

                        if (buffer[p + 62] == '\r')
                        {
                            // k is the two characters at offset 14 after "+CDS:", read as hex;
                            // every slot among the first 255 whose partID equals k is marked
                            // delivered.
                            int k = Convert.ToInt32(buffer.Substring(p + 14, 2), 16);
                            for(int j = 0; j < 255;j++)
                                if (k == smsPacket[j].partID)
                                    smsPacket[j].status = 3;

                            // Removes the 62 characters before the carriage return, which stays in
                            // the buffer; IndexOf gives p again here.
                            buffer = buffer.Remove(buffer.IndexOf("+CDS:"), 62);
                        }
                        else
                            buffer = buffer.Remove(p, 5);
                    }
                }
                else
                {
                    result = "ERROR:NO REPLY";
                    buffer = string.Empty;
                }

                // A reply is complete when it ends with OK, ERROR or the "> " prompt that AT+CMGS
                // gives before the body. Anything else, such as unsolicited lines, stays and
                // becomes the front of the next reply.
                if (buffer.EndsWith("\r\nOK\r\n") || buffer.EndsWith("\r\n> ") || buffer.EndsWith("\r\nERROR\r\n"))
                {
                    result = buffer;
                    buffer = string.Empty;
                }
            }
        }

        /// <summary>
        /// Sends in text mode, stopping at the first reply containing "ERROR". It leaves the modem
        /// in text mode, so PDU sending needs config again, which sendMsg runs itself. It claims no
        /// smsPacket slot.
        /// </summary>
        public void sendMsgEnglish(string Message, string Phone, byte ID)
        {
            errorMessage = string.Empty;
            string x = ExecCommand("AT+CMGF=1", 300, "SET CMFG");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return;
            }

            // Echo is switched on and then off; with echo off, replies hold only the modem's
            // answer.
            x = ExecCommand("ATE1", 3000, "ATE1");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return;
            }

            x = ExecCommand("ATE0", 3000, "ATE1");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return;
            }

            x = ExecCommand("AT+CMGD=4", 3000, "ATE1");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return;
            }

            x = ExecCommand("AT+CNMI=1,2,0,0,0", 3000, "SET CNMI");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return;
            }

            // The first value, 49, is 0x31, the same first octet sendMsg's single-part PDU uses.
            x = ExecCommand("AT+CSMP=49,255,0,241", 3000, "SET CSMP");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return;
            }

            // Stripping quotes, line breaks and Ctrl-Z keeps the number inside the quoted argument
            // of one command line.
            string safePhone = (Phone ?? string.Empty).Replace("\"", "").Replace("\r", "").Replace("\n", "").Replace("\u001A", "");
            // On success the reply ends with "> " and writeSMSText supplies the body.
            x = ExecCommand("AT+CMGS=\"" + safePhone + "\"", 3000, "SET CMGS");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return;
            }
            writeSMSText(Message);
        }
        /// <summary>
        /// Sends the message to the address SendSMS put in pduData.DA, filling the current slot
        /// and, for extra parts, the following ones. config runs first because PDU mode is needed.
        /// Any exception, including a reply without "+CMGS:", returns false with errorMessage
        /// replaced by its text.
        /// </summary>
        private bool sendMsg(string Message, byte ID)
        {
            try
            {
                if (config() == false)
                    return false;
                // Each UTF-16 unit becomes four big-endian hex digits; "Hi" gives "00480069".
                string stringMessage = System.BitConverter.ToString(System.Text.Encoding.BigEndianUnicode.GetBytes(Message)).Replace("-", "");
                // Up to 70 units fit one 140-octet PDU; an empty message sends nothing and returns
                // true.
                if ((Message.Length > 0) && (Message.Length < 71))
                {
                    // Two octets per unit: 5 characters give 10 (0x0A).
                    pduData.UDL = (byte)(Message.Length * 2);
                    // The fixed fields here are: service centre 00, PDU type 31 (status report
                    // requested), MR 00, destination, PID 00, DCS 08 (UCS-2), and validity A7,
                    // followed by UDL and the text.
                    string pduPacketData =
                        string.Format("003100{0:X2}0008A7{1:X2}{2}{3}",
                        pduData.DA,
                        pduData.UDL,
                        stringMessage,
                        Char.ConvertFromUtf32(0x1A));// ctrl+Z


                    // AT+CMGS takes the octet count without the leading service centre octet. The
                    // string holds n hex digits plus one Ctrl-Z, so ((n+2)>>1)-2 is n/2-1; for 5
                    // characters n is 50, giving (52>>1)-2 = 24.
                    string responseBuffer = ExecCommand(string.Format("AT+CMGS={0}", ((pduPacketData.Length + 1) >> 1) - 2), 500, "Set CMGS");
                    errorMessage = errorMessage + responseBuffer;
                    if (responseBuffer.Contains("ERROR"))
                    {
                        return false;
                    }

                    // The PDU is sent as the command line itself; its Ctrl-Z submits it, and the
                    // reply carries "+CMGS: <ref>".
                    responseBuffer = ExecCommand(pduPacketData, 15000, "Sending");
                    errorMessage = errorMessage + responseBuffer;
                    if (responseBuffer.Contains("ERROR"))
                    {
                        return false;
                    }
                    smsPacket[smsPacketCounter].smsID = ID;
                    // The four characters after "+CMGS:", for example " 12\r", are parsed as
                    // decimal; Convert.ToInt32 accepts the surrounding whitespace.
                    smsPacket[smsPacketCounter].partID = Convert.ToInt32(responseBuffer.Substring(responseBuffer.IndexOf("+CMGS:") + 6, 4));
                    smsPacket[smsPacketCounter].status = 0x02;
                    receiveNow.Reset();
                }
                else if (Message.Length >= 71)
                {
                    // Each part carries a 6-octet header, leaving 134 octets or 67 units. 150
                    // characters give j = 3 with parts of 67, 67 and 16 units; 71 give two parts.
                    int j = (int)Math.Ceiling(Message.Length / 67.0);
                    for (int i = 1; i <= j; i++)
                    {
                        if (i < j)
                        {
                            // 0x8C = 140: 6 header octets plus 67 units of 2 octets; 268 hex
                            // digits are 67 units of 4 digits.
                            pduData.UDL = 0x8C;
                            // Concatenation header: 05 header length, 00 element id, 03 element
                            // length, then ID as reference, the part count and this part's 1-based
                            // number.
                            string head = string.Format("050003{0:X2}{1:X2}{2:X2}", ID, j, i);
                            // DA is a string, so the X2 specifier leaves it unchanged.
                            string pduPacketData =
                                string.Format("{0:X2}{1:X2}{2:X2}{3:X2}{4:X2}{5:X2}{6:X2}{7:X2}{8}{9}{10}",
                                pduData.SCA,
                                pduData.PDUType,
                                pduData.MR,
                                pduData.DA,
                                pduData.PID,
                                pduData.DCS,
                                pduData.VP,
                                pduData.UDL,
                                head,
                                stringMessage.Substring((i - 1) * 268, 268),
                                Char.ConvertFromUtf32(0x1A));// ctrl+Z


                            string responseBuffer = ExecCommand(string.Format("AT+CMGS={0}", ((pduPacketData.Length + 1) >> 1) - 2), 500, "Set CMGS");
                            errorMessage = errorMessage + responseBuffer;
                            if (responseBuffer.Contains("ERROR"))
                            {
                                return false;
                            }

                            responseBuffer = ExecCommand(pduPacketData, 15000, "Sending");
                            errorMessage = errorMessage + responseBuffer;
                            if (responseBuffer.Contains("ERROR"))
                            {
                                return false;
                            }
                            smsPacket[smsPacketCounter].smsID = ID;
                            smsPacket[smsPacketCounter].partID = Convert.ToInt32(responseBuffer.Substring(responseBuffer.IndexOf("+CMGS:") + 6, 4));
                            smsPacket[smsPacketCounter].status = 0x02;
                            receiveNow.Reset();
                            // Only non-final parts advance the counter; the final part stays in
                            // the current slot, and the next SendSMS advances from there.
                            smsPacketCounter++;
                        }
                        else
                        {
                            stringMessage = stringMessage.Substring((i - 1) * 268);
                            // Remaining octets plus 6 header octets: for 150 characters 64 hex
                            // digits remain, so UDL = 32 + 6 = 38 (0x26).
                            pduData.UDL = (byte)((stringMessage.Length >> 1) + 0x06);
                            string head = string.Format("050003{0:X2}{1:X2}{2:X2}", ID, j, i);
                            string pduPacketData =
                                string.Format("{0:X2}{1:X2}{2:X2}{3:X2}{4:X2}{5:X2}{6:X2}{7:X2}{8}{9}{10}",
                                pduData.SCA,
                                pduData.PDUType,
                                pduData.MR,
                                pduData.DA,
                                pduData.PID,
                                pduData.DCS,
                                pduData.VP,
                                pduData.UDL,
                                head,
                                stringMessage,
                                Char.ConvertFromUtf32(0x1A));// ctrl+Z


                            string responseBuffer = ExecCommand(string.Format("AT+CMGS={0}", ((pduPacketData.Length + 1) >> 1) - 2), 500, "Set CMGS");
                            errorMessage = errorMessage + responseBuffer;
                            if (responseBuffer.Contains("ERROR"))
                            {
                                return false;
                            }

                            responseBuffer = ExecCommand(pduPacketData, 15000, "Sending");
                            errorMessage = errorMessage + responseBuffer;
                            if (responseBuffer.Contains("ERROR"))
                            {
                                return false;
                            }
                            smsPacket[smsPacketCounter].smsID = ID;
                            smsPacket[smsPacketCounter].partID = Convert.ToInt32(responseBuffer.Substring(responseBuffer.IndexOf("+CMGS:") + 6, 4));
                            smsPacket[smsPacketCounter].status = 0x02;
                            receiveNow.Reset();

                        }

                    }
                }
                return true;
            }
            catch (Exception ert)
            {
                this.errorMessage = ert.Message;
                return false;
            }
        }
        /// <summary>
        /// Prepares the modem for PDU sending and returns false at the first reply containing
        /// "ERROR"; errorMessage is cleared first and collects every reply. It runs from OpenPort
        /// and before each sendMsg.
        /// </summary>
        public bool config()
        {
            errorMessage = string.Empty;
            string x;
            // Echo off keeps command text out of the replies ReadResponse collects.
            x = ExecCommand("ATE0", 300, "SET CMFG");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return false;
            }
            // PDU mode, which sendMsg's hex PDUs need.
            x = ExecCommand("AT+CMGF=0", 3000, "ATE0");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return false;
            }
            // AT+CNMI=2,1,0,1 makes new messages arrive as notifications and routes the delivery
            // reports handled in ReadResponse, which arrive as "+CDS:" lines.
            x = ExecCommand("AT+CNMI=2,1,0,1", 3000, "SET CNMI");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return false;
            }
            x = ExecCommand("AT+CLIP=1", 3000, "SET CLIP");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return false;
            }
            // AT&W stores the current settings in the modem's profile.
            x = ExecCommand("AT&W", 3000, "SET CNMI");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return false;
            }
            // Supported storages are only queried; the reply just lands in errorMessage.
            x = ExecCommand("AT+CPMS=?", 3000, "SET CNMI");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return false;
            }
            // ME and then SM storage is selected, its unread messages listed and AT+CMGD=1,2
            // issued; the listings go only into errorMessage.
            x = ExecCommand("AT+CPMS=\"ME\"", 3000, "SET CNMI");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return false;
            }
            x = ExecCommand("AT+CMGL=0", 3000, "SET CNMI");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return false;
            }
            x = ExecCommand("AT+CMGD=1,2", 3000, "SET CNMI");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return false;
            }
            x = ExecCommand("AT+CPMS=\"SM\"", 3000, "SET CNMI");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return false;
            }
            x = ExecCommand("AT+CMGL=0", 3000, "SET CNMI");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return false;
            }
            x = ExecCommand("AT+CMGD=1,2", 3000, "SET CNMI");
            errorMessage = errorMessage + x;
            if (x.Contains("ERROR"))
            {
                return false;
            }
            return true;
        }

        
        /// <summary>
        /// Claims the next slot with status 1, encodes phoneNo (exactly 11 digits) with type 81 and
        /// returns sendMsg's result. smsID is both the concatenation reference and the GetSMSStatus
        /// key, so messages in flight need distinct IDs.
        /// </summary>
        public bool SendSMS(string phoneNo, string message, byte smsID)
        {

            smsPacketCounter = smsPacketCounter + 1;
            smsPacket[smsPacketCounter].status = 0x01;
            pduData.DA = convertNo2Hex2(phoneNo);
            return sendMsg(message, smsID);
        }
        public bool IsOpen
        {
            get { return port.IsOpen; }
        }
    }
}

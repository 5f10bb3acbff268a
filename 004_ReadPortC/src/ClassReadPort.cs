/*
 * Wraps one SerialPort: OpenPort builds and opens it from string settings, and funcReadSerial
 * polls it and stores the waiting data in xBufferRead, as text or as spaced hex. The public x
 * fields hold settings that funcReadSerial passes to OpenPort when no port exists yet, so callers
 * set them before polling. isOpen and closePort report on and end the connection.
 */
using System;
using System.Linq;
using System.Text;
using System.IO.Ports;
using System.ComponentModel;

namespace ReadPortC
{
    public class ClassReadPort
    {
        SerialPort sp ;
        [BrowsableAttribute(false)]
        public string xPort;
        [BrowsableAttribute(false)]
        public string xBaudRate;
        [BrowsableAttribute(false)]
        public string xDataBits;
        [BrowsableAttribute(false)]
        public string xParity;
        [BrowsableAttribute(false)]
        public string xStopBits;
        [BrowsableAttribute(false)]
        public string xBufferRead;

        public void OpenPort(string xSerialPort,string xBaudRate,string xDataBits,string xParity,string xStopBits)
        {
            // An empty port name skips everything, keeping any current port as it is.
            if(xSerialPort!="")
            {
                if (sp != null)
                {
                    // The old port is closed before being replaced, so its name is released.
                    if(sp.IsOpen)
                    sp.Close();
                }
          
                sp = new SerialPort(xSerialPort);
                // int.Parse throws on non-numeric text, before Open is reached.
                sp.BaudRate = int.Parse(xBaudRate);
                // Parity codes other than "0", "1" or "2" leave the SerialPort default.
                if (xParity == "0")
                    sp.Parity = Parity.None;
                if (xParity == "2")
                    sp.Parity = Parity.Even;
                if (xParity == "1")
                    sp.Parity = Parity.Odd;
                sp.DataBits = int.Parse(xDataBits);
                if (xStopBits == "1")
                    sp.StopBits = StopBits.One;
                if (xStopBits == "2")
                    sp.StopBits = StopBits.Two;
            
                sp.Open();
            }
        }




        public void funcReadSerial(string xnoeDastgah)
        {
            if (sp != null)
            {
               
                if (sp.IsOpen)
                {
                    if (xnoeDastgah=="Hex")
                    {
                        // In Hex mode an empty input buffer leaves the previous xBufferRead in
                        // place, while text mode overwrites it with an empty string.
                        if (sp.BytesToRead > 0)
                        {
                            int nEdad = sp.BytesToRead;

                            byte[] temp = new byte[nEdad];
                            sp.Read(temp, 0, nEdad);
                            xBufferRead = ByteArrayToHexString(temp);
                        }
                    }
                    else
                    {
                        xBufferRead = sp.ReadExisting();
                    }
                    
                }
            }
            else
            {
                // With no port yet, this call only opens it, and reading starts on the next call.
                OpenPort(xPort,xBaudRate,xDataBits,xParity,xStopBits);
            }
        }
       
        private string ByteArrayToHexString(byte[] data)
        {
            StringBuilder sb = new StringBuilder(data.Length * 3);
            // Use foreach to process each data element.
            foreach (byte b in data)
                sb.Append(Convert.ToString(b, 16).PadLeft(2, '0').PadRight(3, ' '));
            return sb.ToString().ToUpper();
        }

        public void closePort()
        {
            // sp is kept after closing, so later polls find a closed port and neither read nor
            // reopen.
            if (sp != null)
                sp.Close();
        }

        public bool isOpen()
        {
            if (sp != null)
            {

                if (sp.IsOpen)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            else
            {
                return false;
            }
            
        }

      
    }
}

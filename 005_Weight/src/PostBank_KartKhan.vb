''' <summary>
''' Stores card-payment settings as strings through one-line setter subs, then runs a payment on a
''' POS terminal through one of two external libraries. The LAN path connects with the IP address
''' and port, makes a synchronous payment for the amount dated by xDatePey, signals finish, stops
''' the terminal and clears both return codes. The TCP/IP path sets shared library globals and keeps
''' the payment's return code in retCode2.
''' </summary>
Public Class PostBank_KartKhan
    Public xIpAdress As String
    Public xPortNumber As String
    Public xDebitAmount As String
    Public xDatePey As String
    Public xComPort As String
    Public xBudReyte As String
    Public retCode As String
    Public retCode2 As String
    Dim isop As Integer
    Public Sub IpAdress(ByVal IpAdress As String)

        Me.xIpAdress = IpAdress
    End Sub
    Public Sub PortNumber(ByVal PortNumber As String)
        Me.xPortNumber = PortNumber
    End Sub
    Public Sub DebitAmount(ByVal DebitAmount As String)
        Me.xDebitAmount = DebitAmount
    End Sub
    Public Sub DatePey(ByVal DatePey As String)
        Me.xDatePey = DatePey
    End Sub
    Public Sub ComPort(ByVal ComPort As String)
        Me.xComPort = ComPort
    End Sub
    Public Sub BudReyte(ByVal BudReyte As String)
        Me.xBudReyte = BudReyte
    End Sub
    Public Sub POSPC_AsanPARDAKHT()
        Dim PaymentPOS As New PosInterface.PCPos
        ' Integer.Parse throws if PortNumber was never set or isn't numeric.
        PaymentPOS.InitLAN(Me.xIpAdress, Integer.Parse(Me.xPortNumber))
        PaymentPOS.DoSyncPayment(Me.xDebitAmount, "1", "1", CDate(Me.xDatePey))
        PaymentPOS.OnFinish("OK")
        PaymentPOS.Stop()
        Me.retCode = ""
        Me.retCode2 = ""
    End Sub
    Public Sub POSPC_BEHPARDAKHT()
        Dim PaymentPOS As New POS_PC.Transaction
        Me.retCode = ""
        Me.retCode2 = ""
        POS_PC.Globals.POSPC_CommunicationType = "TCP/IP"
        POS_PC.Globals.POSPC_TCPCOMMU_SocketPortNumebr = Me.xPortNumber
        POS_PC.Globals.POSPC_TCPCOMMU_SocketRecTimeout = 30000
        Dim iReturnCode As POS_PC.Transaction.return_codes = PaymentPOS.Payment(Me.xDebitAmount, "1", "1")
        Me.retCode2 = iReturnCode.ToString()
    End Sub
End Class

Option Explicit On
Option Strict Off

Public Class SendSMS
    Public xNumberTell, xSharhSMS, xPortS As String
    Public xPayam As Integer
    Public xPayam2 As String
    Public xIsOpen As Boolean
    Public ID As Byte
    Dim GSMS As New gsmdata.GSMModem
    Public Sub NumberTell(ByVal xNumberTell As String)
        Me.xNumberTell = xNumberTell
    End Sub
    Public Sub SharhSMS(ByVal xSharhSMS As String)
        Me.xSharhSMS = xSharhSMS
    End Sub
    Public Sub SetID(ByVal xID As Integer)
        ' Convert.ToByte throws for values outside 0 to 255.
        Me.ID = Convert.ToByte(xID)
    End Sub
    Public Sub setportS(ByVal xsetportS As String)
        Me.xPortS = "COM" & xsetportS
    End Sub
    Public Sub OpenPort()
        GSMS.OpenPort(Me.xPortS)
    End Sub
    Public Sub ClosePort()
        GSMS.ClosePort()
    End Sub
    Public Sub fIsOpen()
        Me.xIsOpen = GSMS.IsOpen
    End Sub
    Public Sub SMSErsal()
        ' Or evaluates both sides, so config() runs even when the port is already open.
        If GSMS.config() = True Or GSMS.IsOpen = True Then
            Me.xPayam = 0
            Me.xPayam2 = ""
            ' xPayam stays 0 when sending fails, becomes 2 when the status read right after
            ' sending is 2, and 1 otherwise.
            If GSMS.SendSMS(Me.xNumberTell, Me.xSharhSMS, Me.ID) = True Then
                If GSMS.GetSMSStatus(Me.ID) = 2 Then
                    Me.xPayam = 2
                    Me.xPayam2 = ""
                Else
                    Me.xPayam = 1
                    Me.xPayam2 = ""
                End If
            End If
            ' Unless the modem error is DBNull, its text overwrites xPayam2, even after a
            ' successful send.
            If IsDBNull(GSMS.errorMessage) = False Then Me.xPayam2 = GSMS.errorMessage
        Else
            ' Fixed message used when the modem neither configures nor is open.
            Me.xPayam2 = "مودم راه اندازي نشده يا آنتن بسيار ضعيف بوده --مجدد تلاش كنيد"
        End If
    End Sub
    Public Sub DeliveriCheck()
        ' Status can be polled later with the same ID used to send.
        Me.xPayam = GSMS.GetSMSStatus(Me.ID)
    End Sub
End Class

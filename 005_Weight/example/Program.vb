' The weighing program's part: sets the fields and calls the job that the first argument names.
'   light N TEXT                            Cheragh on port "COM" + N
'   pos asan IP PORT AMOUNT DATE | pos beh IP PORT AMOUNT
'   sms N NUMBER TEXT                       SendSMS on port "COM" + N
'   panel nasr|rdin|webone|sarv USER PASS FROM TO TEXT
Module Program
    Sub Main(ByVal args() As String)
        Select Case args(0)
            Case "light"
                Dim light As New Weight.Cheragh
                light.OpenPort(args(1))
                light.SendData(args(2))
                Console.WriteLine("xPort: " & light.xPort & ", isOpen: " & light.isOpen())
                light.closePort()
            Case "pos"
                Dim pos As New Weight.PostBank_KartKhan
                pos.IpAdress(args(2))
                pos.PortNumber(args(3))
                pos.DebitAmount(args(4))
                If args(1) = "asan" Then
                    pos.DatePey(args(5))
                    pos.POSPC_AsanPARDAKHT()
                Else
                    pos.POSPC_BEHPARDAKHT()
                End If
                Console.WriteLine("retCode: " & pos.retCode & ", retCode2: " & pos.retCode2)
            Case "sms"
                Dim sms As New Weight.SendSMS
                sms.setportS(args(1))
                sms.NumberTell(args(2))
                sms.SharhSMS(args(3))
                sms.SetID(1)
                sms.OpenPort()
                sms.fIsOpen()
                sms.SMSErsal()
                sms.DeliveriCheck()
                Console.WriteLine("xIsOpen: " & sms.xIsOpen & ", xPayam: " & sms.xPayam & ", xPayam2: " & sms.xPayam2)
                sms.ClosePort()
            Case "panel"
                Dim panel As New Weight.SendSMSPanel
                panel.xuser(args(2))
                panel.xPass(args(3))
                panel.xShTell(args(4))
                panel.xNumberTell(args(5))
                panel.xSharhSMS(args(6))
                Select Case args(1)
                    Case "nasr" : panel.SendSMSPanelNasrSend()
                    Case "rdin" : panel.SendSMSPanelRdinSend()
                    Case "webone" : panel.SendSMSPanelweboneSend()
                    Case "sarv" : panel.SendSMSPanelSarvSend()
                End Select
                Console.WriteLine("xPayam: " & panel.xPayam & ", xPayam2: " & panel.xPayam2)
        End Select
    End Sub
End Module

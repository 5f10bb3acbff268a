Public Class WeightTests
    <Fact>
    Public Sub CheraghSendsToTheLight()
        Using cable As New SerialCable(Path.Combine(Directory.GetCurrentDirectory(), "COM97"))
            ' The cable's B end is opened as a file to capture what Cheragh writes to port "97".
            Using line As New FileStream(cable.B, FileMode.Open, FileAccess.ReadWrite)
                Dim light As New Cheragh
                light.OpenPort("97")
                Assert.True(light.isOpen())
                light.SendData("G1")
                Dim received(1) As Byte
                Dim count = 0
                ' Read may return fewer bytes than asked for, so the loop keeps reading until both
                ' bytes of "G1" arrive.
                While count < 2
                    count += line.Read(received, count, 2 - count)
                End While
                Assert.Equal("G1", Text.Encoding.ASCII.GetString(received))
                light.closePort()
                Assert.False(light.isOpen())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AsanPardakhtOverLanApprovesAWholeAmountAndThrowsOnAnother()
        Dim pos As New PostBank_KartKhan
        pos.IpAdress("127.0.0.1")
        pos.PortNumber("8888")
        pos.DatePey("2026-12-15")
        pos.DebitAmount("125000")
        pos.POSPC_AsanPARDAKHT()
        Assert.Equal("", pos.retCode)
        ' "abc" is not a whole amount, so the Asan call throws instead of setting retCode.
        pos.DebitAmount("abc")
        Assert.ThrowsAny(Of Exception)(Sub() pos.POSPC_AsanPARDAKHT())
    End Sub

    <Fact>
    Public Sub BehPardakhtOverTcpApprovesAWholeAmountAndDeclinesAnother()
        Dim pos As New PostBank_KartKhan
        pos.IpAdress("127.0.0.1")
        pos.PortNumber("10204")
        pos.DebitAmount("125000")
        pos.POSPC_BEHPARDAKHT()
        Assert.Equal("operation_completed_succesfully", pos.retCode2)
        ' The value given to PortNumber ends up in the shared POS_PC.Globals.
        Assert.Equal("10204", POS_PC.Globals.POSPC_TCPCOMMU_SocketPortNumebr)
        pos.DebitAmount("abc")
        ' Beh reports a bad amount through retCode2 and does not throw.
        pos.POSPC_BEHPARDAKHT()
        Assert.Equal("invalid_amount", pos.retCode2)
    End Sub

    <Fact>
    Public Sub SMSErsalWithNoModemSaysTheModemIsNotStartedOrThatNothingWasSent()
        Dim sms As New SendSMS
        sms.setportS("98")
        sms.OpenPort()
        sms.fIsOpen()
        Assert.False(sms.xIsOpen)
        sms.SMSErsal()
        Assert.StartsWith("مودم راه اندازي نشده", sms.xPayam2)

        Using cable As New SerialCable(Path.Combine(Directory.GetCurrentDirectory(), "COM96"))
            Dim silent As New SendSMS
            silent.setportS("96")
            silent.NumberTell("09123456789")
            silent.SharhSMS("salam")
            silent.OpenPort()
            ' Presetting 2 shows that SMSErsal sets xPayam back to 0 when nothing answers on the
            ' cable.
            silent.xPayam = 2 ' an earlier message's status
            silent.SMSErsal()
            Assert.Equal(0, silent.xPayam)
            Assert.Contains("timed out", silent.xPayam2)
        End Using
    End Sub

    <Fact>
    Public Sub PanelsAreReachedThroughTheProxy()
        Dim server As New SmsPanelStandIn(0)
        Dim text = "بار شما: ۱۲۰۰۰ کیلوگرم & تمام"
        ' Every panel request goes through this proxy, so the server sees each send; the text's
        ' ampersand and Persian digits check that it arrives unchanged.
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", server.Port)
        Dim panel As New SendSMSPanel
        panel.xuser("user")
        panel.xPass("pass")
        panel.xShTell("3000")
        panel.xNumberTell("09123456789")
        panel.xSharhSMS(text)
        panel.SendSMSPanelNasrSend()
        Assert.Equal(2, panel.xPayam)
        Assert.Equal("{""id"":1,""to"":""09123456789"",""text"":""" & text & """}", panel.xPayam2)
        panel.SendSMSPanelRdinSend()
        panel.SendSMSPanelweboneSend()
        ' Received holds one entry per request, in send order, as host, then number, then text.
        Assert.Equal({"sms.panel-one.example: 09123456789: " & text, "sms.webak.ir: 09123456789: " & text, "webone-sms.ir: 09123456789: " & text}, server.Received)
        panel.xSharhSMS("")
        Assert.Throws(Of WebException)(Sub() panel.SendSMSPanelNasrSend())
    End Sub
End Class

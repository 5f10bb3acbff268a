Imports System.IO
Imports System.Net

Public Class SendSMSPanel
    ''' <summary>
    ''' Sender number, recipient, message text and panel login; each send method reads these, so set
    ''' them first through the setter subs.
    ''' </summary>
    Public xNumberTellPanel, xSharhSMSPanel, xShTellPanel, xuserPanel, xPassPanel As String
    Public xPayam As Integer
    Public xPayam2 As String

    Public Sub xNumberTell(ByVal xNumberTell As String)
        Me.xNumberTellPanel = xNumberTell
    End Sub
    Public Sub xSharhSMS(ByVal xSharhSMS As String)
        Me.xSharhSMSPanel = xSharhSMS
    End Sub

    Public Sub xShTell(ByVal xShTell As String)
        Me.xShTellPanel = xShTell
    End Sub

    Public Sub xuser(ByVal xuser As String)
        Me.xuserPanel = xuser
    End Sub
    Public Sub xPass(ByVal xPass As String)
        Me.xPassPanel = xPass
    End Sub

    Private Shared Function EncodeQueryValue(ByVal value As String) As String
        ' Turns Nothing into an empty value and percent-encodes the rest, e.g. "a&b c" becomes
        ' "a%26b%20c", so text can't break the query string.
        Return Uri.EscapeDataString(If(value, ""))
    End Function
    Public Sub SendSMSPanelNasrSend()
        ' Every field, including username and password, travels as a GET query parameter.
        Dim request As WebRequest = WebRequest.Create("http://sms.panel-one.example/webservice/url/send.php?method=sendsms&format=json&from=" + EncodeQueryValue(Me.xShTellPanel) + "&to=" + EncodeQueryValue(Me.xNumberTellPanel) + "&text=" + EncodeQueryValue(Me.xSharhSMSPanel) + "&type=0&username=" + EncodeQueryValue(Me.xuserPanel) + "&password=" + EncodeQueryValue(Me.xPassPanel) + "")
        ' DefaultCredentials supplies the current Windows logon for HTTP authentication; the panel
        ' login itself is in the query.
        request.Credentials = CredentialCache.DefaultCredentials
        ' GetResponse throws a WebException on a failed connection or an error HTTP status, so the
        ' lines below run only after a success status.
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseString As String = reader.ReadToEnd()
        Console.WriteLine(responseString)
        reader.Close()
        response.Close()
        ' xPayam becomes 2 whatever the body says; the service's own result is only in the raw
        ' text kept in xPayam2.
        Me.xPayam = 2
        Me.xPayam2 = responseString
    End Sub

    Public Sub SendSMSPanelRdinSend()
        ' Same request pattern with different parameter names; the response text is only written
        ' to the console.
        Dim request As WebRequest = WebRequest.Create("http://sms.webak.ir/send_via_get/send_sms.php?username=" + EncodeQueryValue(Me.xuserPanel) + "&password=" + EncodeQueryValue(Me.xPassPanel) + "&sender_number=" + EncodeQueryValue(Me.xShTellPanel) + "&receiver_number=" + EncodeQueryValue(Me.xNumberTellPanel) + "&note=" + EncodeQueryValue(Me.xSharhSMSPanel) + "")
        request.Credentials = CredentialCache.DefaultCredentials
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseString As String = reader.ReadToEnd()
        Console.WriteLine(responseString)
        reader.Close()
        response.Close()
    End Sub

    Public Sub SendSMSPanelSarvSend()
        Dim SMSPanel As New PanelSarvPayamak.SendSarvSms
        ' Argument order here is user, password, recipient, sender, text.
        SMSPanel.SendPayam(Me.xuserPanel, Me.xPassPanel, Me.xNumberTellPanel, Me.xShTellPanel, Me.xSharhSMSPanel)
        Me.xPayam = 2
        Me.xPayam2 = CStr(SMSPanel.mok)
        ' Shows the result in a message box, which blocks until dismissed.
        MessageBox.Show(Me.xPayam2)
    End Sub

    Public Sub SendSMSPanelweboneSend()
        ' Same as the method above except for the host and parameter names.
        Dim request As WebRequest = WebRequest.Create("http://webone-sms.ir/SMSInOutBox/SendSms?username=" + EncodeQueryValue(Me.xuserPanel) + "&password=" + EncodeQueryValue(Me.xPassPanel) + "&from=" + EncodeQueryValue(Me.xShTellPanel) + "&to=" + EncodeQueryValue(Me.xNumberTellPanel) + "&text=" + EncodeQueryValue(Me.xSharhSMSPanel) + "")
        request.Credentials = CredentialCache.DefaultCredentials
        Dim response As WebResponse = request.GetResponse()
        Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
        Dim dataStream As Stream = response.GetResponseStream()
        Dim reader As New StreamReader(dataStream)
        Dim responseString As String = reader.ReadToEnd()
        Console.WriteLine(responseString)
        reader.Close()
        response.Close()
    End Sub
End Class

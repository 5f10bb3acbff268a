Imports System
Imports System.IO.Ports
Public Class Cheragh
    Private comport As New SerialPort
    Public ReadData As String = ""
    Dim Port As String = ""
    Public xPort As String
    Public Sub New()
        comport = New SerialPort()
        AddHandler comport.DataReceived, AddressOf comPort_DataReceived
    End Sub

    ''' <summary>
    ''' Raised by SerialPort on a background thread; each call replaces ReadData with the bytes
    ''' buffered so far, so it holds only the latest chunk.
    ''' </summary>
    Private Sub comPort_DataReceived(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs)
        ReadData = comport.ReadExisting
    End Sub

    Public Sub OpenPort(ByVal Port As String)
        ' Takes the bare number, so "3" gives the port name COM3.
        xPort = "COM" + Port
        comport.BaudRate = 1200
        comport.DataBits = 8
        comport.StopBits = "2"
        comport.Parity = Parity.None
        comport.PortName = xPort
        Try
            comport.Open()
        Catch ex As Exception
            ' A failed open only shows the message; the port stays closed, which isOpen reports.
            MsgBox(ex.Message)
        End Try
    End Sub
    Public Sub SendData(ByVal Data As String)
        comport.Write(Data)
    End Sub
    Public Function isOpen() As Boolean
        Return comport.IsOpen
    End Function
    Public Sub closePort()
        comport.Close()
    End Sub
End Class

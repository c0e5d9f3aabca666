Imports System.Configuration
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

' Runs under a display (xvfb-run), where the library's message boxes show as they do for a user.
' xunit makes a new instance for each test, so each gets its own listener and sender.
Public Class NET_SenderTests
    Implements IDisposable

    ' The receiving end, on the address and port that App.config gives.
    Private ReadOnly Listener As New TcpListener(IPAddress.Parse(ConfigurationManager.AppSettings("IP")), CInt(ConfigurationManager.AppSettings("PORT")))
    Private ReadOnly Sender1 As New TCP_SENDER1.NET_Sender

    Public Sub New()
        Listener.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Sender1.Abort()
        Listener.Stop()
    End Sub

    ' Start and TCP_Connect as Form1 calls them; returns the stream that the listener accepted.
    Private Function Connect() As NetworkStream
        Assert.Equal(0, Sender1.Start)
        Assert.Equal(0, Sender1.TCP_Connect())
        Dim Stream = Listener.AcceptTcpClient().GetStream()
        Stream.ReadTimeout = 5000
        Return Stream
    End Function

    <Fact> Public Sub StartWithGoodSettingsReturnsZero()
        Assert.Equal(0, Sender1.Start)
    End Sub

    <Fact> Public Sub ConnectReachesTheListener()
        Assert.True(Connect().CanRead)
    End Sub

    <Fact> Public Sub WriteSendsFourLittleEndianBytes()
        Dim Stream = Connect()
        Assert.Equal(0, Sender1.TCP_Write(1))
        Assert.Equal(0, Sender1.TCP_Write(258))
        Dim Received(7) As Byte
        Dim Count = 0
        Do While Count < 8
            Count += Stream.Read(Received, Count, 8 - Count)
        Loop
        Assert.Equal(New Byte() {1, 0, 0, 0, 2, 1, 0, 0}, Received)
    End Sub

    <Fact> Public Sub AbortClosesTheLink()
        Dim Stream = Connect()
        Sender1.Abort()
        Assert.Equal(0, Stream.Read(New Byte(3) {}, 0, 4))
        Assert.Equal(1, Sender1.TCP_Write(1))
    End Sub

    <Fact> Public Sub ConnectAndWriteOutOfOrderReturnOne()
        Assert.Equal(1, Sender1.TCP_Connect())
        Assert.Equal(1, Sender1.TCP_Write(1))
    End Sub

    ' Mono's RefreshSection reloads nothing, so each case runs Start in an AppDomain of its own
    ' whose configuration file holds the case's IP and PORT. A timer closes the error box as OK would.
    Private Shared Sub StartInThisDomain()
        Dim Closer As New Windows.Forms.Timer With {.Interval = 500, .Enabled = True}
        AddHandler Closer.Tick, Sub() If Windows.Forms.Application.OpenForms.Count > 0 Then Windows.Forms.Application.OpenForms(0).Close()
        AppDomain.CurrentDomain.SetData("Result", New TCP_SENDER1.NET_Sender().Start)
    End Sub

    Private Function StartWith(ByVal IP As String, ByVal Port As String) As Object
        Dim Setup As New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = IO.Path.GetTempFileName()}
        IO.File.WriteAllText(Setup.ConfigurationFile, "<configuration><appSettings><add key=""IP"" value=""" & IP & """/><add key=""PORT"" value=""" & Port & """/></appSettings></configuration>")
        Dim Domain = AppDomain.CreateDomain("Settings", Nothing, Setup)
        Try
            Domain.DoCallBack(AddressOf StartInThisDomain)
            Return Domain.GetData("Result")
        Finally
            AppDomain.Unload(Domain)
            IO.File.Delete(Setup.ConfigurationFile)
        End Try
    End Function

    <Fact> Public Sub StartReturnsTheCodeOfEachSettingsRule()
        Assert.Equal(2, StartWith("", "8080"))
        Assert.Equal(3, StartWith("abc", "8080"))
        Assert.Equal(3, StartWith("127.0.0.1", "0"))
        Assert.Equal(0, StartWith("9.0.0.1", "8080"))
        Assert.Equal(4, StartWith("299.0.0.1", "8080"))
    End Sub

End Class

' Reads a server IP address and port from the application settings, opens a TCP connection to it
' and sends 32-bit integers, exposed as a COM class. The calls must go in order: Start checks the
' settings and creates the client, TCP_Connect connects and wraps the stream in a writer,
' TCP_Write sends values, and Abort closes and clears both. Config, TcpClient and NetWriter carry
' state from one call to the next. Each method returns 0 on success and a nonzero code otherwise,
' and most failures also show a message box.
Imports System.Net
Imports System.Net.Sockets


<ComClass("D101D812-18B5-423D-844D-9BEB2B25DD83", "D3DB7A52-922E-431C-9EF7-BFB5AFAB0040", "7DD0A857-B4CE-4EAE-BF45-B975194BCD97")> _
Public Class NET_Sender

    Public Event MyEvent As EventHandler
    ''' <summary>
    ''' The pattern has no anchors, so IsMatch also accepts text that only contains such a group.
    ''' Parts such as 299 also match, so IPAddress.Parse in Start makes the final check, and its
    ''' failure gives code 4.
    ''' </summary>
    Private ValidIP As Text.RegularExpressions.Regex = _
New Text.RegularExpressions.Regex( _
"[1-2]?\d{1,2}\.[1-2]?\d{1,2}\.[1-2]?\d{1,2}\.[1-2]?\d{1,2}")

    Dim ClientIP As IPAddress
    Dim TcpClient As TcpClient     'коннектор на стороне клиента
    ''' <summary>
    ''' TCP_Write treats Nothing here as not connected; only TCP_Connect sets it and only Abort
    ''' clears it.
    ''' </summary>
    Dim NetWriter As IO.BinaryWriter
    Dim Config As Specialized.NameValueCollection
    '-------------------------------------
    Public Function Hello(Optional ByVal b As String = "") As Object
        ' ServiceNotification lets the box appear even when the calling thread has no window of
        ' its own; the function returns Nothing.
        System.Windows.Forms.MessageBox.Show(b + vbCrLf + "Поток : " + AppDomain.GetCurrentThreadId.ToString + _
        ". Thread Apartment State: " + Threading.Thread.CurrentThread.ApartmentState.ToString, "NET_Sender", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.ServiceNotification)
    End Function
    '-------------------------------------
    Public Function Start() As Object
        Dim e As Exception
        ' Count is 0 when the appSettings section of the host's configuration file is absent or
        ' empty.
        Config = System.Configuration.ConfigurationSettings.AppSettings
        ' Return codes: 0 ready, 1 no settings, 2 key missing, 3 key invalid, 4 client or address
        ' failed. Codes 1 to 3 come back after the error box, also when showing it throws.
        If Config.Count = 0 Then
            Try
                System.Windows.Forms.MessageBox.Show("Ошибка. Нет файла конфигурации " + vbCrLf + AppDomain.CurrentDomain.SetupInformation.ConfigurationFile + vbCrLf + _
                    "в каталоге " + vbCrLf + AppDomain.CurrentDomain.SetupInformation.ApplicationBase, "NET_Sender", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.ServiceNotification)
            Catch e
            End Try
            Return 1
        ElseIf Len(Config("IP")) = 0 Or Len(Config("PORT")) = 0 Then
            Try
                System.Windows.Forms.MessageBox.Show("Ошибка. В файле конфигурации " + vbCrLf + AppDomain.CurrentDomain.SetupInformation.ConfigurationFile + vbCrLf + _
                    "в каталоге " + vbCrLf + AppDomain.CurrentDomain.SetupInformation.ApplicationBase + vbCrLf + _
                    "Нет ключей - ""IP"" или ""PORT"" ", "NET_Sender", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.ServiceNotification)
            Catch e
            End Try
            Return 2
        Else
            ' Val reads only the leading number, so "8080abc" gives 8080 and passes, while "abc"
            ' gives 0 and is rejected.
            If Me.ValidIP.IsMatch(Config("IP")) And Val(Config("PORT")) > 0 And Val(Config("PORT")) <= 65535 Then
                Try
                    TcpClient = New TcpClient
                    ClientIP = System.Net.IPAddress.Parse(Config("IP"))
                    Return 0
                Catch e
                    Return 4
                End Try
            Else
                Try
                    System.Windows.Forms.MessageBox.Show("Ошибка. В файле конфигурации " + vbCrLf + AppDomain.CurrentDomain.SetupInformation.ConfigurationFile + vbCrLf + _
                           "в каталоге " + vbCrLf + AppDomain.CurrentDomain.SetupInformation.ApplicationBase + vbCrLf + _
                           "Неверно заданы ключи - ""IP"" или ""PORT"" ", "NET_Sender", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.ServiceNotification)
                Catch e
                End Try
                Return 3
            End If
        End If
    End Function
    '-------------------------------------
    Public Function TCP_Connect() As Object
        ' Without a successful Start, or after Abort, this returns 1 silently and never reaches
        ' Config.
        If TcpClient Is Nothing Then Return 1
        Dim NetStream As NetworkStream
        Try
            ' The address and port are read again from the settings, not taken from ClientIP.
            TcpClient.Connect(System.Net.IPAddress.Parse(Config("IP")), CInt(Val(Config("PORT"))))
            NetStream = TcpClient.GetStream
            ' The writer owns the network stream, so closing the writer in Abort also closes the
            ' stream.
            NetWriter = New IO.BinaryWriter(NetStream)
            Return 0
        Catch e As Exception
            System.Windows.Forms.MessageBox.Show("Ошибка коннекта в порт TCP/IP " + Config("IP") + ":" + Config("Port") + vbCrLf + e.Message + vbCrLf + "Поток : " + AppDomain.GetCurrentThreadId.ToString + _
                        ". Thread Apartment State: " + Threading.Thread.CurrentThread.ApartmentState.ToString, "NET_Sender", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1, System.Windows.Forms.MessageBoxOptions.ServiceNotification)
            Return 1
        End Try
    End Function
    '-------------------------------------
    Public Function TCP_Write(Optional ByVal Value As Integer = 0) As Object
        If NetWriter Is Nothing Then Return 1
        Try
            ' An Integer is written as four bytes, least significant first, so 1 is sent as 01 00
            ' 00 00.
            NetWriter.Write(Value)
            Return 0
        Catch e As Exception
            ' Unlike the other methods, this box uses MsgBox without the service-notification
            ' option.
            MsgBox("Ошибка записи в порт TCP/IP " + Config("IP") + ":" + Config("Port") + vbCrLf + e.Message + vbCrLf + "Поток : " + AppDomain.GetCurrentThreadId.ToString + _
                        ". Thread Apartment State: " + Threading.Thread.CurrentThread.ApartmentState.ToString)
            Return 1
        End Try
    End Function
    '-------------------------------------
    Public Sub Abort()
        ' Each reference is closed and then set to Nothing, so Abort can be called again safely,
        ' and later connects or writes return 1 until Start runs again.
        If TcpClient Is Nothing Then
        Else
            TcpClient.Close()
            TcpClient = Nothing
        End If
        If NetWriter Is Nothing Then
        Else
            NetWriter.Close()
            NetWriter = Nothing
        End If
    End Sub

End Class

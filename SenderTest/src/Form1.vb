''' <summary>
''' Test form that drives a TCP_SENDER1.NET_Sender through start, connect, write and stop, enabling
''' each button only after the previous step succeeds; any call returning above zero counts as
''' failure and shows a message box.
''' </summary>
Public Class Form1
    Dim Sender1 As TCP_SENDER1.NET_Sender
    ''' <summary>
    ''' Counter sent by btWrite; btStop never resets it, so numbering continues across restarts.
    ''' </summary>
    Dim I As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub btStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btStart.Click
        ' Each Start click creates a new sender, replacing any earlier one.
        Sender1 = New TCP_SENDER1.NET_Sender

        Sender1.Hello("Тест TCP/IP передатчика.")

        If Sender1.Start > 0 Then
            MsgBox("Не получилось инициализировать передатчик.")
        Else
            btConnect.Enabled = True
        End If

    End Sub


    Private Sub btConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConnect.Click
        If Sender1.TCP_Connect() > 0 Then
            MsgBox("Не получилось приконнектится.")
        Else
            btStart.Enabled = False
            btWrite.Enabled = True
            btConnect.Enabled = False
            btStop.Enabled = True
        End If
    End Sub

    Private Sub btWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btWrite.Click

        ' The third click, for example, shows 3 and sends 3.
        I = I + 1
        TextBox1.Text = I

        If Sender1.TCP_Write(I) > 0 Then
            MsgBox("Не получилось передать данные.")
        End If

    End Sub

    Private Sub btStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btStop.Click
        Sender1.Abort()

        ' Only Start is left enabled, so a fresh sender is created before the next connect.
        btStart.Enabled = True
        btStop.Enabled = False
        btConnect.Enabled = False
        btWrite.Enabled = False
    End Sub

End Class

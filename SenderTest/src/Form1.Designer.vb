Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents btStart As System.Windows.Forms.Button
    Friend WithEvents btConnect As System.Windows.Forms.Button
    Friend WithEvents btWrite As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents btStop As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btStart = New System.Windows.Forms.Button()
        Me.btConnect = New System.Windows.Forms.Button()
        Me.btWrite = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.btStop = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btStart
        '
        Me.btStart.Location = New System.Drawing.Point(16, 8)
        Me.btStart.Name = "btStart"
        Me.btStart.Size = New System.Drawing.Size(136, 24)
        Me.btStart.TabIndex = 0
        Me.btStart.Text = "Start"
        '
        'btConnect
        '
        Me.btConnect.Enabled = False
        Me.btConnect.Location = New System.Drawing.Point(16, 48)
        Me.btConnect.Name = "btConnect"
        Me.btConnect.Size = New System.Drawing.Size(136, 24)
        Me.btConnect.TabIndex = 1
        Me.btConnect.Text = "Connect"
        '
        'btWrite
        '
        Me.btWrite.Enabled = False
        Me.btWrite.Location = New System.Drawing.Point(16, 88)
        Me.btWrite.Name = "btWrite"
        Me.btWrite.Size = New System.Drawing.Size(136, 24)
        Me.btWrite.TabIndex = 2
        Me.btWrite.Text = "Write"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(16, 176)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(136, 20)
        Me.TextBox1.TabIndex = 3
        Me.TextBox1.Text = "0"
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btStop
        '
        Me.btStop.Enabled = False
        Me.btStop.Location = New System.Drawing.Point(16, 128)
        Me.btStop.Name = "btStop"
        Me.btStop.Size = New System.Drawing.Size(136, 24)
        Me.btStop.TabIndex = 4
        Me.btStop.Text = "Stop"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 160)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Передаем в сеть"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(168, 213)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.btStop, Me.TextBox1, Me.btWrite, Me.btConnect, Me.btStart})
        Me.Name = "Form1"
        Me.Text = "TCP_SENDER"
        Me.ResumeLayout(False)

    End Sub

End Class

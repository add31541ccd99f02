<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SerialPortCommunication
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.txtReceiveMessage = New System.Windows.Forms.TextBox()
        Me.txtSendMessage = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnPortClose = New System.Windows.Forms.Button()
        Me.btnPortOpen = New System.Windows.Forms.Button()
        Me.cmbBaudRate = New System.Windows.Forms.ComboBox()
        Me.cmbPortNumber = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnSend)
        Me.GroupBox2.Controls.Add(Me.txtReceiveMessage)
        Me.GroupBox2.Controls.Add(Me.txtSendMessage)
        Me.GroupBox2.Location = New System.Drawing.Point(21, 213)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(350, 336)
        Me.GroupBox2.TabIndex = 33
        Me.GroupBox2.TabStop = False
        '
        'btnSend
        '
        Me.btnSend.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnSend.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSend.Location = New System.Drawing.Point(240, 37)
        Me.btnSend.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(88, 35)
        Me.btnSend.TabIndex = 18
        Me.btnSend.Text = "Send"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'txtReceiveMessage
        '
        Me.txtReceiveMessage.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold)
        Me.txtReceiveMessage.Location = New System.Drawing.Point(23, 96)
        Me.txtReceiveMessage.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.txtReceiveMessage.Multiline = True
        Me.txtReceiveMessage.Name = "txtReceiveMessage"
        Me.txtReceiveMessage.ReadOnly = True
        Me.txtReceiveMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtReceiveMessage.Size = New System.Drawing.Size(305, 218)
        Me.txtReceiveMessage.TabIndex = 15
        '
        'txtSendMessage
        '
        Me.txtSendMessage.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold)
        Me.txtSendMessage.Location = New System.Drawing.Point(23, 37)
        Me.txtSendMessage.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.txtSendMessage.Name = "txtSendMessage"
        Me.txtSendMessage.Size = New System.Drawing.Size(199, 28)
        Me.txtSendMessage.TabIndex = 19
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnPortClose)
        Me.GroupBox1.Controls.Add(Me.btnPortOpen)
        Me.GroupBox1.Controls.Add(Me.cmbBaudRate)
        Me.GroupBox1.Controls.Add(Me.cmbPortNumber)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(21, 29)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.GroupBox1.Size = New System.Drawing.Size(350, 176)
        Me.GroupBox1.TabIndex = 34
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "串口设置"
        '
        'btnPortClose
        '
        Me.btnPortClose.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnPortClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPortClose.Location = New System.Drawing.Point(209, 110)
        Me.btnPortClose.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.btnPortClose.Name = "btnPortClose"
        Me.btnPortClose.Size = New System.Drawing.Size(119, 36)
        Me.btnPortClose.TabIndex = 5
        Me.btnPortClose.Text = "关闭"
        Me.btnPortClose.UseVisualStyleBackColor = True
        '
        'btnPortOpen
        '
        Me.btnPortOpen.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnPortOpen.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPortOpen.Location = New System.Drawing.Point(18, 110)
        Me.btnPortOpen.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.btnPortOpen.Name = "btnPortOpen"
        Me.btnPortOpen.Size = New System.Drawing.Size(119, 36)
        Me.btnPortOpen.TabIndex = 4
        Me.btnPortOpen.Text = "打开"
        Me.btnPortOpen.UseVisualStyleBackColor = True
        '
        'cmbBaudRate
        '
        Me.cmbBaudRate.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cmbBaudRate.FormattingEnabled = True
        Me.cmbBaudRate.Items.AddRange(New Object() {"115200", "57600", "38400", "19200", "9600"})
        Me.cmbBaudRate.Location = New System.Drawing.Point(18, 64)
        Me.cmbBaudRate.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.cmbBaudRate.Name = "cmbBaudRate"
        Me.cmbBaudRate.Size = New System.Drawing.Size(119, 29)
        Me.cmbBaudRate.TabIndex = 3
        Me.cmbBaudRate.Text = "9600"
        '
        'cmbPortNumber
        '
        Me.cmbPortNumber.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cmbPortNumber.FormattingEnabled = True
        Me.cmbPortNumber.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.cmbPortNumber.Location = New System.Drawing.Point(209, 64)
        Me.cmbPortNumber.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.cmbPortNumber.Name = "cmbPortNumber"
        Me.cmbPortNumber.Size = New System.Drawing.Size(119, 29)
        Me.cmbPortNumber.TabIndex = 1
        Me.cmbPortNumber.Text = "3"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(205, 34)
        Me.Label4.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 21)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "串口号"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(14, 34)
        Me.Label3.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 21)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "波特率"
        '
        'SerialPortCommunication
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(393, 570)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "SerialPortCommunication"
        Me.Text = "通信助手"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents btnSend As Button
    Friend WithEvents txtReceiveMessage As TextBox
    Friend WithEvents txtSendMessage As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnPortClose As Button
    Friend WithEvents btnPortOpen As Button
    Friend WithEvents cmbBaudRate As ComboBox
    Friend WithEvents cmbPortNumber As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
End Class

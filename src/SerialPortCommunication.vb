' Opens, probes and closes the serial port held by BasicDemo, and exchanges text commands ending
' in a carriage return with the device on it. Opening tries either the typed port or, in
' auto-search mode, every port the system reports at 9600 baud. It keeps the first port whose
' reply to "POS" starts with "POS". Each exchange writes, sleeps a fixed delay, then reads
' whatever has arrived. Port state is shared with BasicDemo, whose status box and port control
' group change together with this form's close button and send group.
Imports System.IO.Ports
Imports System.Threading
Public Class SerialPortCommunication

    ''' <summary>
    ''' Selects the first port entry and the fifth baud rate entry, and keeps the send controls
    ''' disabled unless the shared port is already open.
    ''' </summary>
    Private Sub SerialPortCommunication_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtReceiveMessage.Text = ""
        cmbPortNumber.SelectedIndex = 0
        cmbBaudRate.SelectedIndex = 4
        If BasicDemo.SerialPort1.IsOpen = False Then
            btnPortClose.Enabled = False
            GroupBox2.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Null sender and args are passed because btnSend_Click never reads them.
    ''' </summary>
    Private Sub txtSendMessage_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSendMessage.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnSend_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Bytes that arrive after the 500 ms sleep stay buffered and show up after the next send. A
    ''' failed write is reported and a read is still attempted.
    ''' </summary>
    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click

        Dim rxStr As String
        Dim waitTime = 500

        If BasicDemo.SerialPort1.IsOpen = False Then
            MessageBox.Show("Port could not open.", "Attention", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return
        End If

        Try
            BasicDemo.SerialPort1.Write(txtSendMessage.Text & vbCr)
            Thread.Sleep(waitTime)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

        Try
            rxStr = BasicDemo.SerialPort1.ReadExisting()
            If rxStr.Length > 0 Then
                txtReceiveMessage.Text &= rxStr & vbCrLf
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub


    Friend Sub btnPortOpen_Click(sender As Object, e As EventArgs) Handles btnPortOpen.Click
        If BasicDemo.SerialPort1.IsOpen = True Then
            MessageBox.Show("Port already open.", "Attention", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return
        End If

        If cmbPortNumber.Text = "" Then
            MessageBox.Show("Please input 'Port Number'. ", "Attention", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return
        End If

        If cmbBaudRate.Text = "" Then
            MessageBox.Show("Please input 'Baud Rate'. ", "Attention", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return
        End If
        ' A one-element array lets the typed port, for example "3" giving "COM3", share the loop
        ' used for auto-search.
        Dim portName(0) As String
        portName(0) = ("COM" & cmbPortNumber.Text)
        If BasicDemo.AutoSearchToolStripMenuItem.Checked = True Then
            cmbBaudRate.Text = "9600"
            portName = System.IO.Ports.SerialPort.GetPortNames()
        End If
        For Each pn As String In portName
            ' Closes first because the previous candidate is still open after a failed probe.
            BasicDemo.SerialPort1.Close()
            With BasicDemo.SerialPort1
                .PortName = pn
                .BaudRate = cmbBaudRate.Text
                .DataBits = 8
                .Parity = IO.Ports.Parity.None
                .StopBits = IO.Ports.StopBits.One
            End With

            ' Any failure on a candidate is swallowed and the next port is tried. This includes a
            ' Nothing reply or one shorter than three characters, which makes Substring throw.
            Try
                BasicDemo.SerialPort1.Open()
                Dim retStr = commandSend("POS")
                If (retStr.Substring(0, 3) = "POS") Then
                    BasicDemo.txtPortStatus.Text = "OPEN ON " & pn
                    BasicDemo.txtPortStatus.BackColor = Color.LimeGreen
                    BasicDemo.GroupBoxPortControl.Enabled = True
                    btnPortClose.Enabled = True
                    GroupBox2.Enabled = True
                    Return
                End If

            Catch ex As Exception

            End Try
        Next

        ' Reached only when no candidate answered, so the last port tried is closed.
        BasicDemo.SerialPort1.Close()
        MessageBox.Show("未检测到串口")
    End Sub

    ''' <summary>
    ''' Pending input and output are discarded before closing. The shared controls are disabled even
    ''' when the port was already closed.
    ''' </summary>
    Friend Sub btnPortClose_Click(sender As Object, e As EventArgs) Handles btnPortClose.Click
        If BasicDemo.SerialPort1.IsOpen = True Then
            BasicDemo.SerialPort1.DiscardInBuffer()
            BasicDemo.SerialPort1.DiscardOutBuffer()
            BasicDemo.SerialPort1.Close()
            BasicDemo.SerialPort1.Dispose()
            BasicDemo.txtPortStatus.Text = "CLOSE"
            BasicDemo.txtPortStatus.BackColor = SystemColors.Control
        End If
        BasicDemo.GroupBoxPortControl.Enabled = False
        btnPortClose.Enabled = False
        GroupBox2.Enabled = False
    End Sub

    ''' <summary>
    ''' A newWaitTime of -1 keeps the default 500 ms, so commandSend("POS", 100) waits 100 ms.
    ''' Returns Nothing when the port is closed, when nothing arrived or when the read fails. If the
    ''' write throws, the sleep is skipped but the read still runs.
    ''' </summary>
    Friend Function commandSend(command As String, Optional newWaitTime As Integer = -1) As String
        Dim waitTime = 500
        If newWaitTime <> -1 Then
            waitTime = newWaitTime
        End If
        If BasicDemo.SerialPort1.IsOpen = False Then
            MessageBox.Show("Port could not open.", "Attention", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return Nothing
        End If

        Try
            BasicDemo.SerialPort1.Write(command & vbCr)
            Thread.Sleep(waitTime)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

        Dim rxStr As String
        Try
            rxStr = BasicDemo.SerialPort1.ReadExisting()
            If rxStr.Length > 0 Then
                Return rxStr
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

        Return Nothing
    End Function

End Class

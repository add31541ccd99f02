Imports System.IO
Imports System.Reflection

''' <summary>Port open and close, the assistant, jog, presets, the scan and one key start, on the stage stand-in,
''' which tests/run.sh starts (time scale 40).</summary>
Public Class StageTests

    ''' <summary>Sends a command to the stage through the program's own commandSend.</summary>
    Private Shared Function Stage(ByVal app As App, ByVal command As String) As String
        ' Uses the default instance of the SerialPortCommunication form, so the command goes
        ' through the same sending code the program uses.
        Return app.Read(Function() Global.BasicDemo.My.MyProject.Forms.SerialPortCommunication.commandSend(command))
    End Function

    Private Shared Function Position(ByVal app As App) As Integer
        ' The reply reads "POS " followed by eight hex digits, taken from index 4. For example,
        ' "POS 0000000A" gives 10, and "FFFFFFFF" gives -1 as a signed 32-bit value.
        Return Convert.ToInt32(Stage(app, "POS").Substring(4, 8), 16)
    End Function

    Private Shared Sub OpenPort(ByVal app As App, ByVal autoSearch As Boolean)
        app.Run(Sub()
                    ' The auto-search setting chooses the port. Unchecked finds the stage on COM3,
                    ' while checked finds it on /dev/ttyS0.
                    app.Form.AutoSearchToolStripMenuItem.Checked = autoSearch
                    app.Form.openPortToolStripMenuItem.PerformClick()
                End Sub)
    End Sub

    <Fact>
    Public Sub OpenPortFindsTheStageOnComOrByAutoSearchAndClosePortClosesIt()
        Using app As New App()
            Dim f = app.Form
            OpenPort(app, False)
            Assert.Equal("OPEN ON COM3", app.Read(Function() f.txtPortStatus.Text))
            Assert.True(app.Read(Function() f.txtPortStatus.BackColor = Color.LimeGreen AndAlso f.GroupBoxPortControl.Enabled AndAlso f.closePortToolStripMenuItem.Enabled))
            app.Run(Sub() f.closePortToolStripMenuItem.PerformClick())
            Assert.Equal("CLOSE", app.Read(Function() f.txtPortStatus.Text))
            ' Closing the port also disables the port control group.
            Assert.False(app.Read(Function() f.SerialPort1.IsOpen OrElse f.GroupBoxPortControl.Enabled))
            OpenPort(app, True)
            Assert.Equal("OPEN ON /dev/ttyS0", app.Read(Function() f.txtPortStatus.Text))
            Assert.Empty(app.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub OpenPortWithNoStageAnsweringSaysNoPortFound()
        Using app As New App()
            ' Moving the COM3 file away means nothing answers on that port. Finally restores the
            ' file even if opening throws, so later tests still find it.
            File.Move("COM3", "COM3.away")
            Try
                OpenPort(app, False)
            Finally
                File.Move("COM3.away", "COM3")
            End Try
            ' Exactly one message box appears, and the status stays CLOSE.
            Assert.Equal({"未检测到串口"}, app.Shown)
            Assert.Equal("CLOSE", app.Read(Function() app.Form.txtPortStatus.Text))
        End Using
    End Sub

    <Fact>
    Public Sub TheAssistantShowsTheStagesReplyToATypedCommand()
        Using app As New App()
            app.Run(Sub() app.Form.SerialPortToolStripMenuItem.PerformClick())
            ' The assistant is the first visible SerialPortCommunication among the open forms,
            ' fetched through WaitFor.
            Dim assistant = App.WaitFor(Function() Application.OpenForms.OfType(Of Global.BasicDemo.SerialPortCommunication).FirstOrDefault(Function(d) d.Visible))
            app.Run(Sub() assistant.btnPortOpen.PerformClick())
            Assert.True(app.Read(Function() assistant.GroupBox2.Enabled AndAlso assistant.btnPortClose.Enabled))
            app.Run(Sub() assistant.txtSendMessage.Text = "POS")
            ' Pressing Enter in the send box is what sends the typed command. The reply echoes
            ' POS, eight uppercase hex digits, then CR, CR, LF.
            app.Raise(assistant.txtSendMessage, "KeyDown", New KeyEventArgs(Keys.Enter))
            Assert.Matches("^POS [0-9A-F]{8}\r\r\n$", app.Read(Function() assistant.txtReceiveMessage.Text))
            Assert.Empty(app.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub HoldingForwardJogsTheStageUntilReleased()
        Using app As New App()
            Dim f = app.Form
            OpenPort(app, False)
            ' The stage is sent to absolute position 0, then the test waits up to 20000 for the
            ' SPD reply to show 0 in its first field, so jogging starts at rest from 0.
            Stage(app, "PAB 0")
            App.WaitFor(Function() Stage(app, "SPD").StartsWith("SPD        0,"), 20000)
            app.Mouse(f.ButtonForward, "MouseDown", 5, 5)
            Dim held As Integer = Position(app)
            ' A positive reading that is still rising on a second read shows the stage keeps
            ' moving while the button is held.
            Assert.True(held > 0 AndAlso Position(app) > held)
            app.Mouse(f.ButtonForward, "MouseUp", 5, 5)
            Dim released As Integer = Position(app)
            ' Two equal readings after MouseUp show the motion stopped on release.
            Assert.Equal(released, Position(app))
            Assert.Empty(app.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub APresetFillsTheScanAndAnotherCountClearsIt()
        Using app As New App()
            Dim f = app.Form
            app.OpenCamera()
            app.Run(Sub() f.ButtonStartGrabbing.PerformClick())
            app.Run(Sub() f.RadioButton375.Checked = True)
            ' The 375 preset fills the count, speed 1200 and start position -76500.
            Assert.Equal({"375", "1200", "-76500"}, app.Read(Function() {f.textboxsaveImgNum.Text, f.textboxSpeed.Text, f.textboxStartPOS.Text}))
            ' Typing any other count unchecks the preset.
            app.Run(Sub() f.textboxsaveImgNum.Text = "5")
            Assert.False(app.Read(Function() f.RadioButton375.Checked))
            Assert.Empty(app.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub StartCaptureHomesMovesToTheStartAndSavesTheSetNumberOfFrames()
        ' A random temporary folder receives the images, and Finally deletes it even when an
        ' assertion fails.
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Try
            Using app As New App()
                Dim f = app.Form
                app.OpenCamera()
                app.Run(Sub()
                            f.ButtonStartGrabbing.PerformClick()
                            f.btnStartCapture.PerformClick()
                        End Sub)
                ' Starting a capture before the port is open only shows this message.
                Assert.Equal({"Port could not open."}, app.Shown)
                OpenPort(app, False)
                app.Clear()
                ' With no preset chosen, the position and speed boxes are empty, so the first
                ' message appears.
                app.Run(Sub() f.btnStartCapture.PerformClick())
                app.Run(Sub()
                            f.RadioButton375.Checked = True
                            ' Clearing the count after choosing the preset makes the second
                            ' identical message appear.
                            f.textboxsaveImgNum.Text = ""
                            f.btnStartCapture.PerformClick()
                        End Sub)
                Assert.Equal({"please input the POS and SPEED !", "please input the POS and SPEED !"}, app.Shown)
                app.Clear()
                ' savePath is a private instance field. Setting it to a subfolder that does not
                ' exist makes the save fail.
                Dim savePath As FieldInfo = GetType(Global.BasicDemo.BasicDemo).GetField("savePath", BindingFlags.NonPublic Or BindingFlags.Instance)
                savePath.SetValue(f, Path.Combine(folder, "missing"))
                app.Run(Sub()
                            f.RadioButton375.Checked = True
                            f.textboxsaveImgNum.Text = "3"
                        End Sub)
                ' The capture is posted rather than run, and its final message is awaited with a
                ' limit of 120000.
                app.Post(Sub() f.btnStartCapture.PerformClick())
                app.WaitMessage("Save Image fail!", 120000)
                ' The short pause lets any further message arrive before checking that exactly one
                ' appeared.
                Threading.Thread.Sleep(500)
                Assert.Equal({"Save Image fail!"}, app.Shown)
                app.Clear()
                savePath.SetValue(f, folder)
                ' The current log length marks where this capture's commands begin.
                Dim logStart As Long = New FileInfo("stage.log").Length
                app.Post(Sub() f.btnStartCapture.PerformClick())
                app.WaitMessage("拍照完成", 120000)
                Assert.Equal({"拍照完成"}, app.Shown)
                ' Three files exist because the count was set to 3; their names carry the 1440 by
                ' 1080 frame size.
                Assert.Equal(3, Directory.GetFiles(folder, "Image_w1440_h1080_fn*.bmp").Length)
                ' Repeated POS, SPD and ERD X queries are dropped, leaving only the motion
                ' sequence to compare.
                Dim commands As String() = ReadLog(logStart).Where(Function(c) c <> "POS" AndAlso c <> "SPD" AndAlso c <> "ERD X").ToArray()
                ' The sequence is speed 2000, jog forward, absolute move to 5000, home, jog back,
                ' then the preset speed 1200 and a forward jog.
                Assert.Equal({"SPD 2000", "JOG X", "PAB 5000", "HOM X", "JOG -X", "SPD 1200", "JOG X"}, commands)
            End Using
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    ''' <summary>The commands the stand-in logged after the given offset of stage.log.</summary>
    Private Shared Function ReadLog(ByVal offset As Long) As String()
        ' FileShare.ReadWrite lets the log be opened while it is still open for writing elsewhere.
        Using log As New FileStream("stage.log", FileMode.Open, FileAccess.Read, FileShare.ReadWrite), reader As New StreamReader(log)
            log.Seek(offset, SeekOrigin.Begin)
            ' Each line keeps only the part before " -> ", so a line like "SPD 2000 -> ..." gives
            ' "SPD 2000".
            Return reader.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Split({" -> "}, StringSplitOptions.None)(0)).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub OneKeyStartSearchesOpensOpensThePortAndGrabs()
        Using app As New App()
            Dim f = app.Form
            ' One click searches, opens the camera, opens the port with auto search and starts
            ' grabbing.
            app.Run(Sub() f.ButtonOneKeyStart.PerformClick())
            Assert.Equal("OPEN ON /dev/ttyS0", app.Read(Function() f.txtPortStatus.Text))
            ' The private m_bIsGrabbing flag is read directly to confirm that grabbing started.
            Assert.True(app.Field(Of Boolean)("m_bIsGrabbing"))
            ' A frame count above zero shows frames are actually arriving.
            App.WaitFor(Function() app.FrameNum > 0UI)
            Assert.Empty(app.Shown)
        End Using
    End Sub

End Class

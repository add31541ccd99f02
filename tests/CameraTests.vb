Imports System.Drawing.Imaging
Imports System.IO
Imports System.Threading

''' <summary>Trigger, grabbing, saving, parameters, binning, ROI, save path and closing.</summary>
Public Class CameraTests

    ''' <summary>
    ''' Waiting for FrameNum above zero means the window has recorded at least one frame, so later
    ''' steps see an image and a running grab thread.
    ''' </summary>
    Private Shared Sub StartGrabbing(ByVal app As App)
        app.OpenCamera()
        app.Run(Sub() app.Form.ButtonStartGrabbing.PerformClick())
        App.WaitFor(Function() app.FrameNum > 0UI)
    End Sub

    ''' <summary>Opens the first camera and sets trigger mode with the software source, as the radio button and check box do.</summary>
    Private Shared Sub OpenInSoftwareTriggerMode(ByVal app As App)
        app.OpenCamera()
        app.Run(Sub()
                    app.Form.RadioButtonTriggerOn.Checked = True
                    app.Form.CheckBoxSoftware.Checked = True
                End Sub)
    End Sub

    <Fact>
    Public Sub TriggerModeWithSoftwareSourceYieldsOneFramePerTriggerOnce()
        Using app As New App()
            Dim f = app.Form
            OpenInSoftwareTriggerMode(app)
            ' 7 is the software trigger source. The stub's TriggerSoftware command fails unless
            ' both values are set.
            Assert.Equal({1UI, 7UI}, {app.EnumFeature("TriggerMode"), app.EnumFeature("TriggerSource")})
            app.Run(Sub() f.ButtonStartGrabbing.PerformClick())
            ' The stub clears pending triggers on start and yields no free-run frames in trigger
            ' mode, so FrameNum must still be 0 after this pause.
            Thread.Sleep(300)
            Assert.Equal(0UI, app.FrameNum)
            For n As UInteger = 1 To 2
                app.Run(Sub() f.ButtonSoftwareOnce.PerformClick())
                ' The lambda captures this per-iteration copy rather than the loop variable
                ' itself.
                Dim expected As UInteger = n
                App.WaitFor(Function() app.FrameNum = expected)
                ' The extra pause checks that one trigger gives exactly one frame, not one frame
                ' followed by more.
                Thread.Sleep(300)
                Assert.Equal(n, app.FrameNum)
            Next
            app.Run(Sub()
                        f.CheckBoxSoftware.Checked = False
                        f.RadioButtonTriggerOff.Checked = True
                    End Sub)
            Assert.Equal({0UI, 0UI}, {app.EnumFeature("TriggerMode"), app.EnumFeature("TriggerSource")})
            ' No message box means none of the trigger or grab calls reported a failure.
            Assert.Empty(app.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub GrabbingDrawsFramesAtTheFrameRateUntilStopJoinsTheThread()
        Using app As New App()
            Dim f = app.Form
            StartGrabbing(app)
            Dim first As UInteger = app.FrameNum
            Thread.Sleep(1000)
            ' At the default 30 fps the stub spaces frames about 33 ms apart, so one second gives
            ' about 30 frames. The range leaves slack for thread scheduling.
            Assert.InRange(app.FrameNum - first, 20UI, 32UI)
            Using shot As Bitmap = app.Picture()
                ' Row 270 is the middle of the 720x540 box. Each frame row is a ramp through all
                ' 256 greys, so a drawn frame shows many colours, while an undrawn box shows one.
                Assert.InRange(App.Colours(shot, 270, 0), 51, 720)
            End Using
            app.Run(Sub() f.ButtonStopGrabbing.PerformClick())
            ' The thread must already be dead when the click returns, so Stop has to join the grab
            ' thread before it returns.
            Assert.False(app.Field(Of Thread)("m_hGrabHandle").IsAlive)
            Assert.True(app.Read(Function() f.ButtonStartGrabbing.Enabled AndAlso Not f.ButtonStopGrabbing.Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub SaveImageWritesEachFormatAtTheFrameSizeOnlyWhileGrabbing()
        ' A fresh folder becomes the working directory because the saved images land in the
        ' current directory, where GetFiles looks for them.
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim previous As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = folder
        Try
            Using app As New App()
                Dim f = app.Form
                app.OpenCamera()
                app.Run(Sub() f.BMPToolStripMenuItem.PerformClick())
                ' Saving before grabbing must only show this message, since there is no frame yet.
                Assert.Equal({"Not Start Grabbing!"}, app.Shown)
                StartGrabbing(app)
                For Each saved In {(f.BMPToolStripMenuItem, "bmp", ImageFormat.Bmp, "Save BMP succeed"), (f.JPGToolStripMenuItem, "jpg", ImageFormat.Jpeg, "Save Jpeg succeed"),
                                   (f.TIFFToolStripMenuItem, "tif", ImageFormat.Tiff, "Save Tiff succeed"), (f.PNGToolStripMenuItem, "png", ImageFormat.Png, "Save Png succeed")}
                    ' Clearing first leaves Shown holding only this click's message.
                    app.Clear()
                    app.Run(Sub() saved.Item1.PerformClick())
                    Assert.Equal({saved.Item4}, app.Shown)
                    ' The default ROI is the full sensor, so every file name carries w1440 and
                    ' h1080. Single also proves that each click writes exactly one file.
                    Dim file As String = Assert.Single(Directory.GetFiles(folder, "Image_w1440_h1080_fn*." & saved.Item2))
                    ' The image is disposed inside the loop because Image.FromFile keeps the file
                    ' open, which would block the Delete in Finally.
                    Using image As Image = Image.FromFile(file)
                        Assert.Equal(saved.Item3.Guid, image.RawFormat.Guid)
                        Assert.Equal(New Size(1440, 1080), image.Size)
                    End Using
                Next
            End Using
        Finally
            ' The app is already disposed here, so the folder is no longer in use when it is
            ' deleted.
            Environment.CurrentDirectory = previous
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub SetParametersAlignsTheSizeAndRejectsBadInput()
        Using app As New App()
            Dim f = app.Form
            StartGrabbing(app)
            Dim typeIn = Sub(values As String())
                             app.Clear()
                             app.Run(Sub()
                                         f.TextBoxExposureTime.Text = values(0)
                                         f.TextBoxGain.Text = values(1)
                                         ' The frame rate stays at 30 in every call so that only
                                         ' the tested fields vary.
                                         f.TextBoxFrameRate.Text = "30"
                                         f.TextBoxWidth.Text = values(2)
                                         f.TextBoxHeight.Text = values(3)
                                         f.ButtonParamSet.PerformClick()
                                     End Sub)
                         End Sub
            typeIn({"20000", "5", "1000", "1001"})
            Assert.Empty(app.Shown)
            ' Set rounds the size down and writes it back to the boxes: width 1000 becomes 992 and
            ' height 1001 becomes 1000.
            Assert.Equal({"20000", "5", "992", "1000"}, app.Read(Function() {f.TextBoxExposureTime.Text, f.TextBoxGain.Text, f.TextBoxWidth.Text, f.TextBoxHeight.Text}))
            Assert.Equal({992UI, 1000UI}, {app.IntFeature("Width"), app.IntFeature("Height")})
            Assert.True(app.Field(Of Boolean)("m_bIsGrabbing"))
            typeIn({"abc", "5", "1000", "1000"})
            Assert.Equal({"Incorrect parameter format"}, app.Shown)
            typeIn({"20000", "5", "16", "1000"})
            ' The stub would accept a width of 16, so this rejection comes from the window's own
            ' check. The camera keeps 992.
            Assert.Equal({"Size is illegal"}, app.Shown)
            Assert.Equal(992UI, app.IntFeature("Width"))
        End Using
    End Sub

    <Fact>
    Public Sub MaxFrameRestoresTheFullSensorWithOrWithoutBinning()
        Using app As New App()
            Dim f = app.Form
            StartGrabbing(app)
            ' Each pass toggles binning. The first turns it on, giving a 720x540 sensor, and the
            ' second turns it off, giving 1440x1080. Max frame must restore the whole sensor for
            ' the current binning.
            For Each binned In {(True, 2UI, "720", "540"), (False, 1UI, "1440", "1080")}
                app.Run(Sub()
                            f.BinningToolStripMenuItem.PerformClick()
                            f.TextBoxWidth.Text = "320"
                            f.TextBoxHeight.Text = "240"
                            f.ButtonParamSet.PerformClick()
                            ' These asserts run on the window's thread, and a failure is raised to
                            ' the test through Invoke.
                            Assert.Equal(binned.Item1, f.BinningToolStripMenuItem.Checked)
                            Assert.Equal("320", f.TextBoxWidth.Text)
                            f.MaxFrameToolStripMenuItem.PerformClick()
                        End Sub)
                Assert.Equal(binned.Item2, app.EnumFeature("BinningHorizontal"))
                Assert.Equal({binned.Item3, binned.Item4}, app.Read(Function() {f.TextBoxWidth.Text, f.TextBoxHeight.Text}))
            Next
            Assert.Empty(app.Shown)
        End Using
    End Sub

    ''' <summary>
    ''' The frozen frame is stretched to the whole 720x540 box, whatever the ROI, so its right edge
    ''' shows the frame's greys, not the box's own grey; the selection tints it blue.
    ''' </summary>
    Private Shared Sub AssertFrozenFrameFillsTheBoxUnderTheSelection(ByVal app As App, ByVal inSelection As Point)
        Using shot As Bitmap = app.Picture()
            ' Row 500 from x = 600 covers 120 pixels near the bottom-right corner. At least 21
            ' distinct colours there means the frame, not the box background, reaches the corner.
            Assert.InRange(App.Colours(shot, 500, 600), 21, 120)
            Dim tint As Color = shot.GetPixel(inSelection.X, inSelection.Y)
            ' Grey pixels have equal blue and red, so a blue lead of at least 40 shows the
            ' selection tint.
            Assert.InRange(CInt(tint.B) - tint.R, 40, 255)
        End Using
    End Sub

    <Fact>
    Public Sub DraggingOnThePictureSetsTheRoiInSensorPixels()
        Using app As New App()
            Dim f = app.Form
            OpenInSoftwareTriggerMode(app)
            app.Run(Sub() f.ButtonStartGrabbing.PerformClick())
            app.Mouse(f.PictureBoxDisplay, "MouseDown", 100, 80)
            ' In software trigger mode with no trigger sent, no frame exists yet, so the ROI
            ' snapshot cannot be saved. Grabbing must go on regardless.
            Assert.Equal({"Save ROIpause Fail!"}, app.Shown)
            Assert.True(app.Field(Of Boolean)("m_bIsGrabbing"))
            app.Clear()
            app.Run(Sub() f.RadioButtonTriggerOff.Checked = True)
            App.WaitFor(Function() app.FrameNum > 0UI)
            app.Mouse(f.PictureBoxDisplay, "MouseDown", 100, 80)
            ' The snapshot is written as ROIpause.bmp in the working directory on mouse down.
            Assert.True(File.Exists("ROIpause.bmp"))
            app.Mouse(f.PictureBoxDisplay, "MouseMove", 400, 380)
            AssertFrozenFrameFillsTheBoxUnderTheSelection(app, New Point(250, 230))
            app.Mouse(f.PictureBoxDisplay, "MouseUp", 400, 380)
            ' The box shows the 1440x1080 sensor at half scale, so the drag spans sensor x
            ' 200..800 and y 160..760, a 600x600 area at (200,160). Width and OffsetX are rounded
            ' down to 592 and 192, and Height and OffsetY pass unchanged.
            Assert.Equal({592UI, 600UI, 192UI, 160UI}, {app.IntFeature("Width"), app.IntFeature("Height"), app.IntFeature("OffsetX"), app.IntFeature("OffsetY")})
            ' Releasing the mouse removes the snapshot file.
            Assert.False(File.Exists("ROIpause.bmp"))
            ' A repaint, as when a message box closes over the picture, must find no disposed frame.
            app.Run(Sub() f.PictureBoxDisplay.Refresh())
            Assert.Empty(app.Shown)
            ' This waits for a frame taken with the new 592-wide ROI, so the next drag is measured
            ' against it.
            App.WaitFor(Function() app.Field(Of MyCamera.MV_FRAME_OUT_INFO_EX)("m_stFrameInfo").nWidth = 592)
            app.Mouse(f.PictureBoxDisplay, "MouseDown", 10, 10)
            app.Mouse(f.PictureBoxDisplay, "MouseMove", 20, 20)
            AssertFrozenFrameFillsTheBoxUnderTheSelection(app, New Point(15, 15))
            app.Mouse(f.PictureBoxDisplay, "MouseUp", 20, 20)
            ' A 10-pixel drag on the box maps to only a few sensor pixels, which is rejected. The
            ' ROI and grabbing stay as they were.
            Assert.Equal({"ROI size is illegal"}, app.Shown)
            Assert.Equal(592UI, app.IntFeature("Width"))
            Assert.True(app.Field(Of Boolean)("m_bIsGrabbing"))
        End Using
    End Sub

    <Fact>
    Public Sub SavePathTakesTheChosenFolderAndKeepsItWhenCancelled()
        ' The trailing slash is trimmed so the folder matches the text of the redirect message.
        Dim folder As String = Path.GetTempPath().TrimEnd("/"c)
        Using app As New App()
            Dim f = app.Form
            app.OpenCamera()
            For Each choice In {(folder, "OK"), (CType(Nothing, String), "Cancel")}
                app.Clear()
                If choice.Item1 IsNot Nothing Then app.Run(Sub() f.savePathDialog.SelectedPath = choice.Item1)
                ' Post is used because the folder dialog is modal: a waiting Run would block until
                ' the dialog closed.
                app.Post(Sub() f.SavePathToolStripMenuItem.PerformClick())
                ' The dialog's button is found by its text among the visible forms other than the
                ' main window.
                Dim button As Button = App.WaitFor(Function() Application.OpenForms.Cast(Of Form).Where(Function(d) d.Visible AndAlso d IsNot f).
                    SelectMany(Function(d) d.Controls.Cast(Of Control)).OfType(Of Button).FirstOrDefault(Function(b) b.Text = choice.Item2))
                ' The click is posted to the dialog's thread rather than made from the test
                ' thread.
                button.BeginInvoke(New MethodInvoker(AddressOf button.PerformClick))
                ' After Cancel, the message must still name the folder chosen before, so
                ' cancelling keeps the previous path.
                app.WaitMessage("SavePath redirected to: " & folder)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheWindowWhileGrabbingStopsTheThreadAndClosesTheCamera()
        ' No Using block here, because the checks below must run after Dispose has closed the
        ' window.
        Dim app As New App()
        StartGrabbing(app)
        Dim grabThread As Thread = app.Field(Of Thread)("m_hGrabHandle")
        Dim camera As MyCamera = app.Camera
        ' Dispose closes the window and waits up to 20 s for the program's thread to end.
        app.Dispose()
        Assert.False(grabThread.IsAlive)
        ' The stub refuses StartGrabbing on a camera that is not open, so a nonzero result shows
        ' that closing the window also closed the camera.
        Assert.NotEqual(0, camera.MV_CC_StartGrabbing_NET())
    End Sub

End Class

''' <summary>Start, device search, open and close.</summary>
Public Class DeviceTests

    <Fact>
    Public Sub StartOpensTheMainWindowAsItsLoadHandlerSetsIt()
        ' Each test builds its own App inside Using, so no window or device state carries over
        ' from one test to the next.
        Using app As New App()
            Dim f = app.Form
            app.Run(Sub()
                        ' Before any device is opened, every control group on the window is
                        ' disabled.
                        Assert.False(f.GroupBoxGrabImage.Enabled OrElse f.GroupBoxParam.Enabled OrElse f.GroupBoxPortControl.Enabled OrElse f.GroupBoxCaptureImg.Enabled)
                        ' The image menu, the device list and Open are also disabled, so a search
                        ' must come first.
                        Assert.False(f.图像ToolStripMenuItem.Enabled OrElse f.ComboBoxDeviceList.Enabled OrElse f.OpenDeviceToolStripMenuItem.Enabled)
                        ' Both close items start disabled because neither a camera nor a port is
                        ' open yet.
                        Assert.False(f.CloseDeviceToolStripMenuItem.Enabled OrElse f.closePortToolStripMenuItem.Enabled)
                        Assert.True(f.AutoSearchToolStripMenuItem.Checked)
                        Assert.Equal("CLOSE", f.txtPortStatus.Text)
                        ' The display box keeps 720 by 540, which is a 4:3 size.
                        Assert.Equal(New Size(720, 540), f.PictureBoxDisplay.Size)
                    End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub SearchListsGigEAndUsb3CamerasByUserNameOrModel()
        Using app As New App()
            Dim f = app.Form
            app.Run(Sub() f.SearchDeviceToolStripMenuItem.PerformClick())
            ' Each entry starts with its transport tag and a bracketed index that counts across
            ' both kinds of camera. The GigE entry adds its address and the USB3 entry adds its
            ' serial number in parentheses.
            Assert.Equal({"DEV:[0] MV-CA013-20GM(127.0.0.2)", "U3V:[1] Left(00D12345678)"},
                         app.Read(Function() f.ComboBoxDeviceList.Items.Cast(Of String).ToArray()))
            ' The search selects the first entry and enables Open. An empty Shown list means no
            ' message box appeared.
            Assert.True(app.Read(Function() f.ComboBoxDeviceList.SelectedIndex = 0 AndAlso f.OpenDeviceToolStripMenuItem.Enabled))
            Assert.Empty(app.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub SearchWithNoCameraSaysNoFindDevice()
        Using app As New App("")
            app.Run(Sub() app.Form.SearchDeviceToolStripMenuItem.PerformClick())
            ' With no camera found, exactly one message appears and Open stays disabled.
            Assert.Equal({"No Find Device !"}, app.Shown)
            Assert.False(app.Read(Function() app.Form.OpenDeviceToolStripMenuItem.Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub OpenReadsTheCameraIntoTheWindowAndCloseResetsIt()
        Using app As New App()
            Dim f = app.Form
            app.Run(Sub()
                        ' Open is disabled until a search fills and selects the list, so these two
                        ' clicks must run in this order.
                        f.SearchDeviceToolStripMenuItem.PerformClick()
                        f.OpenDeviceToolStripMenuItem.PerformClick()
                    End Sub)
            Assert.Empty(app.Shown)
            ' Opening writes a packet size of 1500 to the camera, which is read back here.
            Assert.Equal(1500UI, app.IntFeature("GevSCPSPacketSize"))
            app.Run(Sub()
                        Assert.True(f.RadioButtonTriggerOff.Checked AndAlso Not f.CheckBoxSoftware.Checked)
                        ' The boxes hold exposure, gain, frame rate, width and height, each read
                        ' from the camera on open.
                        Assert.Equal({"10000", "0", "30", "1440", "1080"}, {f.TextBoxExposureTime.Text, f.TextBoxGain.Text, f.TextBoxFrameRate.Text, f.TextBoxWidth.Text, f.TextBoxHeight.Text})
                        Assert.True(f.GroupBoxGrabImage.Enabled AndAlso f.GroupBoxParam.Enabled AndAlso f.图像ToolStripMenuItem.Enabled AndAlso f.CloseDeviceToolStripMenuItem.Enabled)
                        Assert.False(f.OpenDeviceToolStripMenuItem.Enabled OrElse f.ComboBoxDeviceList.Enabled)
                        f.CloseDeviceToolStripMenuItem.PerformClick()
                        ' Closing zeroes only exposure, gain and frame rate; width and height are
                        ' not checked.
                        Assert.Equal({"0", "0", "0"}, {f.TextBoxExposureTime.Text, f.TextBoxGain.Text, f.TextBoxFrameRate.Text})
                        Assert.False(f.GroupBoxGrabImage.Enabled OrElse f.GroupBoxParam.Enabled OrElse f.图像ToolStripMenuItem.Enabled OrElse f.CloseDeviceToolStripMenuItem.Enabled)
                        Assert.True(f.OpenDeviceToolStripMenuItem.Enabled AndAlso f.ComboBoxDeviceList.Enabled)
                    End Sub)
            Assert.Empty(app.Shown)
        End Using
    End Sub

End Class

' Drives a machine-vision camera through the MvCamCtrl.NET SDK, and a motorised stage through text
' commands sent by SerialPortCommunication.commandSend, from a single Windows Forms window. The
' camera is enumerated and then opened by index into m_stDeviceInfoList. Once grabbing starts, a
' background thread, ReceiveThreadProcess, copies each frame into m_pBufForDriver and
' m_stFrameInfo under m_ReadWriteLock and draws it into PictureBoxDisplay. The save handlers,
' CaptureImg and the ROI selection read that shared copy under the same lock, so none of them can
' succeed until grabbing has started. btnStartCapture_Click homes and positions the stage, jogs it
' at a speed the presets derive from the frame rate, and saves each newly numbered frame until a
' count is reached; any change to image size, ROI or binning stops the receive thread first and
' restarts grabbing afterwards.
Imports System.Runtime.InteropServices
Imports MvCamCtrl.NET

Public Class BasicDemo

    ''' <summary>
    ''' The single camera handle that every camera call goes through. ButtonOpenDevice_Click creates
    ''' it with MV_CC_CreateDevice_NET, and closing the device or the form releases it with
    ''' MV_CC_DestroyDevice_NET.
    ''' </summary>
    Dim dev As New MyCamera

    ''' <summary>
    ''' Starting size of the frame copy buffer. ReceiveThreadProcess raises it to the frame length
    ''' whenever a frame is larger and never lowers it.
    ''' </summary>
    Dim m_nBufSizeForDriver As UInt32 = 3000000
    ''' <summary>
    ''' A VB array bound is the highest index, so this array holds m_nBufSizeForDriver + 1 bytes,
    ''' 3000001 at start. Only the receive thread writes it and only the save methods read it, both
    ''' under m_ReadWriteLock. Saved files are made from this copy, not from the driver's buffer.
    ''' </summary>
    Dim m_pBufForDriver(m_nBufSizeForDriver) As Byte

    ''' <summary>
    ''' Filled by MV_CC_EnumDevices_NET. Its pDeviceInfo pointers share their positions with the
    ''' combo box items.
    ''' </summary>
    Dim m_stDeviceInfoList As New MyCamera.MV_CC_DEVICE_INFO_LIST
    ''' <summary>
    ''' Index into m_stDeviceInfoList.pDeviceInfo that ButtonOpenDevice_Click uses; it is set from
    ''' the combo box's selected index.
    ''' </summary>
    Dim m_nDeviceIndex As UInt32
    ''' <summary>
    ''' Loop condition of ReceiveThreadProcess and the guard for every save and ROI action. Grabbing
    ''' is stopped by setting this to False and then joining m_hGrabHandle.
    ''' </summary>
    Dim m_bIsGrabbing As Boolean = False
    ''' <summary>
    ''' The receive thread. It is joined after m_bIsGrabbing is cleared so that no frame copy is in
    ''' progress when grabbing stops or the device closes.
    ''' </summary>
    Dim m_hGrabHandle As Threading.Thread

    ''' <summary>
    ''' Header of the last frame copied into m_pBufForDriver. An nFrameLen of 0 means no frame has
    ''' arrived since the last start, which every save method checks. CaptureImg(ByRef) compares
    ''' nFrameNum to detect a new frame.
    ''' </summary>
    Dim m_stFrameInfo As New MyCamera.MV_FRAME_OUT_INFO_EX

    ''' <summary>
    ''' Guards m_pBufForDriver and m_stFrameInfo, and a new lock is made each time grabbing starts.
    ''' Every user takes the writer lock, so the frame copy and each save fully exclude one another.
    ''' Before the first start the lock is Nothing; the save methods never reach it then, because
    ''' they return early while m_bIsGrabbing is False.
    ''' </summary>
    Dim m_ReadWriteLock As Threading.ReaderWriterLock

    ''' <summary>
    ''' Folder for scan captures made by CaptureImg(ByRef); the other save handlers write bare file
    ''' names. btnSelectSavePath_Click replaces it.
    ''' </summary>
    Dim savePath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
    ''' <summary>
    ''' Chooses how btnStartCapture_Click positions the stage before a scan. At -80000 the stage
    ''' jogs in the -X direction until the reported speed is 0; at any other value a PAB command
    ''' with this value is sent. The preset radio buttons set it to either -80000 or -2000.
    ''' </summary>
    Dim startingLine As Integer = -80000

    Private Sub BasicDemo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Lets the receive thread read PictureBoxDisplay.Handle and RadioButtonTriggerOn.Checked
        ' without the cross-thread check raising an exception.
        CheckForIllegalCrossThreadCalls = False
        ' Every control that needs an open device or port starts disabled; enumerating and then
        ' opening enable them step by step.
        GroupBoxGrabImage.Enabled = False
        GroupBoxParam.Enabled = False
        GroupBoxPortControl.Enabled = False
        GroupBoxCaptureImg.Enabled = False
        图像ToolStripMenuItem.Enabled = False
        ComboBoxDeviceList.Enabled = False
        OpenDeviceToolStripMenuItem.Enabled = False
        CloseDeviceToolStripMenuItem.Enabled = False
        closePortToolStripMenuItem.Enabled = False
        AutoSearchToolStripMenuItem.Checked = True
        txtPortStatus.Text = "CLOSE"
        txtPortStatus.BackColor = SystemColors.Control
    End Sub

    Private Sub ButtonEnumDevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchDeviceToolStripMenuItem.Click
        'device enumeration
        ComboBoxDeviceList.Items.Clear()
        ComboBoxDeviceList.SelectedIndex = -1

        Dim nRet As Integer = 0

        ' GigE and USB devices are searched in one call by OR-ing their flags into a single mask.
        ' A nonzero return is an SDK error code, shown in the message.
        nRet = MyCamera.MV_CC_EnumDevices_NET(MyCamera.MV_GIGE_DEVICE Or MyCamera.MV_USB_DEVICE, m_stDeviceInfoList)

        If 0 <> nRet Then
            MsgBox("Fail to enumerate devices" + Convert.ToString(nRet))
            Return
        End If

        If 0 = m_stDeviceInfoList.nDeviceNum Then
            MsgBox("No Find Device !")
            Return
        End If

        Dim i As Integer = 0
        Dim strUserDefineName As String

        ' One combo item is added per device in enumeration order, so item i always describes
        ' pDeviceInfo(i); opening the device relies on this.
        For i = 0 To m_stDeviceInfoList.nDeviceNum - 1

            ' pDeviceInfo(i) is an unmanaged pointer. PtrToStructure copies the common header into
            ' a managed struct, and its transport type picks the branch below.
            Dim device As MyCamera.MV_CC_DEVICE_INFO = CType(Marshal.PtrToStructure(m_stDeviceInfoList.pDeviceInfo(i), GetType(MyCamera.MV_CC_DEVICE_INFO)), MyCamera.MV_CC_DEVICE_INFO)

            ' Any type other than GigE is read as the USB3 Vision layout.
            If MyCamera.MV_GIGE_DEVICE = device.nTLayerType Then

                ' The GigE details arrive as a byte array inside SpecialInfo. Copying the 216
                ' bytes into unmanaged memory and reading them back with PtrToStructure
                ' reinterprets them as MV_GIGE_DEVICE_INFO. The block is freed straight away,
                ' since PtrToStructure has already copied the data into the managed struct.
                Dim pDeviceInfo As IntPtr = Marshal.AllocHGlobal(216)
                Dim stGigEDeviceInfo As MyCamera.MV_GIGE_DEVICE_INFO = New MyCamera.MV_GIGE_DEVICE_INFO

                Marshal.Copy(device.SpecialInfo.stGigEInfo, 0, pDeviceInfo, 216)
                stGigEDeviceInfo = CType(Marshal.PtrToStructure(pDeviceInfo, GetType(MyCamera.MV_GIGE_DEVICE_INFO)), MyCamera.MV_GIGE_DEVICE_INFO)
                Marshal.FreeHGlobal(pDeviceInfo)

                Dim nIp1 As UInteger = (((stGigEDeviceInfo.nCurrentIp) And &HFF000000) >> 24)
                Dim nIp2 As UInteger = (((stGigEDeviceInfo.nCurrentIp) And &HFF0000) >> 16)

                Dim nIp3 As UInteger = (((stGigEDeviceInfo.nCurrentIp) And &HFF00) >> 8)
                Dim nIp4 As UInteger = (stGigEDeviceInfo.nCurrentIp And &HFF)

                If stGigEDeviceInfo.chUserDefinedName = "" Then
                    strUserDefineName = "DEV:" + "[" + Convert.ToString(i) + "] " + stGigEDeviceInfo.chModelName + "(" + nIp1.ToString + "." + nIp2.ToString + "." + nIp3.ToString + "." + nIp4.ToString + ")"
                Else
                    strUserDefineName = "DEV:" + "[" + Convert.ToString(i) + "] " + stGigEDeviceInfo.chUserDefinedName + "(" + nIp1.ToString + "." + nIp2.ToString + "." + nIp3.ToString + "." + nIp4.ToString + ")"
                End If
                ComboBoxDeviceList.Items.Add(strUserDefineName)
            Else
                ' The same reinterpretation as the GigE branch, using a 540-byte block for the
                ' USB3 layout. The serial number takes the place of the IP address in the label.
                Dim pDeviceInfo As IntPtr = Marshal.AllocHGlobal(540)
                Dim usbDeviceInfo As MyCamera.MV_USB3_DEVICE_INFO = New MyCamera.MV_USB3_DEVICE_INFO

                Marshal.Copy(device.SpecialInfo.stUsb3VInfo, 0, pDeviceInfo, 540)
                usbDeviceInfo = CType(Marshal.PtrToStructure(pDeviceInfo, GetType(MyCamera.MV_USB3_DEVICE_INFO)), MyCamera.MV_USB3_DEVICE_INFO)
                Marshal.FreeHGlobal(pDeviceInfo)

                If usbDeviceInfo.chUserDefinedName = "" Then
                    strUserDefineName = "U3V:" + "[" + Convert.ToString(i) + "] " + usbDeviceInfo.chModelName + "(" + usbDeviceInfo.chSerialNumber + ")"
                Else
                    strUserDefineName = "U3V:" + "[" + Convert.ToString(i) + "] " + usbDeviceInfo.chUserDefinedName + "(" + usbDeviceInfo.chSerialNumber + ")"
                End If
                ComboBoxDeviceList.Items.Add(strUserDefineName)
            End If

        Next

        ' A new search returns the UI to the not-opened state: grabbing, parameters and saving
        ' stay disabled until a device is opened.
        GroupBoxGrabImage.Enabled = False
        GroupBoxParam.Enabled = False
        SaveImgToolStripMenuItem.Enabled = False
        ComboBoxDeviceList.Enabled = True
        SearchDeviceToolStripMenuItem.Enabled = True

        'Select the first item
        If IsDBNull(ComboBoxDeviceList.Items) = False Then
            ComboBoxDeviceList.SelectedIndex = 0
            OpenDeviceToolStripMenuItem.Enabled = True
        End If

    End Sub

    Private Sub ButtonOpenDevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenDeviceToolStripMenuItem.Click
        ' Opening means: create the handle, open it, tune the packet size for GigE, then read the
        ' trigger mode and source. A failure after the handle exists is undone in reverse order,
        ' close then destroy, so dev is never left half open.
        Dim nRet As Integer = 0

        ' ch:获取选择的设备信息 | en:Get selected device information
        Dim device As MyCamera.MV_CC_DEVICE_INFO = _
            CType(Marshal.PtrToStructure(m_stDeviceInfoList.pDeviceInfo(m_nDeviceIndex), GetType(MyCamera.MV_CC_DEVICE_INFO)), MyCamera.MV_CC_DEVICE_INFO)

        ' ch:打开设备 | en:Open device
        nRet = dev.MV_CC_CreateDevice_NET(device)
        If 0 <> nRet Then
            MsgBox("Fail to create handle")
            Return
        End If

        nRet = dev.MV_CC_OpenDevice_NET()
        If 0 <> nRet Then
            ' Creating succeeded but opening failed, so only the handle needs to be destroyed.
            dev.MV_CC_DestroyDevice_NET()
            MsgBox("Open device failed")
            Return
        End If

        If device.nTLayerType = MyCamera.MV_GIGE_DEVICE Then
            ' ch:探测网络最佳包大小(只对GigE相机有效) | en:Detection network optimal package size(It only works for the GigE camera)
            Dim nPacketSize As Integer = dev.MV_CC_GetOptimalPacketSize_NET()
            ' A result of 0 or less means the probe failed. Both packet-size failures only warn,
            ' and opening carries on.
            If nPacketSize > 0 Then
                nRet = dev.MV_CC_SetIntValue_NET("GevSCPSPacketSize", CType(nPacketSize, UInteger))
                If 0 <> nRet Then
                    MsgBox("Set Packet Size failed")
                End If
            Else
                MsgBox("Get Packet Size failed")
            End If
        End If

        Dim intValue As MyCamera.MVCC_ENUMVALUE = New MyCamera.MVCC_ENUMVALUE

        ' ch:获取触发模式 | en:Get trigger mode
        nRet = dev.MV_CC_GetEnumValue_NET("TriggerMode", intValue)
        If 0 <> nRet Then
            dev.MV_CC_CloseDevice_NET()
            dev.MV_CC_DestroyDevice_NET()
            MsgBox("Fail to acquire trigger mode")
            Return
        End If

        ' An nCurValue of 0 means trigger off; any other value is treated as on. Each assignment
        ' that changes Checked raises that radio button's CheckedChanged handler, which writes
        ' TriggerMode back to the camera.
        If 0 = intValue.nCurValue Then
            RadioButtonTriggerOff.Checked = True
            RadioButtonTriggerOn.Checked = False
        Else
            RadioButtonTriggerOff.Checked = False
            RadioButtonTriggerOn.Checked = True
        End If

        Dim intTriggerSource As MyCamera.MVCC_ENUMVALUE = New MyCamera.MVCC_ENUMVALUE

        ' ch:获取触发源 | en:Get trigger source
        nRet = dev.MV_CC_GetEnumValue_NET("TriggerSource", intTriggerSource)
        If 0 <> nRet Then
            dev.MV_CC_CloseDevice_NET()
            dev.MV_CC_DestroyDevice_NET()
            MsgBox("Fail to acquire trigger source")
            Return
        End If

        ' Changing CheckBoxSoftware.Checked raises CheckBoxSoftware_CheckedChanged, which writes
        ' TriggerSource back to the camera.
        If MyCamera.MV_CAM_TRIGGER_SOURCE.MV_TRIGGER_SOURCE_SOFTWARE = intTriggerSource.nCurValue Then
            CheckBoxSoftware.Checked = True
        Else
            CheckBoxSoftware.Checked = False
        End If

        ' ch:获取参数 | en:Get Parameter
        ButtonParamGet_Click(sender, e)

        ' The checked radio button is disabled so the user can only click the other one; both
        ' trigger handlers keep the same rule.
        If RadioButtonTriggerOn.Checked = True Then
            RadioButtonTriggerOn.Enabled = False
            RadioButtonTriggerOff.Enabled = True
        Else
            RadioButtonTriggerOn.Enabled = True
            RadioButtonTriggerOff.Enabled = False
        End If

        If RadioButtonTriggerOn.Checked = True Then
            CheckBoxSoftware.Enabled = True
        Else
            CheckBoxSoftware.Enabled = False
        End If

        ' The single software trigger is offered only when trigger mode is on and the source is
        ' software.
        If (RadioButtonTriggerOn.Checked And CheckBoxSoftware.Checked) = True Then
            ButtonSoftwareOnce.Enabled = True
        Else
            ButtonSoftwareOnce.Enabled = False
        End If

        GroupBoxGrabImage.Enabled = True
        GroupBoxParam.Enabled = True
        SaveImgToolStripMenuItem.Enabled = True
        图像ToolStripMenuItem.Enabled = True

        ComboBoxDeviceList.Enabled = False
        OpenDeviceToolStripMenuItem.Enabled = False
        CloseDeviceToolStripMenuItem.Enabled = True


    End Sub

    Private Sub ButtonCloseDevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseDeviceToolStripMenuItem.Click
        ' Grabbing is stopped first so the receive thread is joined before the handle it uses is
        ' closed.
        If m_bIsGrabbing = True Then
            ButtonStopGrabbing_Click(sender, e)
        End If

        'Close Device
        Dim nRet As Integer = 0

        ' Close and destroy are checked separately. A failure at either step returns early and
        ' leaves the UI in the opened state.
        nRet = dev.MV_CC_CloseDevice_NET()
        If 0 <> nRet Then
            MsgBox("Fail to close device")
            Return
        End If

        nRet = dev.MV_CC_DestroyDevice_NET()
        If 0 <> nRet Then
            MsgBox("Fail to destroy handle")
            Return
        End If

        ' The parameter boxes are reset to "0", since their values belonged to the closed device.
        TextBoxExposureTime.Text = "0"
        TextBoxGain.Text = "0"
        TextBoxFrameRate.Text = "0"

        GroupBoxParam.Enabled = False
        GroupBoxGrabImage.Enabled = False
        GroupBoxCaptureImg.Enabled = False
        图像ToolStripMenuItem.Enabled = False
        ComboBoxDeviceList.Enabled = True
        OpenDeviceToolStripMenuItem.Enabled = True
        CloseDeviceToolStripMenuItem.Enabled = False

    End Sub

    ''' <summary>
    ''' Runs on every change of RadioButtonTriggerOff.Checked, whether it became checked or
    ''' unchecked, and always sends TriggerMode 0 before updating the buttons. A failed write only
    ''' shows a message; the buttons change anyway.
    ''' </summary>
    Private Sub RadioButtonTriggerOff_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonTriggerOff.CheckedChanged
        'Set TriggerMode as off
        Dim nRet As Integer = 0

        'ch:设置触发模式为Off | en:Set trigger mode as off
        nRet = dev.MV_CC_SetEnumValue_NET("TriggerMode", 0)
        If 0 <> nRet Then
            MsgBox("Fail to close trigger mode")
        End If

        RadioButtonTriggerOff.Enabled = False
        RadioButtonTriggerOn.Enabled = True

        ' RadioButtonTriggerOn decides whether the software-source option applies.
        If RadioButtonTriggerOn.Checked = True Then
            CheckBoxSoftware.Enabled = True
        Else
            CheckBoxSoftware.Enabled = False
        End If

        If (RadioButtonTriggerOn.Checked And CheckBoxSoftware.Checked) = True Then
            ButtonSoftwareOnce.Enabled = True
        Else
            ButtonSoftwareOnce.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the Off handler: it runs on every change of RadioButtonTriggerOn.Checked and
    ''' always sends TriggerMode 1.
    ''' </summary>
    Private Sub RadioButtonTriggerOn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonTriggerOn.CheckedChanged
        'Set TriggerMode as on
        Dim nRet As Integer = 0

        'ch:设置触发模式为On | en:Set trigger mode as on
        nRet = dev.MV_CC_SetEnumValue_NET("TriggerMode", 1)
        If 0 <> nRet Then
            MsgBox("Fail to close trigger mode")
        End If

        RadioButtonTriggerOff.Enabled = True
        RadioButtonTriggerOn.Enabled = False

        If RadioButtonTriggerOn.Checked = True Then
            CheckBoxSoftware.Enabled = True
        Else
            CheckBoxSoftware.Enabled = False
        End If

        If (RadioButtonTriggerOn.Checked And CheckBoxSoftware.Checked) = True Then
            ButtonSoftwareOnce.Enabled = True
        Else
            ButtonSoftwareOnce.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs on m_hGrabHandle until m_bIsGrabbing is False. Each pass waits up to 1000 ms for a
    ''' frame, so Join may wait about that long after the flag is cleared. A successful get is
    ''' copied under the writer lock, displayed from the driver buffer, and handed back with
    ''' MV_CC_FreeImageBuffer_NET. Each successful get is matched by exactly one free, including on
    ''' the custom-format path.
    ''' </summary>
    Public Sub ReceiveThreadProcess()
        'Image Data Process

        Dim stFrameInfo As MyCamera.MV_FRAME_OUT = New MyCamera.MV_FRAME_OUT()
        Dim stDisplayInfo As MyCamera.MV_DISPLAY_FRAME_INFO = New MyCamera.MV_DISPLAY_FRAME_INFO()
        Dim nRet As Integer = 0

        ' ch:抓取图像 | en:Acquire image
        While (m_bIsGrabbing = True)
            nRet = dev.MV_CC_GetImageBuffer_NET(stFrameInfo, 1000)
            If (MyCamera.MV_OK = nRet) Then
                ' ch:对输出帧做必要的加锁处理 | en:Do necessary lock operation
                m_ReadWriteLock.AcquireWriterLock(Threading.Timeout.Infinite)
                ' ch:动态扩展缓存 | en:Dynamic Expansion of Cache
                If (stFrameInfo.stFrameInfo.nFrameLen > m_nBufSizeForDriver) Then
                    m_nBufSizeForDriver = stFrameInfo.stFrameInfo.nFrameLen
                    ReDim m_pBufForDriver(m_nBufSizeForDriver)
                End If
                ' ch:输出帧结构体赋值 | en:FrameInfo assignment to another FrameInfo
                m_stFrameInfo = stFrameInfo.stFrameInfo
                ' ch:需要使用Marshal.Copy从非托管指针中拷贝数据到托管制定中 | en:Need to use Marshal.Copy to copy data to managed pointer
                Marshal.Copy(stFrameInfo.pBufAddr, m_pBufForDriver, 0, stFrameInfo.stFrameInfo.nFrameLen)
                ' The lock is released before display, so the save methods are held up only during
                ' the copy and not during drawing.
                m_ReadWriteLock.ReleaseWriterLock()
                ' Frames whose pixel type has the high bit set are still copied, so m_stFrameInfo
                ' describes them, but they are not displayed. The save methods reject them with
                ' the same check.
                If True = IsCustomPixelFormat(stFrameInfo.stFrameInfo.enPixelType) Then
                    nRet = dev.MV_CC_FreeImageBuffer_NET(stFrameInfo)
                    Continue While
                End If
                ' ch:设置显示信息 | en:Prepare image data for display
                stDisplayInfo.hWnd = PictureBoxDisplay.Handle
                stDisplayInfo.pData = stFrameInfo.pBufAddr
                stDisplayInfo.nDataLen = stFrameInfo.stFrameInfo.nFrameLen
                stDisplayInfo.nWidth = stFrameInfo.stFrameInfo.nWidth
                stDisplayInfo.nHeight = stFrameInfo.stFrameInfo.nHeight
                stDisplayInfo.enPixelType = stFrameInfo.stFrameInfo.enPixelType

                ' ch:显示图像 | en:Display Image
                nRet = dev.MV_CC_DisplayOneFrame_NET(stDisplayInfo)

                'ch:释放缓存 | en:free the buffer resources
                nRet = dev.MV_CC_FreeImageBuffer_NET(stFrameInfo)
            ElseIf (RadioButtonTriggerOn.Checked = True) Then
                ' When no frame arrives in trigger mode, the loop pauses 5 ms before asking again.
                ' In free-run mode the timed wait alone paces the loop.
                System.Threading.Thread.Sleep(5)
            End If
        End While
    End Sub

    ''' <summary>
    ''' The flag and a fresh lock are set before the thread starts, because the thread's loop test
    ''' and its first frame copy use them.
    ''' </summary>
    Private Sub ButtonStartGrabbing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStartGrabbing.Click
        'Start Grabbing
        m_bIsGrabbing = True

        m_ReadWriteLock = New Threading.ReaderWriterLock()

        m_hGrabHandle = New Threading.Thread(AddressOf Me.ReceiveThreadProcess)
        m_hGrabHandle.Start()

        ' ch:标志位置位true | en:Set position bit true 
        m_stFrameInfo.nFrameLen = 0

        ' nFrameLen was zeroed just above, before grabbing starts, so no frame can arrive ahead of
        ' the reset, and saves report failure until the first new frame is copied. If starting
        ' fails, the thread that is already running is ended by clearing the flag and joining it.
        Dim nRet As Integer = dev.MV_CC_StartGrabbing_NET()
        If 0 <> nRet Then
            m_bIsGrabbing = False
            m_hGrabHandle.Join()
            MsgBox("Fail to start grabbing")
            Return
        End If

        ButtonStartGrabbing.Enabled = False
        ButtonStopGrabbing.Enabled = True
        GroupBoxCaptureImg.Enabled = True
    End Sub

    ''' <summary>
    ''' Join waits for the receive thread to leave its loop, so the SDK stop call never runs while a
    ''' frame is being copied or displayed. A failed stop only warns; the UI still returns to the
    ''' stopped state.
    ''' </summary>
    Private Sub ButtonStopGrabbing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStopGrabbing.Click
        'Stop Grabbing
        m_bIsGrabbing = False
        m_hGrabHandle.Join()

        Dim nRet As Integer = dev.MV_CC_StopGrabbing_NET()
        If 0 <> nRet Then
            MsgBox("Fail to stop grabbing")
        End If

        ButtonStartGrabbing.Enabled = True
        ButtonStopGrabbing.Enabled = False
        GroupBoxCaptureImg.Enabled = False
    End Sub

    ''' <summary>
    ''' When checked, this selects the software trigger source; when unchecked, it writes 0. It runs
    ''' on a change in either direction, including when ButtonOpenDevice_Click sets Checked from the
    ''' camera's value.
    ''' </summary>
    Private Sub CheckBoxSoftware_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSoftware.CheckedChanged
        'Set software trigger
        If CheckBoxSoftware.Checked = True Then
            'ch:设置触发源为软触发 | en:Set trigger source as software
            Dim nRet As Integer = dev.MV_CC_SetEnumValue_NET("TriggerSource", MyCamera.MV_CAM_TRIGGER_SOURCE.MV_TRIGGER_SOURCE_SOFTWARE)
            If 0 <> nRet Then
                MsgBox("Fail to set software trigger")
            End If

        Else
            'ch:设置触发源为硬触发 | en:Set trigger source as hardware
            Dim nRet As Integer = dev.MV_CC_SetEnumValue_NET("TriggerSource", 0)
            If 0 <> nRet Then
                MsgBox("Fail to set hardware trigger")
            End If
        End If

        CheckBoxSoftware.Enabled = True

        If (RadioButtonTriggerOn.Checked And CheckBoxSoftware.Checked) = True Then
            ButtonSoftwareOnce.Enabled = True
        Else
            ButtonSoftwareOnce.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Sends one software trigger command. The button is enabled only when trigger mode is on with
    ''' the software source, the state in which this command applies.
    ''' </summary>
    Private Sub ButtonSoftwareOnce_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSoftwareOnce.Click
        'Trigger Once
        Dim nRet As Integer = dev.MV_CC_SetCommandValue_NET("TriggerSoftware")
        If 0 <> nRet Then
            MsgBox("Fail to software trigger once")
        End If
    End Sub

    ''' <summary>
    ''' The four format savers share one pattern: require grabbing, reject custom pixel formats,
    ''' take the writer lock, check that a frame has been copied, save from m_pBufForDriver, and
    ''' release the lock on every exit path. The lock is held through the whole file write, so frame
    ''' copies wait until it is released and cannot overwrite the buffer mid-save.
    ''' </summary>
    Private Sub ButtonSaveBmp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BMPToolStripMenuItem.Click
        If m_bIsGrabbing = False Then
            MsgBox("Not Start Grabbing!")
            Return
        End If

        ' This test reads m_stFrameInfo before the lock is taken, so it sees the most recently
        ' copied frame.
        If True = IsCustomPixelFormat(m_stFrameInfo.enPixelType) Then
            MsgBox("Not Support!")
            Return
        End If

        Dim nRet As Integer
        Dim pData As IntPtr
        Dim stSaveParam As MyCamera.MV_SAVE_IMG_TO_FILE_PARAM = New MyCamera.MV_SAVE_IMG_TO_FILE_PARAM

        m_ReadWriteLock.AcquireWriterLock(Threading.Timeout.Infinite)
        If 0 = m_stFrameInfo.nFrameLen Then
            m_ReadWriteLock.ReleaseWriterLock()
            MsgBox("Save Bmp Fail!")
            Return
        End If

        ' The SDK is given the address of the managed copy, because the receive thread has already
        ' freed the driver's buffer for that frame.
        pData = Marshal.UnsafeAddrOfPinnedArrayElement(m_pBufForDriver, 0)

        'ch:设置待存入的图像数据 | en:Set Image Data
        stSaveParam.pData = pData
        stSaveParam.nDataLen = m_stFrameInfo.nFrameLen
        stSaveParam.enPixelType = m_stFrameInfo.enPixelType
        stSaveParam.nWidth = m_stFrameInfo.nWidth
        stSaveParam.nHeight = m_stFrameInfo.nHeight
        stSaveParam.enImageType = MyCamera.MV_SAVE_IAMGE_TYPE.MV_Image_Bmp
        ' ch: 插值方法, 可跳过 (0-快速, 1-最优, 2-最优+, 3-最优+Gamma校正) | en:interpolation method
        stSaveParam.iMethodValue = 2
        ' The name carries width, height and frame number: a 1440 by 1080 frame numbered 57 gives
        ' "Image_w1440_h1080_fn57.bmp". It has no folder, so it is resolved against the current
        ' working directory, not savePath.
        stSaveParam.pImagePath = "Image_w" + stSaveParam.nWidth.ToString + "_h" + stSaveParam.nHeight.ToString + "_fn" + m_stFrameInfo.nFrameNum.ToString + ".bmp"

        'ch:保存Bmp图片 | en:Save Bmp Image
        nRet = dev.MV_CC_SaveImageToFile_NET(stSaveParam)
        ' The lock is released on both the failure and the success path; otherwise the receive
        ' thread would wait forever in AcquireWriterLock.
        If 0 <> nRet Then
            m_ReadWriteLock.ReleaseWriterLock()
            MsgBox("Save Image fail!")
            Return
        End If
        m_ReadWriteLock.ReleaseWriterLock()

        MsgBox("Save BMP succeed")

    End Sub

    ''' <summary>
    ''' JPEG variant of ButtonSaveBmp_Click. It differs only in image type, file extension and
    ''' nQuality, which is set to 80.
    ''' </summary>
    Private Sub ButtonSaveJpg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles JPGToolStripMenuItem.Click
        If m_bIsGrabbing = False Then
            MsgBox("Not Start Grabbing!")
            Return
        End If

        If True = IsCustomPixelFormat(m_stFrameInfo.enPixelType) Then
            MsgBox("Not Support!")
            Return
        End If

        Dim nRet As Integer
        Dim pData As IntPtr
        Dim stSaveParam As MyCamera.MV_SAVE_IMG_TO_FILE_PARAM = New MyCamera.MV_SAVE_IMG_TO_FILE_PARAM

        m_ReadWriteLock.AcquireWriterLock(Threading.Timeout.Infinite)
        If 0 = m_stFrameInfo.nFrameLen Then
            m_ReadWriteLock.ReleaseWriterLock()
            MsgBox("Save Jpeg Fail!")
            Return
        End If

        pData = Marshal.UnsafeAddrOfPinnedArrayElement(m_pBufForDriver, 0)

        'ch:设置待存入的图像数据 | en:Set Image Data
        stSaveParam.pData = pData
        stSaveParam.nDataLen = m_stFrameInfo.nFrameLen
        stSaveParam.enPixelType = m_stFrameInfo.enPixelType
        stSaveParam.nWidth = m_stFrameInfo.nWidth
        stSaveParam.nHeight = m_stFrameInfo.nHeight
        stSaveParam.enImageType = MyCamera.MV_SAVE_IAMGE_TYPE.MV_Image_Jpeg
        ' ch: 插值方法, 可跳过 (0-快速, 1-最优, 2-最优+, 3-最优+Gamma校正) | en:interpolation method
        stSaveParam.iMethodValue = 2
        stSaveParam.nQuality = 80
        stSaveParam.pImagePath = "Image_w" + stSaveParam.nWidth.ToString + "_h" + stSaveParam.nHeight.ToString + "_fn" + m_stFrameInfo.nFrameNum.ToString + ".jpg"
        'ch:保存Jpeg图片 | en:Save Jpeg Image
        nRet = dev.MV_CC_SaveImageToFile_NET(stSaveParam)
        If 0 <> nRet Then
            m_ReadWriteLock.ReleaseWriterLock()
            MsgBox("Save Image fail!")
            Return
        End If
        m_ReadWriteLock.ReleaseWriterLock()
        MsgBox("Save Jpeg succeed")


    End Sub

    ''' <summary>
    ''' PNG variant: image type MV_Image_Png, nQuality 8 and a .png name.
    ''' </summary>
    Private Sub ButtonSavePng_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PNGToolStripMenuItem.Click
        If m_bIsGrabbing = False Then
            MsgBox("Not Start Grabbing!")
            Return
        End If

        If True = IsCustomPixelFormat(m_stFrameInfo.enPixelType) Then
            MsgBox("Not Support!")
            Return
        End If

        Dim nRet As Integer
        Dim pData As IntPtr
        Dim stSaveParam As MyCamera.MV_SAVE_IMG_TO_FILE_PARAM = New MyCamera.MV_SAVE_IMG_TO_FILE_PARAM

        m_ReadWriteLock.AcquireWriterLock(Threading.Timeout.Infinite)
        If 0 = m_stFrameInfo.nFrameLen Then
            m_ReadWriteLock.ReleaseWriterLock()
            MsgBox("Save Png Fail!")
            Return
        End If

        pData = Marshal.UnsafeAddrOfPinnedArrayElement(m_pBufForDriver, 0)

        'ch:设置待存入的图像数据 | en:Set Image Data
        stSaveParam.pData = pData
        stSaveParam.nDataLen = m_stFrameInfo.nFrameLen
        stSaveParam.enPixelType = m_stFrameInfo.enPixelType
        stSaveParam.nWidth = m_stFrameInfo.nWidth
        stSaveParam.nHeight = m_stFrameInfo.nHeight
        stSaveParam.enImageType = MyCamera.MV_SAVE_IAMGE_TYPE.MV_Image_Png
        stSaveParam.nQuality = 8
        ' ch: 插值方法, 可跳过 (0-快速, 1-最优, 2-最优+, 3-最优+Gamma校正) | en:interpolation method
        stSaveParam.iMethodValue = 2
        stSaveParam.pImagePath = "Image_w" + stSaveParam.nWidth.ToString + "_h" + stSaveParam.nHeight.ToString + "_fn" + m_stFrameInfo.nFrameNum.ToString + ".png"
        'ch:保存png图片 | en:Save png Image
        nRet = dev.MV_CC_SaveImageToFile_NET(stSaveParam)
        If 0 <> nRet Then
            m_ReadWriteLock.ReleaseWriterLock()
            MsgBox("Save Image fail!")
            Return
        End If
        m_ReadWriteLock.ReleaseWriterLock()
        MsgBox("Save Png succeed")
    End Sub

    ''' <summary>
    ''' TIFF variant: no quality is set, and the name ends in .tif.
    ''' </summary>
    Private Sub ButtonSaveTiff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TIFFToolStripMenuItem.Click
        If m_bIsGrabbing = False Then
            MsgBox("Not Start Grabbing!")
            Return
        End If

        If True = IsCustomPixelFormat(m_stFrameInfo.enPixelType) Then
            MsgBox("Not Support!")
            Return
        End If

        Dim nRet As Integer
        Dim pData As IntPtr
        Dim stSaveParam As MyCamera.MV_SAVE_IMG_TO_FILE_PARAM = New MyCamera.MV_SAVE_IMG_TO_FILE_PARAM

        m_ReadWriteLock.AcquireWriterLock(Threading.Timeout.Infinite)
        If 0 = m_stFrameInfo.nFrameLen Then
            m_ReadWriteLock.ReleaseWriterLock()
            MsgBox("Save Tiff Fail!")
            Return
        End If

        pData = Marshal.UnsafeAddrOfPinnedArrayElement(m_pBufForDriver, 0)

        'ch:设置待存入的图像数据 | en:Set Image Data
        stSaveParam.pData = pData
        stSaveParam.nDataLen = m_stFrameInfo.nFrameLen
        stSaveParam.enPixelType = m_stFrameInfo.enPixelType
        stSaveParam.nWidth = m_stFrameInfo.nWidth
        stSaveParam.nHeight = m_stFrameInfo.nHeight
        stSaveParam.enImageType = MyCamera.MV_SAVE_IAMGE_TYPE.MV_Image_Tif
        ' ch: 插值方法, 可跳过 (0-快速, 1-最优, 2-最优+, 3-最优+Gamma校正) | en:interpolation method
        stSaveParam.iMethodValue = 2
        stSaveParam.pImagePath = "Image_w" + stSaveParam.nWidth.ToString + "_h" + stSaveParam.nHeight.ToString + "_fn" + m_stFrameInfo.nFrameNum.ToString + ".tif"
        'ch:保存tiff图片 | en:Save tiff Image
        nRet = dev.MV_CC_SaveImageToFile_NET(stSaveParam)
        If 0 <> nRet Then
            m_ReadWriteLock.ReleaseWriterLock()
            MsgBox("Save Image fail!")
            Return
        End If
        m_ReadWriteLock.ReleaseWriterLock()
        MsgBox("Save Tiff succeed")
    End Sub

    ''' <summary>
    ''' Reads exposure, gain, resulting frame rate, width and height into the text boxes. Each read
    ''' is independent: a failure shows its message, the box is still filled from the value struct,
    ''' and the next read goes ahead. A fresh struct is created before each later read of the same
    ''' type.
    ''' </summary>
    Private Sub ButtonParamGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonParamGet.Click
        'Get Exposure Time
        Dim nRet As Integer

        Dim floatValue As MyCamera.MVCC_FLOATVALUE = New MyCamera.MVCC_FLOATVALUE()

        'ch:获取曝光时间 | en:Get Exposure Time
        nRet = dev.MV_CC_GetFloatValue_NET("ExposureTime", floatValue)
        If 0 <> nRet Then
            MsgBox("Fail to get exposure time")
        End If

        TextBoxExposureTime.Text = Convert.ToString(floatValue.fCurValue)

        'Get Gain
        floatValue = New MyCamera.MVCC_FLOATVALUE()

        'ch:获取增益 | en:Get Gain
        nRet = dev.MV_CC_GetFloatValue_NET("Gain", floatValue)
        If 0 <> nRet Then
            MsgBox("Fail to get gain")
        End If

        TextBoxGain.Text = Convert.ToString(floatValue.fCurValue)

        'Get Frame Rate
        floatValue = New MyCamera.MVCC_FLOATVALUE()

        'ch:获取帧率 | en:Get Frame Rate
        nRet = dev.MV_CC_GetFloatValue_NET("ResultingFrameRate", floatValue)
        If 0 <> nRet Then
            MsgBox("Fail to get frame rate")
        End If

        ' The box shows ResultingFrameRate, while ButtonParamSet_Click writes the box's value to
        ' AcquisitionFrameRate.
        TextBoxFrameRate.Text = Convert.ToString(floatValue.fCurValue)

        'Get ROI Frame Width
        Dim intValue As MyCamera.MVCC_INTVALUE = New MyCamera.MVCC_INTVALUE()

        'ch:获取ROI Width | en:Get Roi Width
        nRet = dev.MV_CC_GetIntValue_NET("Width", intValue)
        If 0 <> nRet Then
            MsgBox("Fail to get Width")
        End If

        TextBoxWidth.Text = Convert.ToString(intValue.nCurValue)

        intValue = New MyCamera.MVCC_INTVALUE()

        'ch:获取ROI Height | en:Get Roi Height
        nRet = dev.MV_CC_GetIntValue_NET("Height", intValue)
        If 0 <> nRet Then
            MsgBox("Fail to get Height")
        End If

        TextBoxHeight.Text = Convert.ToString(intValue.nCurValue)
    End Sub

    ''' <summary>
    ''' All five boxes are parsed before anything is sent, so a bad entry in any one of them aborts
    ''' without changing the camera. Exposure, gain and frame rate are then written with the auto
    ''' modes turned off. The size is checked, rounded and applied with grabbing stopped, and
    ''' grabbing is always started afterwards, even if it was stopped when the button was pressed.
    ''' </summary>
    Private Sub ButtonParamSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonParamSet.Click
        Dim ExposureTime As Single = 0
        Dim FrameRate As Single = 0
        Dim Gain As Single = 0

        Dim FrameWidth As UInt32 = 0
        Dim FrameHeight As UInt32 = 0

        Try
            ExposureTime = Convert.ToSingle(TextBoxExposureTime.Text)
            Gain = Convert.ToSingle(TextBoxGain.Text)
            FrameRate = Convert.ToSingle(TextBoxFrameRate.Text)
            FrameWidth = Convert.ToUInt32(TextBoxWidth.Text)
            FrameHeight = Convert.ToUInt32(TextBoxHeight.Text)
        Catch
            MsgBox("Incorrect parameter format")
            Exit Sub
        Finally

        End Try
        ' The limits are fixed at 32 to 1440 wide and 32 to 1080 high. Because 32, 1440 and 1080
        ' are multiples of the rounding steps below, rounding down keeps a valid size within
        ' range.
        If FrameWidth < 32 Or FrameWidth > 1440 Or FrameHeight < 32 Or FrameHeight > 1080 Then
            MessageBox.Show("Size is illegal")
            Exit Sub
        End If
        Dim nRet As Integer

        ' Auto exposure is turned off only in free-run mode; auto gain is turned off in both
        ' modes.
        If RadioButtonTriggerOff.Checked = True Then
            'ch:关闭自动曝光 | en:Close auto exposure
            nRet = dev.MV_CC_SetEnumValue_NET("ExposureAuto", 0)
            If 0 <> nRet Then
                MsgBox("Fail to close auto-exposure")
            End If
        End If

        'ch:关闭自动gain | en:Close auto gain
        nRet = dev.MV_CC_SetEnumValue_NET("GainAuto", 0)
        If 0 <> nRet Then
            MsgBox("Fail to close auto-gain")
        End If

        'ch:设置曝光时间 | en:Set Exposure Time
        nRet = dev.MV_CC_SetFloatValue_NET("ExposureTime", ExposureTime)
        If 0 <> nRet Then
            MsgBox("Fail to set exposure time")
        End If

        'ch:设置增益 | en:Set Gain
        nRet = dev.MV_CC_SetFloatValue_NET("Gain", Gain)
        If 0 <> nRet Then
            MsgBox("Fail to set gain")
        End If

        'ch:设置帧率 | en:Set Frame rate
        nRet = dev.MV_CC_SetBoolValue_NET("AcquisitionFrameRateEnable", True)
        If 0 <> nRet Then
            MsgBox("Set frame rate enable fail")
        End If

        ' The rate is written after the enable flag, and it is still attempted even if enabling
        ' failed.
        nRet = dev.MV_CC_SetFloatValue_NET("AcquisitionFrameRate", FrameRate)
        If 0 <> nRet Then
            MsgBox("Fail to set frame rate")
        End If

        ' Width is rounded down to a multiple of 16 and height to a multiple of 4, so 1000 by 750
        ' becomes 992 by 748.
        FrameWidth = (FrameWidth \ 16) * 16
        FrameHeight = (FrameHeight \ 4) * 4

        ' The size is changed only with grabbing stopped, which joins the receive thread first.
        If m_bIsGrabbing Then
            ButtonStopGrabbing_Click(Nothing, Nothing)
        End If
        nRet = dev.MV_CC_SetIntValue_NET("Width", FrameWidth)
        If 0 <> nRet Then
            MsgBox("set width Fail!")
        End If

        nRet = dev.MV_CC_SetIntValue_NET("Height", FrameHeight)
        If 0 <> nRet Then
            MsgBox("set Height Fail!")
        End If
        ButtonStartGrabbing_Click(Nothing, Nothing)
        'Get Paramters and Display
        ButtonParamGet_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Returns the UI to the device-chosen, not-opened state, where only Search, Open and the list
    ''' are usable. m_nDeviceIndex takes the new selection, which ButtonOpenDevice_Click reads next.
    ''' </summary>
    Private Sub ComboBoxDeviceList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Combox Device List Changed
        m_nDeviceIndex = CUInt(ComboBoxDeviceList.SelectedIndex)

        GroupBoxGrabImage.Enabled = False
        GroupBoxParam.Enabled = False
        SaveImgToolStripMenuItem.Enabled = False
        ComboBoxDeviceList.Enabled = True
        SearchDeviceToolStripMenuItem.Enabled = True
        OpenDeviceToolStripMenuItem.Enabled = True
        CloseDeviceToolStripMenuItem.Enabled = False
        RadioButtonTriggerOff.Enabled = False
        RadioButtonTriggerOn.Enabled = False
        ButtonStartGrabbing.Enabled = False
        ButtonStopGrabbing.Enabled = False
        CheckBoxSoftware.Enabled = False
        ButtonSoftwareOnce.Enabled = False
        BMPToolStripMenuItem.Enabled = False
        JPGToolStripMenuItem.Enabled = False
        TIFFToolStripMenuItem.Enabled = False
        PNGToolStripMenuItem.Enabled = False
        TextBoxExposureTime.Enabled = False
        TextBoxGain.Enabled = False
        TextBoxFrameRate.Enabled = False
        ButtonParamGet.Enabled = False
        ButtonParamSet.Enabled = False

    End Sub

    ''' <summary>
    ''' Stops the receive thread before closing so it cannot use dev after the close. The close and
    ''' destroy results are not checked, so the form closes regardless.
    ''' </summary>
    Private Sub BasicDemo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        If m_bIsGrabbing = True Then
            m_bIsGrabbing = False
            m_hGrabHandle.Join()
        End If

        Dim nRet As Integer = 0

        'Close Device
        nRet = dev.MV_CC_CloseDevice_NET()

        'Destroy Device
        dev.MV_CC_DestroyDevice_NET()
    End Sub

    ''' <summary>
    ''' Tests only the top bit of the pixel type. &amp;H80000000 is the Integer with only bit 31
    ''' set, so the mask keeps that bit alone: &amp;H8000000A gives &amp;H80000000 and returns True,
    ''' while &amp;H0000000A gives 0 and returns False.
    ''' </summary>
    Public Function IsCustomPixelFormat(ByVal enPixelFormat As MyCamera.MvGvspPixelType) As Boolean
        Dim ret As Integer = enPixelFormat And &H80000000
        If ret <> &H80000000 Then
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Each click opens a new, separate SerialPortCommunication window.
    ''' </summary>
    Private Sub SerialPortToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SerialPortToolStripMenuItem.Click
        Dim Form = New SerialPortCommunication()
        Form.Show()
    End Sub

    Private Sub openPortToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles openPortToolStripMenuItem.Click
        ' The port is opened through SerialPortCommunication. SerialPort1.IsOpen is then read to
        ' decide whether the close item is enabled.
        SerialPortCommunication.btnPortOpen_Click(sender, e)
        If SerialPort1.IsOpen = True Then
            closePortToolStripMenuItem.Enabled = True
        End If
    End Sub

    Private Sub closePortToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closePortToolStripMenuItem.Click
        SerialPortCommunication.btnPortClose_Click(sender, e)
        If SerialPort1.IsOpen = False Then
            closePortToolStripMenuItem.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Asks for the position and compares it with Pos. The reply must hold eight hex digits at
    ''' index 4 to 11; they are parsed as a 32-bit two's-complement value, so "FFFFFF9C" yields
    ''' -100. A reply shorter than 12 characters makes Substring throw.
    ''' </summary>
    Private Function PosAchieved(ByVal Pos) As Boolean

        Dim received As String = SerialPortCommunication.commandSend("POS", -1)
        Dim currPositionHex = "0x" + received.Substring(4, 8)
        Dim currPositionDec As Integer = Convert.ToInt32(currPositionHex, 16)

        If currPositionDec = Pos Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Parses the position the same way as PosAchieved, but sends the command with 50 as the second
    ''' argument. The scan loop uses it to wait until the stage passes the start position.
    ''' </summary>
    Private Function GetPos() As Integer

        Dim received As String = SerialPortCommunication.commandSend("POS", 50)
        Dim currPositionHex = "0x" + received.Substring(4, 8)
        Dim currPositionDec As Integer = Convert.ToInt32(currPositionHex, 16)

        Return currPositionDec

    End Function

    ''' <summary>
    ''' Moves the stage through a fixed sequence, each step waiting on a polled reply. It sets speed
    ''' 2000 and jogs +X until the ERD X reply matches one of the two strings below. It then moves
    ''' to 75000 counts below the current position, and finally homes; from position 10000, for
    ''' example, it sends "PAB -65000". Each wait repeats its query until the reply matches.
    ''' </summary>
    Private Sub initHomeSearch()

        SerialPortCommunication.commandSend("SPD 2000", -1)
        SerialPortCommunication.commandSend("JOG X", -1)
        Dim currPositionDec As Integer
        Dim checkPos As String

        Do
            checkPos = SerialPortCommunication.commandSend("ERD X", -1)
            ' The reply strings must match exactly, including the trailing carriage return
            ' (vbCr).
            If (checkPos = "ERD X0400" + vbCr Or checkPos = "ERD X6400" + vbCr) Then Exit Do
        Loop


        ' The position is read and parsed as in GetPos, then 75000 is subtracted before the
        ' absolute move.
        currPositionDec = Convert.ToInt32("0x" + SerialPortCommunication.commandSend("POS", -1).Substring(4, 8), 16) - 75000
        SerialPortCommunication.commandSend("PAB " + currPositionDec.ToString, -1)
        ' Waits until the speed reply exactly equals the zero-speed text, including its padding
        ' and trailing vbCr, before sending the next command.
        Do
            If SerialPortCommunication.commandSend("SPD", -1) = "SPD        0,       0" + vbCr Then
                Exit Do
            End If
        Loop

        ' Home is sent only after the absolute move has stopped, and the method returns only after
        ' homing has stopped as well.
        SerialPortCommunication.commandSend("HOM X", -1)
        Do
            If SerialPortCommunication.commandSend("SPD", -1) = "SPD        0,       0" + vbCr Then
                Exit Do
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Saves the current frame as a BMP in savePath, but only if its frame number differs from
    ''' preFrameNum. When there is no new frame it returns False without a message, unlike the other
    ''' failures, so btnStartCapture_Click can keep polling. preFrameNum is passed ByRef and updated
    ''' before the lock and the save, so the caller sees the frame as taken even if saving then
    ''' fails.
    ''' </summary>
    Private Function CaptureImg(ByRef preFrameNum) As Boolean
        If m_bIsGrabbing = False Then
            MsgBox("Not Start Grabbing!")
            Return False
        End If

        If True = IsCustomPixelFormat(m_stFrameInfo.enPixelType) Then
            MsgBox("Not Support!")
            Return False
        End If

        'If nFrameNum = preFrameNum then keep waiting for new frame
        If m_stFrameInfo.nFrameNum = preFrameNum Then Return False
        preFrameNum = m_stFrameInfo.nFrameNum

        Dim nRet As Integer
        Dim pData As IntPtr
        Dim stSaveParam As MyCamera.MV_SAVE_IMG_TO_FILE_PARAM = New MyCamera.MV_SAVE_IMG_TO_FILE_PARAM

        m_ReadWriteLock.AcquireWriterLock(Threading.Timeout.Infinite)

        If 0 = m_stFrameInfo.nFrameLen Then
            m_ReadWriteLock.ReleaseWriterLock()
            MsgBox("Save BMP Fail!")
            Return False
        End If

        pData = Marshal.UnsafeAddrOfPinnedArrayElement(m_pBufForDriver, 0)

        'ch:设置待存入的图像数据 | en:Set Image Data
        stSaveParam.pData = pData
        stSaveParam.nDataLen = m_stFrameInfo.nFrameLen
        stSaveParam.enPixelType = m_stFrameInfo.enPixelType
        stSaveParam.nWidth = m_stFrameInfo.nWidth
        stSaveParam.nHeight = m_stFrameInfo.nHeight
        stSaveParam.enImageType = MyCamera.MV_SAVE_IAMGE_TYPE.MV_Image_Bmp
        ' ch: 插值方法, 可跳过 (0-快速, 1-最优, 2-最优+, 3-最优+Gamma校正) | en:interpolation method
        stSaveParam.iMethodValue = 2
        ' For example, a 720 by 540 frame numbered 12 is saved as savePath +
        ' "\Image_w720_h540_fn12.bmp".
        stSaveParam.pImagePath = savePath + "\Image_w" + stSaveParam.nWidth.ToString + "_h" + stSaveParam.nHeight.ToString + "_fn" + m_stFrameInfo.nFrameNum.ToString + ".bmp"

        'ch:保存Bmp图片 | en:Save Bmp Image
        nRet = dev.MV_CC_SaveImageToFile_NET(stSaveParam)
        If 0 <> nRet Then
            m_ReadWriteLock.ReleaseWriterLock()
            MsgBox("Save Image fail!")
            Return False
        End If
        m_ReadWriteLock.ReleaseWriterLock()
        Return True
    End Function

    ''' <summary>
    ''' The same save without the frame-number check, written to the fixed relative name
    ''' ROIpause.bmp. PictureBoxDisplay_MouseDown loads that file and PictureBoxDisplay_MouseUp
    ''' deletes it, and each call overwrites the previous file.
    ''' </summary>
    Private Function CaptureImg() As Boolean
        If m_bIsGrabbing = False Then
            MsgBox("Not Start Grabbing!")
            Return False
        End If

        If True = IsCustomPixelFormat(m_stFrameInfo.enPixelType) Then
            MsgBox("Not Support!")
            Return False
        End If

        Dim nRet As Integer
        Dim pData As IntPtr
        Dim stSaveParam As MyCamera.MV_SAVE_IMG_TO_FILE_PARAM = New MyCamera.MV_SAVE_IMG_TO_FILE_PARAM

        m_ReadWriteLock.AcquireWriterLock(Threading.Timeout.Infinite)

        If 0 = m_stFrameInfo.nFrameLen Then
            m_ReadWriteLock.ReleaseWriterLock()
            MsgBox("Save ROIpause Fail!")
            Return False
        End If

        pData = Marshal.UnsafeAddrOfPinnedArrayElement(m_pBufForDriver, 0)

        'ch:设置待存入的图像数据 | en:Set Image Data
        stSaveParam.pData = pData
        stSaveParam.nDataLen = m_stFrameInfo.nFrameLen
        stSaveParam.enPixelType = m_stFrameInfo.enPixelType
        stSaveParam.nWidth = m_stFrameInfo.nWidth
        stSaveParam.nHeight = m_stFrameInfo.nHeight
        stSaveParam.enImageType = MyCamera.MV_SAVE_IAMGE_TYPE.MV_Image_Bmp
        ' ch: 插值方法, 可跳过 (0-快速, 1-最优, 2-最优+, 3-最优+Gamma校正) | en:interpolation method
        stSaveParam.iMethodValue = 2
        stSaveParam.pImagePath = "ROIpause.bmp"

        'ch:保存Bmp图片 | en:Save Bmp Image
        nRet = dev.MV_CC_SaveImageToFile_NET(stSaveParam)
        If 0 <> nRet Then
            m_ReadWriteLock.ReleaseWriterLock()
            MsgBox("Save ROIpause fail!")
            Return False
        End If
        m_ReadWriteLock.ReleaseWriterLock()
        Return True
    End Function

    ''' <summary>
    ''' Runs a scan: check the port and inputs, home, reach the pre-scan position, and start jogging
    ''' +X at SPEED. Once the stage is past startingPos and up to speed, it saves new frames until
    ''' the count is reached. It all runs on the UI thread, so the form handles no other events
    ''' until this returns.
    ''' </summary>
    Private Sub btnStartCapture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartCapture.Click

        If SerialPort1.IsOpen = False Then
            MessageBox.Show("Port could not open.", "Attention", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        If textboxSpeed.Text = "" Or textboxStartPOS.Text = "" Or textboxsaveImgNum.Text = "" Then
            MessageBox.Show("please input the POS and SPEED !")
            Exit Sub
        End If

        Dim preFrameNum As UInteger = 0
        ' The text boxes are converted to Integer implicitly, so text that is not a whole number
        ' throws here.
        Dim SPEED As Integer = textboxSpeed.Text
        Dim startingPos As Integer = textboxStartPOS.Text
        initHomeSearch()

        ' -80000 is both the initial value and the value set by the 375, 1500 and 6000 presets.
        If startingLine = -80000 Then
            SerialPortCommunication.commandSend("JOG -X", -1)
            Do
                ' The speed reply's characters at index 8 to 11 are parsed. For "SPD        0,
                ' 0" they are "   0", which parses to 0 because surrounding spaces are allowed.
                If Convert.ToInt32(SerialPortCommunication.commandSend("SPD", -1).Substring(8, 4)) = 0 Then Exit Do
            Loop
        Else
            SerialPortCommunication.commandSend("PAB " & startingLine, -1)
            Do
                If Convert.ToInt32(SerialPortCommunication.commandSend("SPD", -1).Substring(8, 4)) = 0 Then Exit Do
            Loop
        End If

        ' & builds the command text from the number, so a SPEED of 2400 sends "SPD 2400".
        SerialPortCommunication.commandSend("SPD " & SPEED, -1)
        SerialPortCommunication.commandSend("JOG X", -1)

        Do
            ' VB's And evaluates both sides, so every pass sends both the POS query and the SPD
            ' query. The loop ends once the position is past startingPos and the reported speed
            ' has reached SPEED.
            If GetPos() > startingPos And Convert.ToInt32(SerialPortCommunication.commandSend("SPD", -1).Substring(8, 4)) >= SPEED Then Exit Do
        Loop

        Dim totalCaptureNumber As Integer = textboxsaveImgNum.Text
        Dim capturedNumber As Integer = 0
        ' Only saves of a new frame count. With a total of 0 or less, one capture is still
        ' attempted before the loop exits. A failed save of a new frame, or a state that no new
        ' frame changes, ends the scan after CaptureImg's message.
        Do
            ' lastFrameNum lets the ElseIf tell two cases apart. If preFrameNum is unchanged, no
            ' new frame has arrived yet and polling continues; if it changed, a new frame failed
            ' to save and the scan stops.
            Dim lastFrameNum As UInteger = preFrameNum
            If CaptureImg(preFrameNum) Then
                capturedNumber = capturedNumber + 1
            ElseIf preFrameNum <> lastFrameNum Or m_bIsGrabbing = False Or IsCustomPixelFormat(m_stFrameInfo.enPixelType) Then
                Exit Sub
            End If
            If capturedNumber >= totalCaptureNumber Then Exit Do
        Loop
        ' Shown only when the loop reaches the count; an early Exit Sub skips it.
        MessageBox.Show("拍照完成")

    End Sub

    ''' <summary>
    ''' savePath changes only when a folder was chosen, and the message shows the current path
    ''' either way.
    ''' </summary>
    Private Sub btnSelectSavePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SavePathToolStripMenuItem.Click
        savePathDialog.ShowDialog()
        If savePathDialog.SelectedPath <> "" Then savePath = savePathDialog.SelectedPath
        MessageBox.Show("SavePath redirected to: " + savePath)
    End Sub

    ''' <summary>
    ''' Binning is changed only with grabbing stopped. Grabbing is then restarted unconditionally,
    ''' and the parameters are read back so the boxes show the new size.
    ''' </summary>
    Private Sub BinningToolStripMenuItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BinningToolStripMenuItem.CheckedChanged
        Dim nRet As Integer

        If m_bIsGrabbing = True Then
            ButtonStopGrabbing_Click(Nothing, Nothing)
        End If


        If BinningToolStripMenuItem.Checked = True Then
            nRet = dev.MV_CC_SetEnumValue_NET("BinningHorizontal", 2)
            If 0 <> nRet Then
                MsgBox("BinningHorizontal= 2 Fail!")
            End If
        Else
            nRet = dev.MV_CC_SetEnumValue_NET("BinningHorizontal", 1)
            If 0 <> nRet Then
                MsgBox("BinningHorizontal= 2 Fail!")
            End If
        End If

        ButtonStartGrabbing_Click(sender, e)
        'Get Paramters and Display
        ButtonParamGet_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Converts a rectangle drawn in PictureBoxDisplay coordinates into sensor coordinates and
    ''' applies it as Width, Height, OffsetX and OffsetY. The current ROI is read first, because the
    ''' display shows only that region: coordinates are scaled by ROI size over display size and
    ''' then shifted by the current offset. Grabbing is stopped and left stopped; the caller
    ''' restarts it.
    ''' </summary>
    Private Function setROI(ByVal Rect As Rectangle) As Boolean

        Dim nRet As Integer
        Dim Width, Height, OffsetX, OffsetY As Integer
        Dim intValue As MyCamera.MVCC_INTVALUE = New MyCamera.MVCC_INTVALUE()
        dev.MV_CC_GetIntValue_NET("Width", intValue)
        Width = intValue.nCurValue

        dev.MV_CC_GetIntValue_NET("Height", intValue)
        Height = intValue.nCurValue
        dev.MV_CC_GetIntValue_NET("OffsetX", intValue)
        OffsetX = intValue.nCurValue
        dev.MV_CC_GetIntValue_NET("OffsetY", intValue)
        OffsetY = intValue.nCurValue

        Dim displayHeight, displayWidth As Integer
        displayWidth = PictureBoxDisplay.Width
        displayHeight = PictureBoxDisplay.Height
        ' For example, a Width of 1440 on a 720-pixel-wide display gives a scale of 2, so an X of
        ' 100 with OffsetX 0 becomes 200, and a width of 300 becomes 600.
        Rect.X = CInt((Rect.X * (CDbl(Width) / displayWidth)) + OffsetX)
        Rect.Y = CInt((Rect.Y * (CDbl(Height) / displayHeight)) + OffsetY)
        Rect.Width = CInt(Rect.Width * (CDbl(Width) / displayWidth))
        Rect.Height = CInt(Rect.Height * (CDbl(Height) / displayHeight))

        ' The region must be at least 32 by 32 and fit inside 1440 by 1080; this is checked before
        ' rounding.
        If Rect.Width < 32 Or Rect.Width > 1440 Or Rect.Height < 32 Or Rect.Height > 1080 Or Rect.X < 0 Or Rect.X > 1440 Or Rect.Y < 0 Or Rect.Y > 1080 Or Rect.X + Rect.Width > 1440 Or Rect.Y + Rect.Height > 1080 Then
            MessageBox.Show("ROI size is illegal")
            Return False
        End If
        '16,4
        Dim FrameWidth, FrameHeight As Integer
        ' Width and X are rounded down to multiples of 16, and height and Y to multiples of 4: an
        ' X of 200 becomes 192 and a Y of 150 becomes 148.
        FrameWidth = (Rect.Width \ 16) * 16
        FrameHeight = (Rect.Height \ 4) * 4
        OffsetX = (Rect.X \ 16) * 16
        OffsetY = (Rect.Y \ 4) * 4

        ' ch:设置ROI间隔 | en:Set Roi interval
        If m_bIsGrabbing Then
            ButtonStopGrabbing_Click(Nothing, Nothing)
        End If

        ' A failed write returns at once. Earlier writes stay in place, and later ones are not
        ' attempted.
        nRet = dev.MV_CC_SetIntValue_NET("Width", CType(FrameWidth, UInteger))
        If 0 <> nRet Then
            MsgBox("set width Fail!")
            Return False
        End If

        nRet = dev.MV_CC_SetIntValue_NET("Height", CType(FrameHeight, UInteger))
        If 0 <> nRet Then
            MsgBox("set Height Fail!")
            Return False
        End If

        nRet = dev.MV_CC_SetIntValue_NET("OffsetX", CType(OffsetX, UInteger))
        If 0 <> nRet Then
            MsgBox("set OffsetX Fail!")
            Return False
        End If

        nRet = dev.MV_CC_SetIntValue_NET("OffsetY", CType(OffsetY, UInteger))
        If 0 <> nRet Then
            MsgBox("set OffsetY Fail!")
            Return False
        End If

        'Get Paramters and Display
        ButtonParamGet_Click(Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Anchor corner of the drag in PictureBoxDisplay coordinates, set on mouse down.
    ''' </summary>
    Dim RectStartPoint As Point

    ''' <summary>
    ''' Pressing the mouse freezes the view so the drag happens over a still picture. The current
    ''' frame is saved to ROIpause.bmp, grabbing is stopped, and the file is shown as the PictureBox
    ''' image. If the save fails, nothing else happens and grabbing continues.
    ''' </summary>
    Private Sub PictureBoxDisplay_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBoxDisplay.MouseDown
        If m_bIsGrabbing = False Then
            MsgBox("Not Start Grabbing!")
            Return
        End If

        RectStartPoint = e.Location
        If CaptureImg() = False Then Return
        ButtonStopGrabbing_Click(Nothing, Nothing)
        ' Image.FromFile keeps the file open until the image is disposed, so
        ' PictureBoxDisplay_MouseUp disposes it before deleting the file.
        PictureBoxDisplay.Image = Image.FromFile("./ROIpause.bmp")
        Invalidate()
    End Sub

    Private Sub PictureBoxDisplay_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBoxDisplay.MouseHover
    End Sub

    ''' <summary>
    ''' The selection in display coordinates. It is updated while dragging, painted over the
    ''' picture, and passed to setROI on mouse up.
    ''' </summary>
    Dim Rect As New Rectangle

    Private Sub PictureBoxDisplay_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxDisplay.MouseMove
        ' Only a left-button drag updates the selection.
        If e.Button <> System.Windows.Forms.MouseButtons.Left Then
            Exit Sub
        End If

        Dim pnt As Point = e.Location

        ' Min and Abs make the rectangle valid whatever the drag direction: a start of (100,80)
        ' and a current point of (40,120) give location (40,80) and size (60,40).
        Rect.Location = New Point(Math.Min(RectStartPoint.X, pnt.X), Math.Min(RectStartPoint.Y, pnt.Y))
        Rect.Size = New Size(Math.Abs(RectStartPoint.X - pnt.X), Math.Abs(RectStartPoint.Y - pnt.Y))

        PictureBoxDisplay.Invalidate()
    End Sub

    ''' <summary>
    ''' Applies the selection, then restarts grabbing whether or not setROI succeeded, and releases
    ''' and deletes the paused still. An IOException from the delete only shows a message.
    ''' </summary>
    Private Sub PictureBoxDisplay_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxDisplay.MouseUp
        setROI(Rect)
        ButtonStartGrabbing_Click(Nothing, Nothing)
        Try
            PictureBoxDisplay.Image.Dispose()
            PictureBoxDisplay.Image = Nothing
            System.IO.File.Delete("./ROIpause.bmp")
        Catch ex As System.IO.IOException
            MsgBox("请删除根目录下的ROIpause.bmp图片，即可正常设置ROI")
        End Try
    End Sub
    ''' <summary>
    ''' An alpha of 128 out of 255 makes the selection about half transparent over the image.
    ''' </summary>
    Private selectionBrush As Brush = New SolidBrush(Color.FromArgb(128, 72, 145, 220))

    ''' <summary>
    ''' Paints the rectangle over the image; each call to Invalidate in MouseMove triggers this once
    ''' per drag step.
    ''' </summary>
    Private Sub PictureBoxDisplay_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBoxDisplay.Paint
        e.Graphics.FillRectangle(selectionBrush, Rect)
    End Sub

    ''' <summary>
    ''' Restores the full frame: offsets go to 0 first, then the maximum size is set, halved when
    ''' binning is on, giving 720 by 540. Each failure only warns, and at the end grabbing is
    ''' restarted and the parameters are read back.
    ''' </summary>
    Private Sub MaxFrameToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MaxFrameToolStripMenuItem.Click
        Dim maxWidth As Integer = 1440
        Dim maxHeight As Integer = 1080
        If BinningToolStripMenuItem.Checked = True Then
            maxWidth = maxWidth / 2
            maxHeight = maxHeight / 2
        End If
        Dim nRet As Integer
        If m_bIsGrabbing = True Then
            ButtonStopGrabbing_Click(Nothing, Nothing)
        End If

        nRet = dev.MV_CC_SetIntValue_NET("OffsetX", 0)
        If 0 <> nRet Then
            MsgBox("set OffsetX Fail!")
        End If

        nRet = dev.MV_CC_SetIntValue_NET("OffsetY", 0)
        If 0 <> nRet Then
            MsgBox("set OffsetY Fail!")
        End If

        nRet = dev.MV_CC_SetIntValue_NET("Width", maxWidth)
        If 0 <> nRet Then
            MsgBox("set width Fail!")
        End If

        nRet = dev.MV_CC_SetIntValue_NET("Height", maxHeight)
        If 0 <> nRet Then
            MsgBox("set Height Fail!")
        End If
        ButtonStartGrabbing_Click(sender, e)
        'Get Paramters and Display
        ButtonParamGet_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Press-and-hold jog: mouse down starts jogging in -X and mouse up sends STO X, so the stage
    ''' moves only while the button is held.
    ''' </summary>
    Private Sub ButtonBackward_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ButtonBackward.MouseDown
        SerialPortCommunication.commandSend("JOG -X", -1)
    End Sub

    Private Sub ButtonBackward_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ButtonBackward.MouseUp
        SerialPortCommunication.commandSend("STO X", -1)
    End Sub

    Private Sub ButtonForward_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ButtonForward.MouseDown
        SerialPortCommunication.commandSend("JOG X", -1)
    End Sub

    Private Sub ButtonForward_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ButtonForward.MouseUp
        SerialPortCommunication.commandSend("STO X", -1)
    End Sub

    ''' <summary>
    ''' Returns the camera's ResultingFrameRate. The value passes through an Integer, so it is
    ''' rounded to a whole number: 59.6 becomes 60. On a failed read it shows a message and returns
    ''' whatever value is left in the struct.
    ''' </summary>
    Private Function getFramerate() As Single
        'Get Frame Rate
        Dim frameRate As Integer
        Dim nRet As Integer
        Dim floatValue As MyCamera.MVCC_FLOATVALUE = New MyCamera.MVCC_FLOATVALUE()
        'ch:获取帧率 | en:Get Frame Rate
        nRet = dev.MV_CC_GetFloatValue_NET("ResultingFrameRate", floatValue)
        If 0 <> nRet Then
            MsgBox("Fail to get frame rate")
        End If
        frameRate = floatValue.fCurValue
        Return frameRate
    End Function

    ''' <summary>
    ''' Each preset sets the capture count from the button's Tag, the scan speed as the frame rate
    ''' times a fixed factor, the start position and startingLine. At 60 frames per second this one
    ''' gives 60 × 40 = 2400. The frame rate is read before the Checked test, so the read also
    ''' happens when the button is being unchecked.
    ''' </summary>
    Private Sub RadioButton187_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton187.CheckedChanged
        Dim frameRate As Single = getFramerate()
        Dim SPEED As Integer = Convert.ToInt32(frameRate * 40)

        If RadioButton187.Checked = True Then
            textboxsaveImgNum.Text = RadioButton187.Tag
            textboxSpeed.Text = SPEED.ToString
            textboxStartPOS.Text = "0"
            startingLine = -2000
        End If

    End Sub

    ''' <summary>
    ''' Factor 2.5, so 60 frames per second gives 150. It uses the same start position 0 and
    ''' startingLine -2000 as RadioButton187.
    ''' </summary>
    Private Sub RadioButton2992_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton2992.CheckedChanged
        Dim frameRate As Single = getFramerate()
        Dim SPEED As Integer = Convert.ToInt32(frameRate * 2.5)

        If RadioButton2992.Checked = True Then
            textboxsaveImgNum.Text = RadioButton2992.Tag
            textboxSpeed.Text = SPEED.ToString
            textboxStartPOS.Text = "0"
            startingLine = -2000
        End If
    End Sub

    ''' <summary>
    ''' Factor 1, so the speed equals the frame rate.
    ''' </summary>
    Private Sub RadioButton7480_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton7480.CheckedChanged
        Dim frameRate As Single = getFramerate()
        Dim SPEED As Integer = Convert.ToInt32(frameRate * 1)

        If RadioButton7480.Checked = True Then
            textboxsaveImgNum.Text = RadioButton7480.Tag
            textboxSpeed.Text = SPEED.ToString
            textboxStartPOS.Text = "0"
            startingLine = -2000
        End If
    End Sub

    ''' <summary>
    ''' The presets in this group start at -76500 and set startingLine to -80000. As a result the
    ''' scan jogs -X until the stage stops, instead of moving to an absolute position.
    ''' </summary>
    Private Sub RadioButton375_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton375.CheckedChanged
        Dim frameRate As Single = getFramerate()
        Dim SPEED As Integer = Convert.ToInt32(frameRate * 40)

        If RadioButton375.Checked = True Then
            textboxsaveImgNum.Text = RadioButton375.Tag
            textboxSpeed.Text = SPEED.ToString
            textboxStartPOS.Text = "-76500"
            startingLine = -80000
        End If

    End Sub

    ''' <summary>
    ''' Factor 10, so 60 frames per second gives 600.
    ''' </summary>
    Private Sub RadioButton1500_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1500.CheckedChanged
        Dim frameRate As Single = getFramerate()
        Dim SPEED As Integer = Convert.ToInt32(frameRate * 10)

        If RadioButton1500.Checked = True Then
            textboxsaveImgNum.Text = RadioButton1500.Tag
            textboxSpeed.Text = SPEED.ToString
            textboxStartPOS.Text = "-76500"
            startingLine = -80000
        End If
    End Sub

    ''' <summary>
    ''' Factor 2.5, with the -76500 start position.
    ''' </summary>
    Private Sub RadioButton6000_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton6000.CheckedChanged
        Dim frameRate As Single = getFramerate()
        Dim SPEED As Integer = Convert.ToInt32(frameRate * 2.5)

        If RadioButton6000.Checked = True Then
            textboxsaveImgNum.Text = RadioButton6000.Tag
            textboxSpeed.Text = SPEED.ToString
            textboxStartPOS.Text = "-76500"
            startingLine = -80000
        End If
    End Sub

    ''' <summary>
    ''' Handles both a change in the count box and a change in the speed box's Modified flag. If the
    ''' count matches no preset's Tag, or the speed was edited, every preset is unchecked. Modified
    ''' is then cleared, so a later edit raises ModifiedChanged again.
    ''' </summary>
    Private Sub textboxsaveImgNum_TextChanged(sender As Object, e As EventArgs) Handles textboxsaveImgNum.TextChanged, textboxSpeed.ModifiedChanged
        If (textboxsaveImgNum.Text <> RadioButton375.Tag And textboxsaveImgNum.Text <> RadioButton1500.Tag And textboxsaveImgNum.Text <> RadioButton6000.Tag And textboxsaveImgNum.Text <> RadioButton187.Tag And textboxsaveImgNum.Text <> RadioButton2992.Tag And textboxsaveImgNum.Text <> RadioButton7480.Tag) Or textboxSpeed.Modified = True Then
            RadioButton375.Checked = False
            RadioButton1500.Checked = False
            RadioButton6000.Checked = False
            RadioButton187.Checked = False
            RadioButton2992.Checked = False
            RadioButton7480.Checked = False
            textboxSpeed.Modified = False
        End If
    End Sub

    ''' <summary>
    ''' One click runs enumerate, open device, open port and start grabbing, in that order.
    ''' Enumeration comes first because opening reads the device list and the selected index. Each
    ''' step reports its own failure in a message box, and the next step still runs.
    ''' </summary>
    Private Sub ButtonOneKeyStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOneKeyStart.Click
        ButtonEnumDevice_Click(sender, e)
        ButtonOpenDevice_Click(sender, e)
        SerialPortCommunication.btnPortOpen_Click(sender, e)
        ButtonStartGrabbing_Click(sender, e)
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click

    End Sub

End Class

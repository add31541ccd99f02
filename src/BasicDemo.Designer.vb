<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BasicDemo
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BasicDemo))
        Me.GroupBoxGrabImage = New System.Windows.Forms.GroupBox()
        Me.RadioButtonTriggerOff = New System.Windows.Forms.RadioButton()
        Me.ButtonSoftwareOnce = New System.Windows.Forms.Button()
        Me.CheckBoxSoftware = New System.Windows.Forms.CheckBox()
        Me.ButtonStopGrabbing = New System.Windows.Forms.Button()
        Me.ButtonStartGrabbing = New System.Windows.Forms.Button()
        Me.RadioButtonTriggerOn = New System.Windows.Forms.RadioButton()
        Me.PictureBoxDisplay = New System.Windows.Forms.PictureBox()
        Me.GroupBoxParam = New System.Windows.Forms.GroupBox()
        Me.TextBoxHeight = New System.Windows.Forms.TextBox()
        Me.TextBoxWidth = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ButtonParamSet = New System.Windows.Forms.Button()
        Me.ButtonParamGet = New System.Windows.Forms.Button()
        Me.TextBoxFrameRate = New System.Windows.Forms.TextBox()
        Me.TextBoxGain = New System.Windows.Forms.TextBox()
        Me.TextBoxExposureTime = New System.Windows.Forms.TextBox()
        Me.LabelFrameRate = New System.Windows.Forms.Label()
        Me.LabelGain = New System.Windows.Forms.Label()
        Me.LabelExposureTime = New System.Windows.Forms.Label()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.ButtonForward = New System.Windows.Forms.Button()
        Me.ButtonBackward = New System.Windows.Forms.Button()
        Me.txtPortStatus = New System.Windows.Forms.TextBox()
        Me.textboxStartPOS = New System.Windows.Forms.TextBox()
        Me.textboxSpeed = New System.Windows.Forms.TextBox()
        Me.Label_from = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonOneKeyStart = New System.Windows.Forms.Button()
        Me.btnStartCapture = New System.Windows.Forms.Button()
        Me.savePathDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.textboxsaveImgNum = New System.Windows.Forms.TextBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.DeviceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SearchDeviceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenDeviceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseDeviceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBoxDeviceList = New System.Windows.Forms.ToolStripComboBox()
        Me.串口ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.openPortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoSearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SerialPortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.closePortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.图像ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BinningToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MaxFrameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveImgToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BMPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.JPGToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TIFFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PNGToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SavePathToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBoxCaptureImg = New System.Windows.Forms.GroupBox()
        Me.RadioButton7480 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2992 = New System.Windows.Forms.RadioButton()
        Me.RadioButton187 = New System.Windows.Forms.RadioButton()
        Me.RadioButton6000 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1500 = New System.Windows.Forms.RadioButton()
        Me.RadioButton375 = New System.Windows.Forms.RadioButton()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.GroupBoxPortControl = New System.Windows.Forms.GroupBox()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBoxGrabImage.SuspendLayout()
        CType(Me.PictureBoxDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxParam.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBoxCaptureImg.SuspendLayout()
        Me.GroupBoxPortControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxGrabImage
        '
        Me.GroupBoxGrabImage.Controls.Add(Me.RadioButtonTriggerOff)
        Me.GroupBoxGrabImage.Controls.Add(Me.ButtonSoftwareOnce)
        Me.GroupBoxGrabImage.Controls.Add(Me.CheckBoxSoftware)
        Me.GroupBoxGrabImage.Controls.Add(Me.ButtonStopGrabbing)
        Me.GroupBoxGrabImage.Controls.Add(Me.ButtonStartGrabbing)
        Me.GroupBoxGrabImage.Controls.Add(Me.RadioButtonTriggerOn)
        resources.ApplyResources(Me.GroupBoxGrabImage, "GroupBoxGrabImage")
        Me.GroupBoxGrabImage.Name = "GroupBoxGrabImage"
        Me.GroupBoxGrabImage.TabStop = False
        '
        'RadioButtonTriggerOff
        '
        resources.ApplyResources(Me.RadioButtonTriggerOff, "RadioButtonTriggerOff")
        Me.RadioButtonTriggerOff.Name = "RadioButtonTriggerOff"
        Me.RadioButtonTriggerOff.TabStop = True
        Me.RadioButtonTriggerOff.UseVisualStyleBackColor = True
        '
        'ButtonSoftwareOnce
        '
        resources.ApplyResources(Me.ButtonSoftwareOnce, "ButtonSoftwareOnce")
        Me.ButtonSoftwareOnce.Name = "ButtonSoftwareOnce"
        Me.ButtonSoftwareOnce.UseVisualStyleBackColor = True
        '
        'CheckBoxSoftware
        '
        resources.ApplyResources(Me.CheckBoxSoftware, "CheckBoxSoftware")
        Me.CheckBoxSoftware.Name = "CheckBoxSoftware"
        Me.CheckBoxSoftware.UseVisualStyleBackColor = True
        '
        'ButtonStopGrabbing
        '
        resources.ApplyResources(Me.ButtonStopGrabbing, "ButtonStopGrabbing")
        Me.ButtonStopGrabbing.Name = "ButtonStopGrabbing"
        Me.ButtonStopGrabbing.UseVisualStyleBackColor = True
        '
        'ButtonStartGrabbing
        '
        resources.ApplyResources(Me.ButtonStartGrabbing, "ButtonStartGrabbing")
        Me.ButtonStartGrabbing.Name = "ButtonStartGrabbing"
        Me.ButtonStartGrabbing.UseVisualStyleBackColor = True
        '
        'RadioButtonTriggerOn
        '
        resources.ApplyResources(Me.RadioButtonTriggerOn, "RadioButtonTriggerOn")
        Me.RadioButtonTriggerOn.Name = "RadioButtonTriggerOn"
        Me.RadioButtonTriggerOn.TabStop = True
        Me.RadioButtonTriggerOn.UseVisualStyleBackColor = True
        '
        'PictureBoxDisplay
        '
        Me.PictureBoxDisplay.BackColor = System.Drawing.SystemColors.ControlDark
        resources.ApplyResources(Me.PictureBoxDisplay, "PictureBoxDisplay")
        Me.PictureBoxDisplay.Name = "PictureBoxDisplay"
        Me.PictureBoxDisplay.TabStop = False
        '
        'GroupBoxParam
        '
        Me.GroupBoxParam.Controls.Add(Me.TextBoxHeight)
        Me.GroupBoxParam.Controls.Add(Me.TextBoxWidth)
        Me.GroupBoxParam.Controls.Add(Me.Label5)
        Me.GroupBoxParam.Controls.Add(Me.ButtonParamSet)
        Me.GroupBoxParam.Controls.Add(Me.ButtonParamGet)
        Me.GroupBoxParam.Controls.Add(Me.TextBoxFrameRate)
        Me.GroupBoxParam.Controls.Add(Me.TextBoxGain)
        Me.GroupBoxParam.Controls.Add(Me.TextBoxExposureTime)
        Me.GroupBoxParam.Controls.Add(Me.LabelFrameRate)
        Me.GroupBoxParam.Controls.Add(Me.LabelGain)
        Me.GroupBoxParam.Controls.Add(Me.LabelExposureTime)
        resources.ApplyResources(Me.GroupBoxParam, "GroupBoxParam")
        Me.GroupBoxParam.Name = "GroupBoxParam"
        Me.GroupBoxParam.TabStop = False
        '
        'TextBoxHeight
        '
        resources.ApplyResources(Me.TextBoxHeight, "TextBoxHeight")
        Me.TextBoxHeight.Name = "TextBoxHeight"
        '
        'TextBoxWidth
        '
        resources.ApplyResources(Me.TextBoxWidth, "TextBoxWidth")
        Me.TextBoxWidth.Name = "TextBoxWidth"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'ButtonParamSet
        '
        resources.ApplyResources(Me.ButtonParamSet, "ButtonParamSet")
        Me.ButtonParamSet.Name = "ButtonParamSet"
        Me.ButtonParamSet.UseVisualStyleBackColor = True
        '
        'ButtonParamGet
        '
        resources.ApplyResources(Me.ButtonParamGet, "ButtonParamGet")
        Me.ButtonParamGet.Name = "ButtonParamGet"
        Me.ButtonParamGet.UseVisualStyleBackColor = True
        '
        'TextBoxFrameRate
        '
        resources.ApplyResources(Me.TextBoxFrameRate, "TextBoxFrameRate")
        Me.TextBoxFrameRate.Name = "TextBoxFrameRate"
        '
        'TextBoxGain
        '
        resources.ApplyResources(Me.TextBoxGain, "TextBoxGain")
        Me.TextBoxGain.Name = "TextBoxGain"
        '
        'TextBoxExposureTime
        '
        resources.ApplyResources(Me.TextBoxExposureTime, "TextBoxExposureTime")
        Me.TextBoxExposureTime.Name = "TextBoxExposureTime"
        '
        'LabelFrameRate
        '
        resources.ApplyResources(Me.LabelFrameRate, "LabelFrameRate")
        Me.LabelFrameRate.Name = "LabelFrameRate"
        '
        'LabelGain
        '
        resources.ApplyResources(Me.LabelGain, "LabelGain")
        Me.LabelGain.Name = "LabelGain"
        '
        'LabelExposureTime
        '
        resources.ApplyResources(Me.LabelExposureTime, "LabelExposureTime")
        Me.LabelExposureTime.Name = "LabelExposureTime"
        '
        'ButtonForward
        '
        resources.ApplyResources(Me.ButtonForward, "ButtonForward")
        Me.ButtonForward.Name = "ButtonForward"
        Me.ButtonForward.UseVisualStyleBackColor = True
        '
        'ButtonBackward
        '
        resources.ApplyResources(Me.ButtonBackward, "ButtonBackward")
        Me.ButtonBackward.Name = "ButtonBackward"
        Me.ButtonBackward.UseVisualStyleBackColor = True
        '
        'txtPortStatus
        '
        resources.ApplyResources(Me.txtPortStatus, "txtPortStatus")
        Me.txtPortStatus.Name = "txtPortStatus"
        Me.txtPortStatus.ReadOnly = True
        '
        'textboxStartPOS
        '
        resources.ApplyResources(Me.textboxStartPOS, "textboxStartPOS")
        Me.textboxStartPOS.Name = "textboxStartPOS"
        Me.ToolTip.SetToolTip(Me.textboxStartPOS, resources.GetString("textboxStartPOS.ToolTip"))
        '
        'textboxSpeed
        '
        resources.ApplyResources(Me.textboxSpeed, "textboxSpeed")
        Me.textboxSpeed.Name = "textboxSpeed"
        '
        'Label_from
        '
        resources.ApplyResources(Me.Label_from, "Label_from")
        Me.Label_from.Name = "Label_from"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ButtonOneKeyStart
        '
        resources.ApplyResources(Me.ButtonOneKeyStart, "ButtonOneKeyStart")
        Me.ButtonOneKeyStart.Name = "ButtonOneKeyStart"
        Me.ButtonOneKeyStart.UseVisualStyleBackColor = True
        '
        'btnStartCapture
        '
        resources.ApplyResources(Me.btnStartCapture, "btnStartCapture")
        Me.btnStartCapture.Name = "btnStartCapture"
        Me.btnStartCapture.UseVisualStyleBackColor = True
        '
        'savePathDialog
        '
        resources.ApplyResources(Me.savePathDialog, "savePathDialog")
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'textboxsaveImgNum
        '
        resources.ApplyResources(Me.textboxsaveImgNum, "textboxsaveImgNum")
        Me.textboxsaveImgNum.Name = "textboxsaveImgNum"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(28, 28)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeviceToolStripMenuItem, Me.ComboBoxDeviceList, Me.串口ToolStripMenuItem, Me.图像ToolStripMenuItem})
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'DeviceToolStripMenuItem
        '
        Me.DeviceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SearchDeviceToolStripMenuItem, Me.OpenDeviceToolStripMenuItem, Me.CloseDeviceToolStripMenuItem})
        Me.DeviceToolStripMenuItem.Name = "DeviceToolStripMenuItem"
        resources.ApplyResources(Me.DeviceToolStripMenuItem, "DeviceToolStripMenuItem")
        '
        'SearchDeviceToolStripMenuItem
        '
        Me.SearchDeviceToolStripMenuItem.Name = "SearchDeviceToolStripMenuItem"
        resources.ApplyResources(Me.SearchDeviceToolStripMenuItem, "SearchDeviceToolStripMenuItem")
        '
        'OpenDeviceToolStripMenuItem
        '
        Me.OpenDeviceToolStripMenuItem.Name = "OpenDeviceToolStripMenuItem"
        resources.ApplyResources(Me.OpenDeviceToolStripMenuItem, "OpenDeviceToolStripMenuItem")
        '
        'CloseDeviceToolStripMenuItem
        '
        Me.CloseDeviceToolStripMenuItem.Name = "CloseDeviceToolStripMenuItem"
        resources.ApplyResources(Me.CloseDeviceToolStripMenuItem, "CloseDeviceToolStripMenuItem")
        '
        'ComboBoxDeviceList
        '
        Me.ComboBoxDeviceList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxDeviceList.Name = "ComboBoxDeviceList"
        resources.ApplyResources(Me.ComboBoxDeviceList, "ComboBoxDeviceList")
        '
        '串口ToolStripMenuItem
        '
        Me.串口ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.openPortToolStripMenuItem, Me.AutoSearchToolStripMenuItem, Me.SerialPortToolStripMenuItem, Me.closePortToolStripMenuItem})
        Me.串口ToolStripMenuItem.Name = "串口ToolStripMenuItem"
        resources.ApplyResources(Me.串口ToolStripMenuItem, "串口ToolStripMenuItem")
        '
        'openPortToolStripMenuItem
        '
        Me.openPortToolStripMenuItem.Name = "openPortToolStripMenuItem"
        resources.ApplyResources(Me.openPortToolStripMenuItem, "openPortToolStripMenuItem")
        '
        'AutoSearchToolStripMenuItem
        '
        Me.AutoSearchToolStripMenuItem.Checked = True
        Me.AutoSearchToolStripMenuItem.CheckOnClick = True
        Me.AutoSearchToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AutoSearchToolStripMenuItem.Name = "AutoSearchToolStripMenuItem"
        resources.ApplyResources(Me.AutoSearchToolStripMenuItem, "AutoSearchToolStripMenuItem")
        '
        'SerialPortToolStripMenuItem
        '
        Me.SerialPortToolStripMenuItem.Name = "SerialPortToolStripMenuItem"
        resources.ApplyResources(Me.SerialPortToolStripMenuItem, "SerialPortToolStripMenuItem")
        '
        'closePortToolStripMenuItem
        '
        Me.closePortToolStripMenuItem.Name = "closePortToolStripMenuItem"
        resources.ApplyResources(Me.closePortToolStripMenuItem, "closePortToolStripMenuItem")
        '
        '图像ToolStripMenuItem
        '
        Me.图像ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BinningToolStripMenuItem, Me.MaxFrameToolStripMenuItem, Me.SaveImgToolStripMenuItem, Me.SavePathToolStripMenuItem})
        Me.图像ToolStripMenuItem.Name = "图像ToolStripMenuItem"
        resources.ApplyResources(Me.图像ToolStripMenuItem, "图像ToolStripMenuItem")
        '
        'BinningToolStripMenuItem
        '
        Me.BinningToolStripMenuItem.CheckOnClick = True
        Me.BinningToolStripMenuItem.Name = "BinningToolStripMenuItem"
        resources.ApplyResources(Me.BinningToolStripMenuItem, "BinningToolStripMenuItem")
        '
        'MaxFrameToolStripMenuItem
        '
        Me.MaxFrameToolStripMenuItem.Name = "MaxFrameToolStripMenuItem"
        resources.ApplyResources(Me.MaxFrameToolStripMenuItem, "MaxFrameToolStripMenuItem")
        '
        'SaveImgToolStripMenuItem
        '
        Me.SaveImgToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BMPToolStripMenuItem, Me.JPGToolStripMenuItem, Me.TIFFToolStripMenuItem, Me.PNGToolStripMenuItem})
        Me.SaveImgToolStripMenuItem.Name = "SaveImgToolStripMenuItem"
        resources.ApplyResources(Me.SaveImgToolStripMenuItem, "SaveImgToolStripMenuItem")
        '
        'BMPToolStripMenuItem
        '
        Me.BMPToolStripMenuItem.Name = "BMPToolStripMenuItem"
        resources.ApplyResources(Me.BMPToolStripMenuItem, "BMPToolStripMenuItem")
        '
        'JPGToolStripMenuItem
        '
        Me.JPGToolStripMenuItem.Name = "JPGToolStripMenuItem"
        resources.ApplyResources(Me.JPGToolStripMenuItem, "JPGToolStripMenuItem")
        '
        'TIFFToolStripMenuItem
        '
        Me.TIFFToolStripMenuItem.Name = "TIFFToolStripMenuItem"
        resources.ApplyResources(Me.TIFFToolStripMenuItem, "TIFFToolStripMenuItem")
        '
        'PNGToolStripMenuItem
        '
        Me.PNGToolStripMenuItem.Name = "PNGToolStripMenuItem"
        resources.ApplyResources(Me.PNGToolStripMenuItem, "PNGToolStripMenuItem")
        '
        'SavePathToolStripMenuItem
        '
        Me.SavePathToolStripMenuItem.Name = "SavePathToolStripMenuItem"
        resources.ApplyResources(Me.SavePathToolStripMenuItem, "SavePathToolStripMenuItem")
        '
        'GroupBoxCaptureImg
        '
        Me.GroupBoxCaptureImg.Controls.Add(Me.RadioButton7480)
        Me.GroupBoxCaptureImg.Controls.Add(Me.RadioButton2992)
        Me.GroupBoxCaptureImg.Controls.Add(Me.RadioButton187)
        Me.GroupBoxCaptureImg.Controls.Add(Me.RadioButton6000)
        Me.GroupBoxCaptureImg.Controls.Add(Me.RadioButton1500)
        Me.GroupBoxCaptureImg.Controls.Add(Me.RadioButton375)
        Me.GroupBoxCaptureImg.Controls.Add(Me.textboxsaveImgNum)
        Me.GroupBoxCaptureImg.Controls.Add(Me.Label2)
        Me.GroupBoxCaptureImg.Controls.Add(Me.btnStartCapture)
        Me.GroupBoxCaptureImg.Controls.Add(Me.Label1)
        Me.GroupBoxCaptureImg.Controls.Add(Me.Label_from)
        Me.GroupBoxCaptureImg.Controls.Add(Me.textboxSpeed)
        Me.GroupBoxCaptureImg.Controls.Add(Me.textboxStartPOS)
        resources.ApplyResources(Me.GroupBoxCaptureImg, "GroupBoxCaptureImg")
        Me.GroupBoxCaptureImg.Name = "GroupBoxCaptureImg"
        Me.GroupBoxCaptureImg.TabStop = False
        '
        'RadioButton7480
        '
        resources.ApplyResources(Me.RadioButton7480, "RadioButton7480")
        Me.RadioButton7480.Name = "RadioButton7480"
        Me.RadioButton7480.TabStop = True
        Me.RadioButton7480.Tag = "7480"
        Me.RadioButton7480.UseVisualStyleBackColor = True
        '
        'RadioButton2992
        '
        resources.ApplyResources(Me.RadioButton2992, "RadioButton2992")
        Me.RadioButton2992.Name = "RadioButton2992"
        Me.RadioButton2992.TabStop = True
        Me.RadioButton2992.Tag = "2992"
        Me.RadioButton2992.UseVisualStyleBackColor = True
        '
        'RadioButton187
        '
        resources.ApplyResources(Me.RadioButton187, "RadioButton187")
        Me.RadioButton187.Name = "RadioButton187"
        Me.RadioButton187.TabStop = True
        Me.RadioButton187.Tag = "187"
        Me.RadioButton187.UseVisualStyleBackColor = True
        '
        'RadioButton6000
        '
        resources.ApplyResources(Me.RadioButton6000, "RadioButton6000")
        Me.RadioButton6000.Name = "RadioButton6000"
        Me.RadioButton6000.TabStop = True
        Me.RadioButton6000.Tag = "6000"
        Me.ToolTip.SetToolTip(Me.RadioButton6000, resources.GetString("RadioButton6000.ToolTip"))
        Me.RadioButton6000.UseVisualStyleBackColor = True
        '
        'RadioButton1500
        '
        resources.ApplyResources(Me.RadioButton1500, "RadioButton1500")
        Me.RadioButton1500.Name = "RadioButton1500"
        Me.RadioButton1500.TabStop = True
        Me.RadioButton1500.Tag = "1500"
        Me.ToolTip.SetToolTip(Me.RadioButton1500, resources.GetString("RadioButton1500.ToolTip"))
        Me.RadioButton1500.UseVisualStyleBackColor = True
        '
        'RadioButton375
        '
        resources.ApplyResources(Me.RadioButton375, "RadioButton375")
        Me.RadioButton375.Name = "RadioButton375"
        Me.RadioButton375.TabStop = True
        Me.RadioButton375.Tag = "375"
        Me.ToolTip.SetToolTip(Me.RadioButton375, resources.GetString("RadioButton375.ToolTip"))
        Me.RadioButton375.UseVisualStyleBackColor = True
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'GroupBoxPortControl
        '
        Me.GroupBoxPortControl.Controls.Add(Me.ButtonBackward)
        Me.GroupBoxPortControl.Controls.Add(Me.ButtonForward)
        Me.GroupBoxPortControl.Controls.Add(Me.txtPortStatus)
        resources.ApplyResources(Me.GroupBoxPortControl, "GroupBoxPortControl")
        Me.GroupBoxPortControl.Name = "GroupBoxPortControl"
        Me.GroupBoxPortControl.TabStop = False
        '
        'BasicDemo
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBoxPortControl)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.GroupBoxCaptureImg)
        Me.Controls.Add(Me.PictureBoxDisplay)
        Me.Controls.Add(Me.ButtonOneKeyStart)
        Me.Controls.Add(Me.GroupBoxParam)
        Me.Controls.Add(Me.GroupBoxGrabImage)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "BasicDemo"
        Me.GroupBoxGrabImage.ResumeLayout(False)
        Me.GroupBoxGrabImage.PerformLayout()
        CType(Me.PictureBoxDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxParam.ResumeLayout(False)
        Me.GroupBoxParam.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBoxCaptureImg.ResumeLayout(False)
        Me.GroupBoxCaptureImg.PerformLayout()
        Me.GroupBoxPortControl.ResumeLayout(False)
        Me.GroupBoxPortControl.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBoxGrabImage As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonTriggerOn As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonStartGrabbing As System.Windows.Forms.Button
    Friend WithEvents ButtonStopGrabbing As System.Windows.Forms.Button
    Friend WithEvents PictureBoxDisplay As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBoxSoftware As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonSoftwareOnce As System.Windows.Forms.Button
    Friend WithEvents GroupBoxParam As System.Windows.Forms.GroupBox
    Friend WithEvents LabelGain As System.Windows.Forms.Label
    Friend WithEvents LabelExposureTime As System.Windows.Forms.Label
    Friend WithEvents TextBoxExposureTime As System.Windows.Forms.TextBox
    Friend WithEvents LabelFrameRate As System.Windows.Forms.Label
    Friend WithEvents ButtonParamSet As System.Windows.Forms.Button
    Friend WithEvents ButtonParamGet As System.Windows.Forms.Button
    Friend WithEvents TextBoxFrameRate As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxGain As System.Windows.Forms.TextBox
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents txtPortStatus As System.Windows.Forms.TextBox
    Friend WithEvents textboxStartPOS As System.Windows.Forms.TextBox
    Friend WithEvents textboxSpeed As System.Windows.Forms.TextBox
    Friend WithEvents Label_from As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonOneKeyStart As System.Windows.Forms.Button
    Friend WithEvents btnStartCapture As System.Windows.Forms.Button
    Friend WithEvents savePathDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents textboxsaveImgNum As System.Windows.Forms.TextBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents DeviceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenDeviceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseDeviceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboBoxDeviceList As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents RadioButtonTriggerOff As System.Windows.Forms.RadioButton
    Friend WithEvents 图像ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveImgToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BMPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents JPGToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TIFFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PNGToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SavePathToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BinningToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MaxFrameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 串口ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoSearchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBoxHeight As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxWidth As System.Windows.Forms.TextBox
    Friend WithEvents ButtonBackward As System.Windows.Forms.Button
    Friend WithEvents ButtonForward As System.Windows.Forms.Button
    Friend WithEvents SerialPortToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBoxCaptureImg As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton6000 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1500 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton375 As System.Windows.Forms.RadioButton
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents openPortToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents closePortToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBoxPortControl As System.Windows.Forms.GroupBox
    Friend WithEvents SearchDeviceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents RadioButton187 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton7480 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2992 As System.Windows.Forms.RadioButton
End Class

Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program through its own entry point (My.Application) on an STA thread, runs test
''' steps on that thread, and records and closes each message box it shows.
''' </summary>
Public NotInheritable Class App
    Implements IDisposable

    Public ReadOnly Form As Global.BasicDemo.BasicDemo
    Private ReadOnly messages As New List(Of String)
    Private ReadOnly ui As Thread
    Private watching As Boolean = True

    Public Sub New(Optional cameras As String = "GigE,MV-CA013-20GM,,127.0.0.2;USB3,MV-CA016-10UM,Left,00D12345678")
        Environment.SetEnvironmentVariable("MVCAM_DEVICES", cameras)
        ui = New Thread(Sub() GetType(Global.BasicDemo.BasicDemo).Assembly.EntryPoint.Invoke(Nothing, {New String() {}}))
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ' Mono shows the form before it records the form's thread; until then Invoke would run a
        ' step here, on this thread, with this thread's own default forms.
        Form = WaitFor(Function() OpenForms().OfType(Of Global.BasicDemo.BasicDemo).FirstOrDefault(Function(f) f.Visible AndAlso f.InvokeRequired), 30000)
        Dim watcher As New Thread(AddressOf AnswerMessageBoxes) With {.IsBackground = True}
        watcher.Start()
    End Sub

    Private Shared Function OpenForms() As Form()
        Do
            Try
                Return Application.OpenForms.Cast(Of Form).ToArray()
            Catch ex As InvalidOperationException
            End Try
        Loop
    End Function

    Private Sub AnswerMessageBoxes()
        Dim answered As New HashSet(Of Form)
        While watching
            For Each box As Form In OpenForms()
                If box.GetType().Name = "MessageBoxForm" AndAlso box.Visible AndAlso answered.Add(box) Then
                    SyncLock messages
                        messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                    End SyncLock
                    box.BeginInvoke(New MethodInvoker(AddressOf box.Close))
                End If
            Next
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>The texts of the message boxes shown so far, oldest first.</summary>
    Public ReadOnly Property Shown As String()
        Get
            SyncLock messages
                Return messages.ToArray()
            End SyncLock
        End Get
    End Property

    Public Sub Clear()
        SyncLock messages
            messages.Clear()
        End SyncLock
    End Sub

    ''' <summary>Runs a step on the program's thread and waits for it.</summary>
    Public Sub Run(ByVal stepOnUi As Action)
        Form.Invoke(stepOnUi)
    End Sub

    Public Function Read(Of T)(ByVal valueOnUi As Func(Of T)) As T
        Return CType(Form.Invoke(valueOnUi), T)
    End Function

    ''' <summary>Starts a step on the program's thread without waiting for it.</summary>
    Public Sub Post(ByVal stepOnUi As Action)
        Form.BeginInvoke(stepOnUi)
    End Sub

    Public Shared Function WaitFor(Of T)(ByVal value As Func(Of T), Optional ByVal timeoutMs As Integer = 10000) As T
        Dim deadline As Date = Date.Now.AddMilliseconds(timeoutMs)
        Do
            Dim result As T = value()
            If result IsNot Nothing AndAlso Not result.Equals(False) Then Return result
            If Date.Now > deadline Then Throw New TimeoutException("waited " & timeoutMs & " ms")
            Thread.Sleep(20)
        Loop
    End Function

    ''' <summary>Waits until a message box with this text has been shown.</summary>
    Public Sub WaitMessage(ByVal text As String, Optional ByVal timeoutMs As Integer = 10000)
        WaitFor(Function() Shown.Contains(text), timeoutMs)
    End Sub

    ''' <summary>A private field of the main window, such as the grab thread or the last frame's info.</summary>
    Public Function Field(Of T)(ByVal name As String) As T
        Return CType(GetType(Global.BasicDemo.BasicDemo).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form), T)
    End Function

    ''' <summary>The camera the main window drives, to read back what it wrote.</summary>
    Public ReadOnly Property Camera As MyCamera
        Get
            Return Field(Of MyCamera)("dev")
        End Get
    End Property

    Public ReadOnly Property FrameNum As UInteger
        Get
            Return Field(Of MyCamera.MV_FRAME_OUT_INFO_EX)("m_stFrameInfo").nFrameNum
        End Get
    End Property

    ''' <summary>Raises a mouse event (MouseDown, MouseMove, MouseUp) on a control, on the program's thread.</summary>
    Public Sub Mouse(ByVal target As Control, ByVal eventName As String, ByVal x As Integer, ByVal y As Integer)
        Raise(target, eventName, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    ''' <summary>Raises a control's event (KeyDown, MouseDown, ...) through its On... method, on the program's thread.</summary>
    Public Sub Raise(ByVal target As Control, ByVal eventName As String, ByVal e As EventArgs)
        Run(Sub() GetType(Control).GetMethod("On" & eventName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e}))
    End Sub

    ''' <summary>The picture box as the screen shows it, with the window moved to the screen's corner and painted.</summary>
    Public Function Picture() As Bitmap
        Run(Sub()
                Form.Location = Point.Empty
                Form.PictureBoxDisplay.Update()
            End Sub)
        Thread.Sleep(200)
        Dim origin As Point = Read(Function() Form.PictureBoxDisplay.PointToScreen(Point.Empty))
        Dim shot As New Bitmap(720, 540)
        Using g As Graphics = Graphics.FromImage(shot)
            g.CopyFromScreen(origin, Point.Empty, shot.Size)
        End Using
        Return shot
    End Function

    ''' <summary>How many colours a screenshot of the picture box has along row y, from x = left to its right edge.</summary>
    Public Shared Function Colours(ByVal shot As Bitmap, ByVal y As Integer, ByVal left As Integer) As Integer
        Return Enumerable.Range(left, shot.Width - left).Select(Function(x) shot.GetPixel(x, y).ToArgb()).Distinct().Count()
    End Function

    ''' <summary>Searches and opens the first camera, as Device > search and Device > open do.</summary>
    Public Sub OpenCamera()
        Run(Sub()
                Form.SearchDeviceToolStripMenuItem.PerformClick()
                Form.OpenDeviceToolStripMenuItem.PerformClick()
            End Sub)
    End Sub

    Public Function EnumFeature(ByVal name As String) As UInteger
        Dim value As New MyCamera.MVCC_ENUMVALUE
        Assert.Equal(0, Camera.MV_CC_GetEnumValue_NET(name, value))
        Return value.nCurValue
    End Function

    Public Function IntFeature(ByVal name As String) As UInteger
        Dim value As New MyCamera.MVCC_INTVALUE
        Assert.Equal(0, Camera.MV_CC_GetIntValue_NET(name, value))
        Return value.nCurValue
    End Function

    ''' <summary>Closes the main window, which ends the program's thread.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Form.IsHandleCreated AndAlso Not Form.IsDisposed Then Form.BeginInvoke(New MethodInvoker(AddressOf Form.Close))
        ui.Join(20000)
        watching = False
    End Sub

End Class

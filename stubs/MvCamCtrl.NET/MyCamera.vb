' STAND-IN for the camera maker's MvCamCtrl.Net SDK and the line-scan camera behind it: no camera
' and no vendor SDK can be had here. It holds only the members BasicDemo calls, written from those
' calls. The cameras it presents come from the environment variable MVCAM_DEVICES, entries split by
' ";", fields by ",":  GigE,<model>,<user name>,<ip>  or  USB3,<model>,<user name>,<serial>
' (the user name may be empty). Unset, no camera is found. Each opened camera is a 1440x1080 Mono8
' sensor whose frames are computed from the frame number and the ROI.
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading

Namespace MvCamCtrl.NET

    Public Class MyCamera

        Public Const MV_OK As Integer = 0
        Public Const MV_GIGE_DEVICE As UInteger = 1
        Public Const MV_USB_DEVICE As UInteger = 4
        ''' <summary>
        ''' Every failure in this stub returns this one value, whereas the real SDK returns distinct
        ''' error codes, such as MV_E_HANDLE or MV_E_NODATA, that tell the causes apart.
        ''' </summary>
        Private Const MV_E_FAIL As Integer = -1
        Private Const SENSOR_WIDTH As UInteger = 1440
        Private Const SENSOR_HEIGHT As UInteger = 1080

        Public Enum MvGvspPixelType
            PixelType_Gvsp_Mono8 = &H1080001
        End Enum

        Public Enum MV_CAM_TRIGGER_SOURCE
            MV_TRIGGER_SOURCE_SOFTWARE = 7
        End Enum

        Public Enum MV_SAVE_IAMGE_TYPE
            MV_Image_Bmp = 1
            MV_Image_Jpeg = 2
            MV_Image_Png = 3
            MV_Image_Tif = 4
        End Enum

        Public Structure MV_CC_DEVICE_INFO_LIST
            Public nDeviceNum As UInteger
            Public pDeviceInfo() As IntPtr
        End Structure

        <StructLayout(LayoutKind.Sequential)>
        Public Structure MV_CC_DEVICE_INFO
            Public nTLayerType As UInteger
            Public SpecialInfo As MV_CC_SPECIAL_INFO
        End Structure

        <StructLayout(LayoutKind.Sequential)>
        Public Structure MV_CC_SPECIAL_INFO
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=216)> Public stGigEInfo() As Byte
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=540)> Public stUsb3VInfo() As Byte
        End Structure

        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Size:=216)>
        Public Structure MV_GIGE_DEVICE_INFO
            Public nCurrentIp As UInteger
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public chModelName As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public chUserDefinedName As String
        End Structure

        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Size:=540)>
        Public Structure MV_USB3_DEVICE_INFO
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)> Public chModelName As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)> Public chSerialNumber As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)> Public chUserDefinedName As String
        End Structure

        Public Structure MVCC_INTVALUE
            Public nCurValue As UInteger
        End Structure

        Public Structure MVCC_ENUMVALUE
            Public nCurValue As UInteger
        End Structure

        Public Structure MVCC_FLOATVALUE
            Public fCurValue As Single
        End Structure

        Public Structure MV_FRAME_OUT_INFO_EX
            Public nWidth As UShort
            Public nHeight As UShort
            Public enPixelType As MvGvspPixelType
            Public nFrameNum As UInteger
            Public nFrameLen As UInteger
        End Structure

        Public Structure MV_FRAME_OUT
            Public pBufAddr As IntPtr
            Public stFrameInfo As MV_FRAME_OUT_INFO_EX
        End Structure

        Public Structure MV_DISPLAY_FRAME_INFO
            Public hWnd As IntPtr
            Public pData As IntPtr
            Public nDataLen As UInteger
            Public nWidth As UShort
            Public nHeight As UShort
            Public enPixelType As MvGvspPixelType
        End Structure

        Public Structure MV_SAVE_IMG_TO_FILE_PARAM
            Public enPixelType As MvGvspPixelType
            Public pData As IntPtr
            Public nDataLen As UInteger
            Public nWidth As UShort
            Public nHeight As UShort
            Public enImageType As MV_SAVE_IAMGE_TYPE
            Public nQuality As UInteger
            Public pImagePath As String
            Public iMethodValue As Integer
        End Structure

        ' Named features of the created camera; Nothing when no camera is created.
        Private features As Dictionary(Of String, Object)
        Private opened As Boolean
        Private grabbing As Boolean
        Private frameNum As UInteger
        Private pendingTriggers As Integer
        Private nextFrameMs As Double
        Private ReadOnly clock As Stopwatch = Stopwatch.StartNew()

        Public Shared Function MV_CC_EnumDevices_NET(ByVal nTLayerType As UInteger, ByRef stDevList As MV_CC_DEVICE_INFO_LIST) As Integer
            Dim found As New List(Of IntPtr)
            For Each entry As String In If(Environment.GetEnvironmentVariable("MVCAM_DEVICES"), "").Split(";"c)
                Dim f() As String = entry.Split(","c)
                If f.Length <> 4 Then Continue For
                Dim info As New MV_CC_DEVICE_INFO
                info.SpecialInfo.stGigEInfo = New Byte(215) {}
                info.SpecialInfo.stUsb3VInfo = New Byte(539) {}
                If f(0).Trim().ToUpperInvariant() = "GIGE" Then
                    Dim gige As New MV_GIGE_DEVICE_INFO With {.chModelName = f(1), .chUserDefinedName = f(2)}
                    For Each b As Byte In System.Net.IPAddress.Parse(f(3)).GetAddressBytes()
                        gige.nCurrentIp = (gige.nCurrentIp << 8) Or b
                    Next
                    info.nTLayerType = MV_GIGE_DEVICE
                    info.SpecialInfo.stGigEInfo = ToBytes(gige, 216)
                Else
                    info.nTLayerType = MV_USB_DEVICE
                    info.SpecialInfo.stUsb3VInfo = ToBytes(New MV_USB3_DEVICE_INFO With {.chModelName = f(1), .chUserDefinedName = f(2), .chSerialNumber = f(3)}, 540)
                End If
                If (info.nTLayerType And nTLayerType) = 0 Then Continue For
                Dim p As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(MV_CC_DEVICE_INFO)))
                Marshal.StructureToPtr(info, p, False)
                found.Add(p)
            Next
            stDevList.nDeviceNum = CUInt(found.Count)
            stDevList.pDeviceInfo = found.ToArray()
            Return MV_OK
        End Function

        Private Shared Function ToBytes(ByVal value As Object, ByVal size As Integer) As Byte()
            Dim bytes(size - 1) As Byte
            Dim p As IntPtr = Marshal.AllocHGlobal(size)
            Marshal.StructureToPtr(value, p, False)
            Marshal.Copy(p, bytes, 0, size)
            Marshal.FreeHGlobal(p)
            Return bytes
        End Function

        ''' <summary>
        ''' stDevInfo is ignored here, so every created device gets the same feature set; the real
        ''' SDK binds the handle to the device that the info describes.
        ''' </summary>
        Public Function MV_CC_CreateDevice_NET(ByRef stDevInfo As MV_CC_DEVICE_INFO) As Integer
            features = New Dictionary(Of String, Object) From {
                {"Width", SENSOR_WIDTH}, {"Height", SENSOR_HEIGHT}, {"OffsetX", 0UI}, {"OffsetY", 0UI},
                {"BinningHorizontal", 1UI}, {"TriggerMode", 0UI}, {"TriggerSource", 0UI},
                {"ExposureTime", 10000.0F}, {"Gain", 0.0F}, {"AcquisitionFrameRate", 30.0F}}
            Return MV_OK
        End Function

        Public Function MV_CC_DestroyDevice_NET() As Integer
            If features Is Nothing Then Return MV_E_FAIL
            features = Nothing
            Return MV_OK
        End Function

        Public Function MV_CC_OpenDevice_NET() As Integer
            If features Is Nothing Then Return MV_E_FAIL
            opened = True
            Return MV_OK
        End Function

        Public Function MV_CC_CloseDevice_NET() As Integer
            If Not opened Then Return MV_E_FAIL
            opened = False
            grabbing = False
            Return MV_OK
        End Function

        Public Function MV_CC_GetOptimalPacketSize_NET() As Integer
            Return If(opened, 1500, MV_E_FAIL)
        End Function

        Private Function GetValue(ByVal strKey As String, ByRef value As Object) As Integer
            If Not opened OrElse Not features.ContainsKey(strKey) Then Return MV_E_FAIL
            value = features(strKey)
            Return MV_OK
        End Function

        Public Function MV_CC_GetIntValue_NET(ByVal strKey As String, ByRef stValue As MVCC_INTVALUE) As Integer
            Dim value As Object = Nothing
            Dim nRet As Integer = GetValue(strKey, value)
            If nRet = MV_OK Then stValue.nCurValue = CUInt(value)
            Return nRet
        End Function

        Public Function MV_CC_GetEnumValue_NET(ByVal strKey As String, ByRef stValue As MVCC_ENUMVALUE) As Integer
            Dim value As Object = Nothing
            Dim nRet As Integer = GetValue(strKey, value)
            If nRet = MV_OK Then stValue.nCurValue = CUInt(value)
            Return nRet
        End Function

        ' ResultingFrameRate is the rate the frames are timed by.
        Public Function MV_CC_GetFloatValue_NET(ByVal strKey As String, ByRef stValue As MVCC_FLOATVALUE) As Integer
            Dim value As Object = Nothing
            Dim nRet As Integer = GetValue(If(strKey = "ResultingFrameRate", "AcquisitionFrameRate", strKey), value)
            If nRet = MV_OK Then stValue.fCurValue = CSng(value)
            Return nRet
        End Function

        ' Width, Height and the offsets must keep the ROI on the sensor, which BinningHorizontal 2 halves.
        Public Function MV_CC_SetIntValue_NET(ByVal strKey As String, ByVal nValue As UInteger) As Integer
            If Not opened Then Return MV_E_FAIL
            Dim binning As UInteger = features("BinningHorizontal")
            Select Case strKey
                Case "Width", "OffsetX"
                    Dim width As UInteger = If(strKey = "Width", nValue, features("Width"))
                    Dim offsetX As UInteger = If(strKey = "OffsetX", nValue, features("OffsetX"))
                    If width = 0 OrElse width + offsetX > SENSOR_WIDTH \ binning Then Return MV_E_FAIL
                Case "Height", "OffsetY"
                    Dim height As UInteger = If(strKey = "Height", nValue, features("Height"))
                    Dim offsetY As UInteger = If(strKey = "OffsetY", nValue, features("OffsetY"))
                    If height = 0 OrElse height + offsetY > SENSOR_HEIGHT \ binning Then Return MV_E_FAIL
            End Select
            features(strKey) = nValue
            Return MV_OK
        End Function

        ' A new binning rescales the ROI to the new sensor size.
        Public Function MV_CC_SetEnumValue_NET(ByVal strKey As String, ByVal nValue As UInteger) As Integer
            If Not opened Then Return MV_E_FAIL
            If strKey = "BinningHorizontal" Then
                If nValue <> 1 AndAlso nValue <> 2 Then Return MV_E_FAIL
                For Each name As String In {"Width", "Height", "OffsetX", "OffsetY"}
                    features(name) = CUInt(features(name) * features("BinningHorizontal") \ nValue)
                Next
            End If
            features(strKey) = nValue
            Return MV_OK
        End Function

        Public Function MV_CC_SetFloatValue_NET(ByVal strKey As String, ByVal fValue As Single) As Integer
            If Not opened OrElse (strKey = "AcquisitionFrameRate" AndAlso fValue <= 0) Then Return MV_E_FAIL
            features(strKey) = fValue
            Return MV_OK
        End Function

        Public Function MV_CC_SetBoolValue_NET(ByVal strKey As String, ByVal bValue As Boolean) As Integer
            If Not opened Then Return MV_E_FAIL
            features(strKey) = bValue
            Return MV_OK
        End Function

        ' TriggerSoftware yields one frame, and only in trigger mode with the software source.
        Public Function MV_CC_SetCommandValue_NET(ByVal strKey As String) As Integer
            If Not opened OrElse strKey <> "TriggerSoftware" OrElse features("TriggerMode") <> 1UI OrElse
                features("TriggerSource") <> CUInt(MV_CAM_TRIGGER_SOURCE.MV_TRIGGER_SOURCE_SOFTWARE) Then Return MV_E_FAIL
            Interlocked.Increment(pendingTriggers)
            Return MV_OK
        End Function

        Public Function MV_CC_StartGrabbing_NET() As Integer
            If Not opened Then Return MV_E_FAIL
            pendingTriggers = 0
            nextFrameMs = clock.Elapsed.TotalMilliseconds
            grabbing = True
            Return MV_OK
        End Function

        Public Function MV_CC_StopGrabbing_NET() As Integer
            If Not grabbing Then Return MV_E_FAIL
            grabbing = False
            Return MV_OK
        End Function

        ' Waits up to nMsec for the next frame: one per frame period in free run, one per software
        ' trigger in trigger mode. The buffer is the caller's until MV_CC_FreeImageBuffer_NET.
        Public Function MV_CC_GetImageBuffer_NET(ByRef pFrame As MV_FRAME_OUT, ByVal nMsec As Integer) As Integer
            Dim deadline As Double = clock.Elapsed.TotalMilliseconds + nMsec
            Do
                If grabbing Then
                    If features("TriggerMode") = 0UI Then
                        Dim now As Double = clock.Elapsed.TotalMilliseconds
                        If now >= nextFrameMs Then
                            nextFrameMs = Math.Max(nextFrameMs + 1000.0 / features("AcquisitionFrameRate"), now - 1000.0)
                            Return NextFrame(pFrame)
                        End If
                    ElseIf pendingTriggers > 0 Then
                        Interlocked.Decrement(pendingTriggers)
                        Return NextFrame(pFrame)
                    End If
                End If
                If clock.Elapsed.TotalMilliseconds >= deadline Then Return MV_E_FAIL
                Thread.Sleep(1)
            Loop
        End Function

        ' Pixel (x, y) of frame n is (OffsetX + x + OffsetY + y + 4n) mod 256.
        Private Function NextFrame(ByRef pFrame As MV_FRAME_OUT) As Integer
            Dim width As Integer = features("Width"), height As Integer = features("Height")
            Dim ramp(width + 255) As Byte
            For i As Integer = 0 To ramp.Length - 1
                ramp(i) = CByte(i And 255)
            Next
            frameNum += 1UI
            pFrame.pBufAddr = Marshal.AllocHGlobal(width * height)
            For y As Integer = 0 To height - 1
                Marshal.Copy(ramp, CInt((features("OffsetX") + features("OffsetY") + y + 4 * frameNum) Mod 256), pFrame.pBufAddr + y * width, width)
            Next
            pFrame.stFrameInfo = New MV_FRAME_OUT_INFO_EX With {.nWidth = width, .nHeight = height, .nFrameNum = frameNum,
                .nFrameLen = CUInt(width * height), .enPixelType = MvGvspPixelType.PixelType_Gvsp_Mono8}
            Return MV_OK
        End Function

        Public Function MV_CC_FreeImageBuffer_NET(ByRef pFrame As MV_FRAME_OUT) As Integer
            Marshal.FreeHGlobal(pFrame.pBufAddr)
            pFrame.pBufAddr = IntPtr.Zero
            Return MV_OK
        End Function

        ' Draws the frame into the window whose handle it is given, scaled to the window.
        Public Function MV_CC_DisplayOneFrame_NET(ByRef pDisplayInfo As MV_DISPLAY_FRAME_INFO) As Integer
            If pDisplayInfo.nDataLen < CUInt(pDisplayInfo.nWidth) * pDisplayInfo.nHeight Then Return MV_E_FAIL
            Using bmp As Bitmap = ToBitmap(pDisplayInfo.pData, pDisplayInfo.nWidth, pDisplayInfo.nHeight),
                  g As Graphics = Graphics.FromHwnd(pDisplayInfo.hWnd)
                g.DrawImage(bmp, g.VisibleClipBounds)
            End Using
            Return MV_OK
        End Function

        ' Encodes the Mono8 buffer as BMP, JPEG (nQuality), PNG or TIFF through a managed stream.
        Public Function MV_CC_SaveImageToFile_NET(ByRef pstSaveFileParam As MV_SAVE_IMG_TO_FILE_PARAM) As Integer
            With pstSaveFileParam
                If .enPixelType <> MvGvspPixelType.PixelType_Gvsp_Mono8 OrElse .nDataLen < CUInt(.nWidth) * .nHeight Then Return MV_E_FAIL
                Dim format As ImageFormat
                Select Case .enImageType
                    Case MV_SAVE_IAMGE_TYPE.MV_Image_Bmp : format = ImageFormat.Bmp
                    Case MV_SAVE_IAMGE_TYPE.MV_Image_Jpeg : format = ImageFormat.Jpeg
                    Case MV_SAVE_IAMGE_TYPE.MV_Image_Png : format = ImageFormat.Png
                    Case MV_SAVE_IAMGE_TYPE.MV_Image_Tif : format = ImageFormat.Tiff
                    Case Else : Return MV_E_FAIL
                End Select
                Dim codec As ImageCodecInfo = Array.Find(ImageCodecInfo.GetImageEncoders(), Function(c) c.FormatID = format.Guid)
                Dim parameters As New EncoderParameters(1)
                parameters.Param(0) = New EncoderParameter(Encoder.Quality, CLng(.nQuality))
                Try
                    Using bmp As Bitmap = ToBitmap(.pData, .nWidth, .nHeight), stream As New FileStream(.pImagePath, FileMode.Create)
                        bmp.Save(stream, codec, If(format.Equals(ImageFormat.Jpeg), parameters, Nothing))
                    End Using
                Catch ex As Exception
                    Return MV_E_FAIL
                End Try
            End With
            Return MV_OK
        End Function

        Private Shared Function ToBitmap(ByVal pData As IntPtr, ByVal width As Integer, ByVal height As Integer) As Bitmap
            Dim bmp As New Bitmap(width, height, PixelFormat.Format24bppRgb)
            Dim data As BitmapData = bmp.LockBits(New Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, bmp.PixelFormat)
            Dim mono(width - 1) As Byte, rgb(data.Stride - 1) As Byte
            For y As Integer = 0 To height - 1
                Marshal.Copy(pData + y * width, mono, 0, width)
                For x As Integer = 0 To width - 1
                    rgb(3 * x) = mono(x) : rgb(3 * x + 1) = mono(x) : rgb(3 * x + 2) = mono(x)
                Next
                Marshal.Copy(rgb, 0, data.Scan0 + y * data.Stride, data.Stride)
            Next
            bmp.UnlockBits(data)
            Return bmp
        End Function

    End Class

End Namespace

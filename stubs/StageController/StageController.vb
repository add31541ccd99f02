' STAND-IN for the motor stage controller that BasicDemo drives over a serial port: no stage can be
' had here. It answers, on its end of a pseudo-terminal pair made by socat, the commands the program
' sends, one reply line ending in CR each:
'   POS -> "POS " + 8 hex digits (two's complement)    SPD -> "SPD %8d,%8d" (current speed, 0 at rest)
'   ERD X -> "ERD X0400" at the + limit, else "ERD X0000"
'   SPD n, JOG X, JOG -X, STO X, PAB n, HOM X -> echoed; they move the position over time at the set
'   speed between the limits (HOM X moves to 0).  Anything else -> "ERR".
' Usage: StageController.exe <port> [--minus N] [--plus N] [--scale N]
'   --minus/--plus: the limits (-80000 and 80000); --scale: how many times faster than real time (1).
' Each command and its reply are printed on standard output.
Imports System.Diagnostics
Imports System.IO
Imports System.Text

Module StageController

    Private minus As Double = -80000, plus As Double = 80000, scale As Double = 1
    Private position As Double, target As Double, speed As Double = 2000, moving As Boolean
    Private ReadOnly clock As Stopwatch = Stopwatch.StartNew()
    Private lastSeconds As Double

    Sub Main(ByVal args() As String)
        For i As Integer = 1 To args.Length - 2 Step 2
            Dim value As Double = Double.Parse(args(i + 1), Globalization.CultureInfo.InvariantCulture)
            Select Case args(i)
                Case "--minus" : minus = value
                Case "--plus" : plus = value
                Case "--scale" : scale = value
                Case Else : Throw New ArgumentException("unknown option " & args(i))
            End Select
        Next
        Using port As New FileStream(args(0), FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
            Dim command As New StringBuilder
            Do
                Dim b As Integer = port.ReadByte()
                If b < 0 Then Exit Do
                If b <> 13 AndAlso b <> 10 Then
                    command.Append(ChrW(b))
                ElseIf command.Length > 0 Then
                    Dim reply As String = Answer(command.ToString().Trim())
                    Console.WriteLine(command.ToString() & " -> " & reply)
                    Dim bytes() As Byte = Encoding.ASCII.GetBytes(reply & vbCr)
                    port.Write(bytes, 0, bytes.Length)
                    port.Flush()
                    command.Clear()
                End If
            Loop
        End Using
    End Sub

    ''' <summary>Moves the position on by the time passed since the last command.</summary>
    Private Sub Advance()
        Dim seconds As Double = clock.Elapsed.TotalSeconds
        Dim distance As Double = speed * scale * (seconds - lastSeconds)
        lastSeconds = seconds
        If Not moving Then Return
        If Math.Abs(target - position) <= distance Then
            position = target
            moving = False
        Else
            position += Math.Sign(target - position) * distance
        End If
    End Sub

    Private Sub MoveTo(ByVal destination As Double)
        target = Math.Max(minus, Math.Min(plus, destination))
        moving = True
    End Sub

    Private Function Answer(ByVal command As String) As String
        Advance()
        Dim upper As String = command.ToUpperInvariant()
        Dim words() As String = upper.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim number As Integer
        Select Case True
            Case upper = "POS"
                Return "POS " & CInt(Math.Round(position)).ToString("X8")
            Case upper = "SPD"
                Dim current As Integer = If(moving, CInt(speed), 0)
                Return String.Format("SPD {0,8},{1,8}", current, current)
            Case upper = "ERD X"
                Return If(position >= plus, "ERD X0400", "ERD X0000")
            Case words.Length = 2 AndAlso words(0) = "SPD" AndAlso Integer.TryParse(words(1), number) AndAlso number > 0
                speed = number
            Case words.Length = 2 AndAlso words(0) = "PAB" AndAlso Integer.TryParse(words(1), number)
                MoveTo(number)
            Case upper = "JOG X"
                MoveTo(plus)
            Case upper = "JOG -X"
                MoveTo(minus)
            Case upper = "HOM X"
                MoveTo(0)
            Case upper = "STO X"
                moving = False
            Case Else
                Return "ERR"
        End Select
        Return command
    End Function

End Module

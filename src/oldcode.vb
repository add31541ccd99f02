''' <summary>
''' Runs an external demodulation executable through cmd, pausing the console afterwards.
''' </summary>
Public Class oldcode
    Private Sub ButtonDemodulation_Click(sender As Object, e As EventArgs)

        Shell("cmd /c .\matlab\demodulation.exe &&pause", vbMinimizedFocus, False)

    End Sub
End Class

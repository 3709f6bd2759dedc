''' <summary>
''' Asks the user to confirm a calibration: Load resets the label, so CalibrationName must be called
''' after loading to append its name; OK calls Form1.RunNewThread, then closes.
''' </summary>
Public Class RunDialog
    Private Sub RunDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblMessage.Text = "Are you sure you wish to run the following calibration?"
    End Sub

    Public Sub CalibrationName(inputName As String)
        lblMessage.Text += ControlChars.Cr + inputName
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        My.Forms.Form1.RunNewThread()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class

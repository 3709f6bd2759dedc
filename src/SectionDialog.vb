''' <summary>
''' Asks for a section name, starting with "New Section" selected. Add or Enter stores the text and
''' Cancel stores "CANCELLED"; every close, including the window's own close box, hands myName to
''' Form1.AddSection, which then gets whatever myName last held.
''' </summary>
Public Class SectionDialog
    Public myName As String
    Private Sub SectionDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtName.Text = "New Section"
        txtName.SelectAll()
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        myName = txtName.Text
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        myName = "CANCELLED"
        Me.Close()
    End Sub

    Private Sub txtName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtName.KeyPress
        If (e.KeyChar = ControlChars.Cr) Then
            btnAdd_Click(sender, New System.EventArgs())
        End If
    End Sub

    Private Sub SectionDialog_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        My.Forms.Form1.AddSection(myName)
    End Sub
End Class

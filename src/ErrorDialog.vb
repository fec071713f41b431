''' <summary>
''' Shows an error modally: Launch fills the label before ShowDialog blocks over Owner; OK returns
''' DialogResult.OK and closes.
''' </summary>
Public Class ErrorDialog



    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Public Sub Launch(ByRef Owner As System.Windows.Forms.IWin32Window, ByVal ErrorText As String)

        lblError.Text = ErrorText

        MyBase.ShowDialog(Owner)
    End Sub
End Class

''' <summary>
''' Dialog whose OK and Cancel buttons both set MainForm's current promotion to the Upgrade entry
''' before closing; OK also opens the site through MainForm unless the link already opened it.
''' </summary>
Public Class Expired
    ''' <summary>
    ''' Set by the link click so that OK does not open the site a second time.
    ''' </summary>
    Dim IsAlreadyOpen As Boolean

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If IsAlreadyOpen = False Then
            OpenWebsite()
        End If
        SetPromo()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        SetPromo()
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        IsAlreadyOpen = True
        OpenWebsite()
    End Sub

    Private Sub OpenWebsite()
        MainForm.OpenBrowser("/", True)
    End Sub

    ''' <summary>
    ''' Called from both buttons, so the promotion changes whichever one dismisses the dialog.
    ''' </summary>
    Private Sub SetPromo()
        MainForm.CurrentPromo = MainForm.PromotionList(MainForm.Promotions.Upgrade)
    End Sub
End Class

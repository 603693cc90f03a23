''' <summary>
''' Dialog whose only shown behaviour is that its OK button closes it.
''' </summary>
Public Class frmAbout

    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        Me.Close()
    End Sub

End Class

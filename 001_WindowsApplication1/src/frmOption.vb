''' <summary>
''' Lets the user choose the interface language, stored under General/Language in the ini file at
''' IniFilePath. Loading the form checks the radio button matching the stored value; OK writes the
''' checked button's value and closes, while Cancel closes without writing.
''' </summary>
Public Class frmOption

    Private Sub frmOption_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call LoadOption()
    End Sub

    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        Call ApplyOption()
        Me.Close()
    End Sub

    Private Sub ApplyOption()

        ' Select Case True runs only the first case whose condition holds; with neither button
        ' checked, nothing is written.
        Select Case True
            Case rdo_lng_Japanese.Checked = True : IniFile.Write(IniFilePath, "General", "Language", "Japanese", "Normal")
            Case rdo_lng_English.Checked = True : IniFile.Write(IniFilePath, "General", "Language", "English", "Normal")
        End Select

    End Sub

    Private Sub LoadOption()

        ' Japanese is passed as the fallback value; a stored value other than the two listed
        ' leaves both buttons as designed.
        Select Case IniFile.Load(IniFilePath, "General", "Language", "Japanese")
            Case "Japanese" : rdo_lng_Japanese.Checked = True
            Case "English" : rdo_lng_English.Checked = True
        End Select

    End Sub

End Class

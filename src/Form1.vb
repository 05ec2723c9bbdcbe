''' <summary>
''' Restores saved settings and window bounds, loads a language, and lets the user manage profiles:
''' add, make current, delete, edit the selected one in a property grid, toggle LZW export and
''' switch language. Form1_Load creates m_Configuration and m_Language, and every handler uses them,
''' so no handler may run before the form has loaded. After each change, FillProfileList rebuilds
''' the list from Configuration.Profiles, so list indexes and profile indexes stay the same. On
''' closing, the window bounds are stored and Save writes them.
''' </summary>
Public Class Form1
    Private m_Configuration As Configuration
    Private m_Language As Telratro.ClsLanguage

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'a first start writes the default profile
        m_Configuration = New Configuration()
        ' Load must come before the bounds below are read, or they would keep the constructor's
        ' values.
        m_Configuration.Load()
        Me.Location = New Point(m_Configuration.LastWindowPositionX, m_Configuration.LastWindowPositionY)
        Me.Size = New Size(m_Configuration.LastWindowSizeWidth, m_Configuration.LastWindowSizeHeight)
        'language files lie beside the program
        m_Language = New Telratro.ClsLanguage(My.Application.Info.DirectoryPath & "\Languages")
        m_Language.LoadLanguage(m_Configuration.Language)
        cboLanguage.Items.AddRange(m_Language.GetLocalLanguageList().ToArray())
        ' GetLocalLanguageList returns lowercase names, for example "german", so the current name
        ' is lowercased to match an item.
        cboLanguage.SelectedItem = m_Language.GetCurrentLanguageName.ToLower()
        ' ExportFormatLZW is kept as an integer, 1 for on and 0 for off.
        chkLZW.Checked = (m_Configuration.ExportFormatLZW = 1)
        ' The list is still empty here, so SetTexts fills it with no selection; the next line then
        ' selects the current profile, which shows it in the grid.
        SetTexts()
        ' The CurrentProfileIndex setter clamps to the profile range, so this is a valid index
        ' while at least one profile exists.
        lstProfiles.SelectedIndex = m_Configuration.CurrentProfileIndex
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        m_Configuration.LastWindowPositionX = Me.Left
        m_Configuration.LastWindowPositionY = Me.Top
        m_Configuration.LastWindowSizeWidth = Me.Width
        m_Configuration.LastWindowSizeHeight = Me.Height
        ' Save's return value is ignored; it returns 1 when nothing was dirty, so an unchanged
        ' configuration is not rewritten.
        m_Configuration.Save()
    End Sub

    Private Sub SetTexts()
        ' The second argument is returned when the loaded file lacks the key; keys are matched
        ' regardless of case.
        Me.Text = m_Language.GetText("TITLE", "ZenreDex")
        lblProfiles.Text = m_Language.GetText("PROFILES", "Profiles")
        btnAdd.Text = m_Language.GetText("ADD_PROFILE", "Add profile")
        btnSetCurrent.Text = m_Language.GetText("SET_CURRENT_PROFILE", "Make current")
        btnDelete.Text = m_Language.GetText("DELETE_PROFILE", "Delete profile")
        chkLZW.Text = m_Language.GetText("EXPORT_FORMAT_LZW", "Export with LZW compression")
        lblLanguage.Text = m_Language.GetText("LANGUAGE", "Language")
        ' The list is refilled so the translated "current" marker follows a language switch; the
        ' selection is kept.
        FillProfileList(lstProfiles.SelectedIndex)
    End Sub

    'list the profiles, the current one marked
    Private Sub FillProfileList(ByVal iSelectedIndex As Integer)
        lstProfiles.Items.Clear()
        For i As Integer = 0 To m_Configuration.Profiles.Count - 1
            Dim strName As String = m_Configuration.Profiles(i).ProfileName
            If (i = m_Configuration.CurrentProfileIndex) Then
                ' Item text can differ from ProfileName, for example "Standard-Profil (aktuell)"
                ' in German, so handlers work by index and never by item text.
                strName = strName & " (" & m_Language.GetText("CURRENT_PROFILE", "current") & ")"
            End If
            lstProfiles.Items.Add(strName)
        Next
        ' iSelectedIndex must be -1 or within the new item count.
        lstProfiles.SelectedIndex = iSelectedIndex
    End Sub

    Private Sub lstProfiles_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstProfiles.SelectedIndexChanged
        If (lstProfiles.SelectedIndex >= 0) Then
            ' The grid edits the profile object itself, so changes reach the configuration with no
            ' copy step.
            pgProfile.SelectedObject = m_Configuration.Profiles(lstProfiles.SelectedIndex)
        Else
            pgProfile.SelectedObject = Nothing
        End If
    End Sub

    Private Sub pgProfile_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles pgProfile.PropertyValueChanged
        ' A renamed ProfileName shows in the list only after this refill.
        FillProfileList(lstProfiles.SelectedIndex)
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        m_Configuration.AddProfile(txtProfileName.Text)
        ' AddProfile appends, so Count - 1 selects the new profile.
        FillProfileList(m_Configuration.Profiles.Count - 1)
    End Sub

    Private Sub btnSetCurrent_Click(sender As Object, e As EventArgs) Handles btnSetCurrent.Click
        ' With nothing selected, this is -1, and the setter clamps it to 0, so the first profile
        ' becomes current.
        m_Configuration.CurrentProfileIndex = lstProfiles.SelectedIndex
        FillProfileList(m_Configuration.CurrentProfileIndex)
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' DeleteProfile returns -2 for the current profile, -1 for an index out of range
        ' (including -1 when nothing is selected), and 0 after it deletes and saves. Only -2 gets
        ' a message.
        If (m_Configuration.DeleteProfile(lstProfiles.SelectedIndex) = -2) Then
            MsgBox(m_Language.GetText("CURRENT_PROFILE_NOT_DELETABLE", "The current profile can't be deleted."), MsgBoxStyle.Exclamation)
        End If
        ' Deleting a profile before the current one lowers its index, so the current index is read
        ' after the delete.
        FillProfileList(m_Configuration.CurrentProfileIndex)
    End Sub

    Private Sub chkLZW_CheckedChanged(sender As Object, e As EventArgs) Handles chkLZW.CheckedChanged
        m_Configuration.ExportFormatLZW = If(chkLZW.Checked, 1, 0)
    End Sub

    Private Sub cboLanguage_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboLanguage.SelectionChangeCommitted
        ' The item is a lowercase name, and LoadLanguage accepts it in any case.
        m_Language.LoadLanguage(cboLanguage.SelectedItem)
        ' The name is taken from ClsLanguage, not from the combo box, because an unknown language
        ' falls back to English.
        m_Configuration.Language = m_Language.GetCurrentLanguageName
        SetTexts()
    End Sub
End Class

''' <summary>
''' Opens Form1 against a fresh PROGRAMDATA, checks the title and the single default profile marked
''' current, resizes and closes the form, then reads the saved size back.
''' </summary>
Public Class Form1Tests
    <Fact>
    Sub StartBuildsConfigurationTakesTextsAndSavesSizeOnClose()
        NewProgramData()
        Using oForm As New Form1()
            oForm.Show()
            Assert.Equal("ZenreDex Profile", oForm.Text)
            ' Controls is indexed by control name.
            Dim lstProfiles As Windows.Forms.ListBox = oForm.Controls("lstProfiles")
            Assert.Equal("Standard-Profil (aktuell)", Assert.Single(lstProfiles.Items))
            oForm.Size = New Drawing.Size(640, 480)
            ' Close raises FormClosing, which stores the size and saves.
            oForm.Close()
        End Using
        Dim oConfig As New Configuration()
        oConfig.Load()
        Assert.Equal(640, oConfig.LastWindowSizeWidth)
        Assert.Equal(480, oConfig.LastWindowSizeHeight)
    End Sub
End Class

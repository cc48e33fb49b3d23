Imports AquaDesUpdater.modTranslation

Public Class TranslationTests
    Implements IDisposable

    ''' <summary>
    ''' Path of the ini file under the common application data folder. ChooseLanguage writes it and
    ''' Dispose deletes it, and the tests expect frm_update and languagesManage to take the language
    ''' key from it.
    ''' </summary>
    Private ReadOnly iniFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "IxvoFen", "Aqua Designer 9.2", "aquades92.ini")

    Private Sub ChooseLanguage(language As String)
        Directory.CreateDirectory(Path.GetDirectoryName(iniFile))
        File.WriteAllText(iniFile, "[AD]" & vbCrLf & "language=" & language & vbCrLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(iniFile)
        File.Delete("version.txt")
    End Sub

    <Fact>
    Public Sub CaptionsComeInTheLanguageThatTheIniNames()
        File.WriteAllText("version.txt", "9.2.05")
        OnFormsThread(
            Sub()
                ' The first form is shown before any ini exists, so its captions are expected in
                ' German. The second follows ChooseLanguage and expects English.
                Using form As New AquaDesUpdater.frm_update()
                    form.Show()
                    Assert.Equal({"Jetzt aktualisieren", "Schließen"}, {form.btn_update.Text, form.btn_exit.Text})
                End Using
                ChooseLanguage("englisch")
                Using form As New AquaDesUpdater.frm_update()
                    form.Show()
                    Assert.Equal({"Update now", "Close"}, {form.btn_update.Text, form.btn_exit.Text})
                End Using
            End Sub)
        Assert.Empty(Shown)
    End Sub

    <Fact>
    Public Sub EmptyLinesKeepEnglishUnknownPhrasesComeBackNormalisedMissingFilesAreReported()
        Dim hungarian = Path.Combine(Application.StartupPath, "lang", "ungarisch.txt")
        ' A title line followed by an empty line. The empty line is expected to leave the English
        ' phrase in place, so Jetzt aktualisieren still comes back as Update now.
        File.WriteAllText(hungarian, "Frissítő" & vbLf & vbLf)
        OnFormsThread(
            Sub()
                Try
                    ChooseLanguage("ungarisch")
                    languagesManage()
                    Assert.Equal({"Frissítő", "Update now"}, {ü_kt("Updater"), ü_kt("Jetzt aktualisieren")})
                    ' A phrase that the file lacks comes back with ö and ß spelt out and the
                    ' degree sign as Grad.
                    Assert.Equal("Groesse in Grad", ü_kt("Größe in °"))
                Finally
                    File.Delete(hungarian)
                End Try
                ' No polnisch.txt exists, so languagesManage is expected to report the missing
                ' file in a message box, which Dialogs answers and records in Shown.
                ChooseLanguage("polnisch")
                languagesManage()
            End Sub)
        Assert.Equal({"File not found: " & Application.StartupPath & "\lang\polnisch.txt"}, Shown)
    End Sub
End Class

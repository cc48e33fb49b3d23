Imports AquaDesUpdater.modTranslation

Public Class UpdateTests
    Implements IDisposable

    ''' <summary>
    ''' File expected in the startup folder once the archive for build 9.2.06 is unpacked. Dispose
    ''' deletes it.
    ''' </summary>
    Private ReadOnly unpacked As String = Path.Combine(Application.StartupPath, "update-9.2.06.txt")

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(unpacked)
        File.Delete("version.txt")
    End Sub

    <Fact>
    Public Sub UpdateNowDownloadsAndUnpacksTheNewerBuild()
        File.WriteAllText("version.txt", "9.2.05")
        OnFormsThread(
            Sub()
                Dim form As New AquaDesUpdater.frm_update()
                form.Show()
                form.btn_update.PerformClick()
                ' PerformClick starts the download, and the form is expected to close itself when
                ' done. The thread's messages are pumped until the form is disposed or 30 seconds
                ' pass.
                PumpUntil(Function() form.IsDisposed, 30)
            End Sub)
        Assert.True(File.Exists(unpacked))
        ' The downloaded archive _bin.zip is expected to be gone after unpacking.
        Assert.False(File.Exists("_bin.zip"))
        Assert.Equal({ü_kt("Neue Version verfügbar") & ", " & ü_kt("Update herunterladen?"), ü_kt("Update erfolgreich abgeschlossen")}, Shown)
    End Sub

    <Fact>
    Public Sub AFailedDownloadEnablesUpdateNowAgainAndSaysSo()
        File.WriteAllText("version.txt", "9.2.05")
        ' A directory named _bin.zip stands where the download would be written, so the update
        ' cannot finish. The Finally removes it even when the test throws.
        Directory.CreateDirectory("_bin.zip")
        Try
            OnFormsThread(
                Sub()
                    Using form As New AquaDesUpdater.frm_update()
                        form.Show()
                        form.btn_update.PerformClick()
                        PumpUntil(Function() form.btn_update.Enabled, 30)
                        Assert.True(form.btn_update.Enabled)
                    End Using
                End Sub)
        Finally
            Directory.Delete("_bin.zip")
        End Try
        Assert.Equal({ü_kt("Neue Version verfügbar") & ", " & ü_kt("Update herunterladen?"), ü_kt("Update nicht abgeschlossen")}, Shown)
    End Sub

    <Fact>
    Public Sub OnlyANewerBuildOfTheSameMajorVersionIsTaken()
        File.WriteAllText("version.txt", "9.2.05")
        OnFormsThread(
            Sub()
                Using form As New AquaDesUpdater.frm_update()
                    ' Each false case opens one message box, recorded in Shown in this order: the
                    ' same build counts as current, a different minor as the wrong version, and a
                    ' non-numeric part in the local or the latest number is reported separately.
                    ' The newer build opens none.
                    Assert.False(form.ShallIDownloadTheLatestBinaries("9.2.05", "9.2.05", False))
                    Assert.False(form.ShallIDownloadTheLatestBinaries("9.2.05", "9.3.01", False))
                    Assert.False(form.ShallIDownloadTheLatestBinaries("9.x.05", "9.2.06", False))
                    Assert.False(form.ShallIDownloadTheLatestBinaries("9.2.05", "9.2.x", False))
                    Assert.True(form.ShallIDownloadTheLatestBinaries("9.2.05", "9.2.06", False))
                End Using
            End Sub)
        Assert.Equal({ü_kt("Ihre Version ist aktuell"), ü_kt("Falsche Version"), ü_kt("Falsche lokale Versionsnummer"), ü_kt("Falsche aktuelle Versionsnummer")}, Shown)
    End Sub
End Class

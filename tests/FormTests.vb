''' <summary>
''' Checks that frm_update, once shown, takes its caption and update addresses from the version.txt
''' in the working directory, and that closing the window deletes that file. Dispose also deletes
''' it, so each test starts without one.
''' </summary>
Public Class FormTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete("version.txt")
    End Sub

    <Fact>
    Public Sub StartReadsTheNetworkEditionFromVersionTxt()
        ' With the net: prefix, the number 9.2.05 is expected to give 92 and the net edition in
        ' the caption and in both addresses.
        File.WriteAllText("version.txt", "net:9.2.05")
        OnFormsThread(
            Sub()
                Using form As New AquaDesUpdater.frm_update()
                    form.Show()
                    Assert.Equal("Aqua Designer 92 NET Updater", form.Text)
                    Assert.Equal("http://updates.example/downloads/ADUpdates/92/net/version.txt", form.latestVersionUrl)
                    Assert.Equal("http://updates.example/downloads/ADUpdates/92/net/bin.zip", form.latestVersionDownload)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ClosingTheWindowRemovesVersionTxt()
        File.WriteAllText("version.txt", "9.2.05")
        OnFormsThread(
            Sub()
                Dim form As New AquaDesUpdater.frm_update()
                form.Show()
                form.Close()
            End Sub)
        Assert.False(File.Exists("version.txt"))
    End Sub
End Class

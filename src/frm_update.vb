Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Threading

''' <summary>
''' Checks a web server for a newer build of the installed program and, if one is found, downloads a
''' zip archive and extracts it over the application folder. The constructor reads the local version
''' file and builds the update URLs from its major number. The update button then calls
''' DownloadLatestUpdate, which checks connectivity, running processes and the server version, and
''' starts an asynchronous WebClient download. The success field links that start to
''' downloader_completed, which extracts the archive, restarts the executable and exits. The version
''' file is deleted when the form closes or when exit is confirmed.
''' </summary>
Public Class frm_update
    Public shouldPromptForUpgrade As Boolean = True
    Public disableAutomaticChecking As Boolean = False
    ''' <summary>
    ''' IsMatch succeeds if any digit appears anywhere in the text, so a server reply passes as long
    ''' as it contains at least one digit.
    ''' </summary>
    Public versionNumberRegex As New System.Text.RegularExpressions.Regex("([0-9]+\.)*[0-9]+")
    Public EXEFilePath As String = "aquadesigner92.exe"
    Public zipFilePath As String = "bin.zip"
    
    Public ADVersion As String = ""
    Public txtFileVersion As String = "version.txt"
    Public IxvoFenURL As String = "http://updates.example/"
    Public IxvoFenUpdateFolderURL As String = "http://updates.example/downloads/ADUpdates/"
    ''' <summary>
    ''' Both URLs stay empty until the constructor fills them in from the major number in the local
    ''' version file.
    ''' </summary>
    Public latestVersionUrl As String = ""
    Public latestVersionDownload As String = ""
    Private latestVersion As String = ""
    ''' <summary>
    ''' Set to True only just before the async download starts. The completion handler checks it and
    ''' then clears it.
    ''' </summary>
    Private success As Boolean = False

    Friend WithEvents downloader As WebClient
    Private isNetworkVersion As Boolean = False
    Private Const networkVersionStringKey As String = "net"

    Private Sub btn_update_Click(sender As Object, e As EventArgs) Handles btn_update.Click
        Try
            ' The button stays disabled while a download runs and is re-enabled only on failure,
            ' so the update cannot be started twice.
            btn_update.Enabled = False
            If Not DownloadLatestUpdate() Then
                ' Removes any partial "_bin.zip" left by a failed attempt.
                delFile("_" & zipFilePath)
                btn_update.Enabled = True
                MessageBox.Show("Update fehlgeschlagen")
            End If
        Catch ex As Exception
            delFile("_" & zipFilePath)
            btn_update.Enabled = True
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub frm_update_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        languagesManage()
        Dim textReplacement As String = "Aqua Designer " & ADVersion
        If isNetworkVersion Then textReplacement &= " NET " Else textReplacement &= " "
        textReplacement &= ü_kt("Updater")
        Text = textReplacement

        btn_update.Text = ü_kt("Jetzt aktualisieren")
        btn_exit.Text = ü_kt("Schließen")
    End Sub

    Public Sub New()
        InitializeComponent()

        ' One shared WebClient, declared WithEvents, so its progress and completion events reach
        ' the handlers below.
        downloader = New WebClient()
        Try
            Dim tmpVersion As String = GetLocalVersionNumber()
            ' In VB, a string compared to Nothing is also equal when it is empty, so an empty
            ' version file is treated as missing.
            If tmpVersion = Nothing Then
                MessageBox.Show(ü_kt("Die installierte Version kann nicht ermittelt werden"), ü_kt("Fehler"))
                Application.Exit()
                End
            End If
            ' A "net:" prefix marks a network install. The prefix is removed before parsing, and
            ' the URLs gain a "/net/" segment.
            If tmpVersion.Contains("net:") Then
                isNetworkVersion = True
                tmpVersion = tmpVersion.Replace("net:", "")
            Else
                isNetworkVersion = False
            End If

            Dim versionNumberTmp As Integer = 0
            Dim localContent As String = tmpVersion.Replace(".", "")
            If Integer.TryParse(localContent, versionNumberTmp) Then
                ' Dots are stripped and the result is divided by 100 and floored. For example,
                ' "9.2.05" becomes 9205, then 92.05, then 92, so files are fetched from the "92"
                ' folder.
                versionNumberTmp = Math.Floor(Integer.Parse(localContent) / 100)
                ADVersion = versionNumberTmp.ToString
                If isNetworkVersion Then
                    latestVersionUrl = IxvoFenUpdateFolderURL & ADVersion & "/net/" & txtFileVersion
                    latestVersionDownload = IxvoFenUpdateFolderURL & ADVersion & "/net/" & zipFilePath
                Else
                    latestVersionUrl = IxvoFenUpdateFolderURL & ADVersion & "/" & txtFileVersion
                    latestVersionDownload = IxvoFenUpdateFolderURL & ADVersion & "/" & zipFilePath
                End If
            Else
                MessageBox.Show(ü_kt("Falsche lokale Versionsnummer"), ü_kt("Fehler"))
                End
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            End
        End Try
    End Sub

    Public Function GetLocalVersionNumber() As String
        If File.Exists(txtFileVersion) Then
            ' ReadAllText resolves the relative name against the current directory, not the
            ' startup path.
            GetLocalVersionNumber = File.ReadAllText(txtFileVersion)
        Else
            GetLocalVersionNumber = Nothing
        End If
    End Function

    ''' <summary>
    ''' Errors are swallowed, so callers can use this as a best-effort cleanup on any path.
    ''' </summary>
    Public Sub delFile(ByVal FilePath_ As String)
        Try
            If File.Exists(FilePath_) = True Then
                File.Delete(FilePath_)
            End If
        Catch ex As Exception
        End Try

    End Sub

    Public Sub SetLocalVersionNumber(ByVal version As String)
        File.WriteAllText(txtFileVersion, version)
    End Sub

    Public Function GetLatestVersion() As String
        Dim webClient As WebClient = New WebClient()
        Dim returnContent As String = String.Empty

        Try
            ' A WebException leaves returnContent empty, so the regex fails and the function
            ' returns Nothing. Other exceptions propagate to the caller.
            returnContent = webClient.DownloadString(latestVersionUrl)
        Catch e As WebException
        End Try

        Dim latestVersionToUse As String
        If versionNumberRegex.IsMatch(returnContent) Then
            latestVersionToUse = returnContent
        Else
            latestVersionToUse = Nothing
        End If
        Return latestVersionToUse
    End Function

    Public Function ShallIDownloadTheLatestBinaries(ByVal localVersion As String, ByVal latestVersion As String, ByVal shouldAskFirst As Boolean) As Boolean
        ' Versions are compared as plain integers after their dots are removed, so the results
        ' depend on both strings using the same digit layout.
        Dim LocalVersionContent As String = localVersion.Replace(".", "")
        Dim LatestVersionContent As String = latestVersion.Replace(".", "")

        Dim versionNumberTmp As Integer = 0

        If Not Integer.TryParse(LocalVersionContent, versionNumberTmp) Then
            ShallIDownloadTheLatestBinaries = False
            MessageBox.Show(ü_kt("Falsche lokale Versionsnummer"))
            Exit Function
        End If

        If Not Integer.TryParse(LatestVersionContent, versionNumberTmp) Then
            ShallIDownloadTheLatestBinaries = False
            MessageBox.Show(ü_kt("Falsche aktuelle Versionsnummer"))
            Exit Function
        End If

        ' Local 9205 against latest 9210 passes here. An equal or higher local number stops with a
        ' message.
        If Integer.Parse(LocalVersionContent) >= Integer.Parse(LatestVersionContent) Then
            ShallIDownloadTheLatestBinaries = False
            MessageBox.Show(ü_kt("Ihre Version ist aktuell"))
            Exit Function
        End If

        ' Both numbers must share the same value after dividing by 100, so 9205 against 9310 (92
        ' against 93) is rejected as a different major version.
        If Not Math.Floor(Integer.Parse(LocalVersionContent) / 100) = Math.Floor(Integer.Parse(LatestVersionContent) / 100) Then
            ShallIDownloadTheLatestBinaries = False
            MessageBox.Show(ü_kt("Falsche Version"))
            Exit Function
        End If

        ' Rejects any gap of 100 or more between the two numbers.
        If Integer.Parse(LatestVersionContent) - Integer.Parse(LocalVersionContent) >= 100 Then
            ShallIDownloadTheLatestBinaries = False
            MessageBox.Show(ü_kt("Falsche Version"))
            Exit Function
        End If

        If LocalVersionContent = LatestVersionContent Then
            ShallIDownloadTheLatestBinaries = False
        Else
            ' shouldPromptForUpgrade decides whether the user is asked or the download proceeds
            ' silently. Any answer other than Yes declines.
            If Not shouldAskFirst Then
                ShallIDownloadTheLatestBinaries = True
            Else
                Dim answer = MsgBox(ü_kt("Neue Version verfügbar") & ", " & ü_kt("Update herunterladen?"), MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                Select Case answer
                    Case MsgBoxResult.Yes
                        ShallIDownloadTheLatestBinaries = True
                    Case MsgBoxResult.No
                        ShallIDownloadTheLatestBinaries = False
                    Case Else
                        ShallIDownloadTheLatestBinaries = False
                End Select
            End If
        End If
    End Function

    Public Function DownloadLatestUpdate() As Boolean
        Try
            ' VB's Or does not short-circuit, so validateConnectionAndFiles runs and may show its
            ' message even when no network is available.
            If Not NetworkInterface.GetIsNetworkAvailable Or Not validateConnectionAndFiles() Then
                Return False
            End If

            success = False

            For Each pp In Process.GetProcesses
                ' Process names have no ".exe", so "aquadesigner92" is a substring of EXEFilePath
                ' and matches. The update is refused while the program is running, because its
                ' files would be overwritten.
                If EXEFilePath.Contains(pp.ProcessName) Then
                    MessageBox.Show(ü_kt("Aqua Designer sollte vor dem Update geschlossen werden"), ü_kt("Fehler"))
                    Return False
                End If
            Next

            Dim latestVersionContent = GetLatestVersion()
            If latestVersionContent = Nothing Then
                MessageBox.Show(ü_kt("Die aktuelle Version auf dem Server kann nicht ermittelt werden"), ü_kt("Fehler"))
                Return False
            End If

            Dim localVersionContent = GetLocalVersionNumber()
            If localVersionContent = Nothing Then
                MessageBox.Show(ü_kt("Die installierte Version kann nicht ermittelt werden"), ü_kt("Fehler"))
                Return False
            End If

            ' The prefix has to be removed here too, because the file is read again instead of
            ' reusing the constructor's parsed value.
            If (localVersionContent.Contains("net:")) Then
                localVersionContent = localVersionContent.Replace("net:", "")
            End If

            If ShallIDownloadTheLatestBinaries(localVersionContent, latestVersionContent, shouldPromptForUpgrade) Then
                If NetworkInterface.GetIsNetworkAvailable And checkIxvofenConnection() Then
                    ' Set before the download starts so that the completion handler treats this
                    ' download as intended.
                    success = True

                    ' Reports success without starting a second download if one is already
                    ' running.
                    If downloader.IsBusy Then Return True

                    ' Runs asynchronously, so True is returned at once. The real outcome arrives
                    ' in downloader_completed.
                    downloader.DownloadFileAsync(New Uri(latestVersionDownload), "_" & zipFilePath)

                Else
                    MessageBox.Show(ü_kt("Keine Verbindung"), ü_kt("Fehler"))
                    Return False
                End If
            Else

                Return False
            End If
        Catch error_ As Exception

            MessageBox.Show(error_.Message)
            Return False

        End Try

        Return True

    End Function

    Private Function checkIxvofenConnection() As Boolean
        Return UrlExists(IxvoFenURL)
    End Function

    ''' <summary>
    ''' Sends a HEAD request with a 5-second timeout. Any exception, including the WebException that
    ''' GetResponse raises for error status codes, yields False.
    ''' </summary>
    Private Function UrlExists(ByVal link_ As String) As Boolean
        Dim status As Boolean = False
        Dim HttpWR As HttpWebResponse = Nothing
        Try
            Dim req As WebRequest = WebRequest.Create(link_)
            req.Method = "HEAD"
            req.Timeout = 5000
            HttpWR = req.GetResponse
            status = True

        Catch ex As Exception
            status = False
        Finally
            If Not IsNothing(HttpWR) Then
                HttpWR.Close()
            End If
        End Try
        Return status
    End Function

    ''' <summary>
    ''' Only the root-connection failure shows a message. A missing version or zip URL returns False
    ''' silently.
    ''' </summary>
    Private Function validateConnectionAndFiles() As Boolean
        If Not checkIxvofenConnection() Then
            MessageBox.Show(ü_kt("Keine Verbindung"), ü_kt("Fehler"))
            Return False
        End If

        If Not UrlExists(latestVersionUrl) Then
            Return False
        End If

        If Not UrlExists(latestVersionDownload) Then
            Return False
        End If

        Return True
    End Function

    Private Sub downloader_completed(ByVal eventSender As Object, ByVal eventArgs As AsyncCompletedEventArgs) Handles downloader.DownloadFileCompleted
        ' VB's And evaluates all three conditions. A download that was cancelled, failed or not
        ' flagged by success takes the else branch.
        If success And eventArgs.Error Is Nothing And Not eventArgs.Cancelled Then
            If File.Exists("_" & zipFilePath) Then
                If Ionic.Zip.ZipFile.IsZipFile("_" & zipFilePath) Then
                    Try
                        Using zip1 As Ionic.Zip.ZipFile = New Ionic.Zip.ZipFile("_" & zipFilePath)
                            ' The archive is read from the current directory and extracted into
                            ' Application.StartupPath, replacing existing files without asking.
                            zip1.ExtractAll(Application.StartupPath, Ionic.Zip.ExtractExistingFileAction.OverwriteSilently)
                        End Using
                    Catch ex As Exception
                        delFile("_" & zipFilePath)
                        btn_update.Enabled = True
                        MessageBox.Show(ex.Message)
                        Exit Sub
                    End Try
                    delFile("_" & zipFilePath)
                    MessageBox.Show(ü_kt("Update erfolgreich abgeschlossen"))

                    ' Restarts the updated executable, if present, before this updater exits.
                    If File.Exists(EXEFilePath) Then Process.Start(EXEFilePath)
                    Application.Exit()
                Else
                    delFile("_" & zipFilePath)
                    ' The local version file is also removed when the download is not a valid zip.
                    delFile(txtFileVersion)
                    MessageBox.Show(ü_kt("Keine gültige Update-Datei"))
                End If
            End If
        Else
            btn_update.Enabled = True
            delFile("_" & zipFilePath)
            MessageBox.Show(ü_kt("Update nicht abgeschlossen"))
        End If
        ' Cleared on every path so that a later completion event is not mistaken for this one.
        success = False
    End Sub

    Private Sub downloader_ProgressChanged(ByVal eventSender As Object, ByVal eventArgs As DownloadProgressChangedEventArgs) Handles downloader.DownloadProgressChanged
        ' ProgressPercentage runs from 0 to 100, matching the progress bar's default range.
        ProgressBar_update.Value = eventArgs.ProgressPercentage
        ProgressBar_update.Refresh()
    End Sub

    Private Sub btn_exit_Click(sender As Object, e As EventArgs) Handles btn_exit.Click
        Try
            ' Closing is ignored while a download is running so that the extraction step is not
            ' cut off.
            If downloader.IsBusy Then
                Return
            End If

            ' IsBusy is checked again after the dialog, because the download could have started
            ' while the question was open.
            If MsgBox(ü_kt("Beenden?"), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes And Not downloader.IsBusy Then
                delFile(txtFileVersion)
                Application.Exit()
                Close()
                End
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub frm_update_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' The version file is deleted on every close, so the constructor's version check fails on
        ' a later start until the file is written again.
        delFile(txtFileVersion)
    End Sub
End Class

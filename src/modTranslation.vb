' Loads a phrase table of up to 4000 rows that pairs German source texts with their translations,
' and looks up phrases at run time. languagesManage fills column 0 from sprachindex.txt, reads the
' language name from the ini file, then fills column 1. Column 1 gets English first and is then
' overlaid with the chosen language file. ü_kt normalises a phrase, finds it in column 0 and
' returns the text in the same row of column 1. Row n of every file must therefore hold the same
' phrase.
Imports System.IO
Imports System.Environment

Module modTranslation

    ''' <summary>
    ''' Column 0 holds source keys and column 1 holds translations. Both loaders start at row 1, so
    ''' row 0 is never filled. A file with more than 4000 lines overflows the array and raises an
    ''' error.
    ''' </summary>
    Dim spr_ans_grnd(4000, 1) As String
    Public filenum As Short
    Dim sprachwahl As String = "english"
    Public AD_ini_File_Name As String = "aquades92.ini"

    Public Sub languagesManage()
        öffnen_textbausteine()
        ' Overwrites the "english" default before the language file is chosen.
        sprachwahl = lesen_Aquades_ini("language")
        sprachdatei_öffnen()
    End Sub

    Private Function lesen_Aquades_ini(ByVal key_ As String) As String
        Dim quell_File_Name As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\IxvoFen\Aqua Designer 9.2\" & AD_ini_File_Name
        ' Returned when the ini file or the key is missing.
        Dim language As String = "deutsch"
        If File.Exists(quell_File_Name) Then
            For Each line In File.ReadLines(quell_File_Name)
                ' Takes the first line that contains "key=" anywhere. The value is everything
                ' after the last "=", so "language=polnisch" gives "polnisch".
                If line.Contains(key_ & "=") Then
                    language = line.Substring(line.LastIndexOf("=") + 1)
                    Exit For
                End If
            Next
        End If
        Return language
    End Function


    Public Sub sprachdatei_öffnen()
        Dim i As Short
        Dim sprachfile As String = ""
        Dim zeile As String = ""
        On Error GoTo fehler
        ' English is loaded first as a fallback. Rows that the chosen file leaves empty or lacks
        ' keep the English text.
        If File.Exists(My.Application.Info.DirectoryPath & "\lang\englisch.txt") Then
            i = 0
            Using sr As New IO.StreamReader(My.Application.Info.DirectoryPath & "\lang\englisch.txt")
                Do
                    i += 1
                    spr_ans_grnd(i, 1) = sr.ReadLine()
                Loop Until spr_ans_grnd(i, 1) Is Nothing
                sr.Close()
            End Using
        End If

        ' Matches are exact and case-sensitive. Unknown names, including the "english" default,
        ' fall to Case Else and load English.
        Select Case sprachwahl
            Case "deutsch"
                sprachfile = (My.Application.Info.DirectoryPath & "\lang\deutsch.txt")
            Case "englisch"
                sprachfile = (My.Application.Info.DirectoryPath & "\lang\englisch.txt")
            Case "ungarisch"
                sprachfile = (My.Application.Info.DirectoryPath & "\lang\ungarisch.txt")
            Case "polnisch"
                sprachfile = (My.Application.Info.DirectoryPath & "\lang\polnisch.txt")
            Case "tschechisch"
                sprachfile = (My.Application.Info.DirectoryPath & "\lang\tschechisch.txt")
            Case "franzoesisch"
                sprachfile = (My.Application.Info.DirectoryPath & "\lang\franzoesisch.txt")
            Case "bulgarisch"
                sprachfile = (My.Application.Info.DirectoryPath & "\lang\bulgarisch.txt")
            Case "rumaenisch"
                sprachfile = (My.Application.Info.DirectoryPath & "\lang\rumaenisch.txt")
            Case "spanisch"
                sprachfile = (My.Application.Info.DirectoryPath & "\lang\spanisch.txt")
            Case "chinesisch"
                sprachfile = (My.Application.Info.DirectoryPath & "\lang\chinesisch.txt")
            Case "kroatisch"
                sprachfile = (My.Application.Info.DirectoryPath & "\lang\kroatisch.txt")
            Case "slowenisch"
                sprachfile = (My.Application.Info.DirectoryPath & "\lang\slowenisch.txt")
            Case "russisch"
                sprachfile = (My.Application.Info.DirectoryPath & "\lang\russisch.txt")
            Case "tuerkisch"
                sprachfile = (My.Application.Info.DirectoryPath & "\lang\tuerkisch.txt")
            Case Else
                sprachfile = (My.Application.Info.DirectoryPath & "\lang\englisch.txt")
        End Select
        i = 0

        If File.Exists(sprachfile) Then
            Using sr As New IO.StreamReader(sprachfile)
                Do
                    i += 1
                    zeile = sr.ReadLine()
                    ' Blank lines are skipped so the English fallback in that row survives.
                    ' Numbering still advances, which keeps rows aligned.
                    If zeile <> "" Then spr_ans_grnd(i, 1) = zeile
                Loop Until zeile Is Nothing
                sr.Close()
            End Using
        Else
            MsgBox("File not found: " & sprachfile)
        End If


        Exit Sub
' Reached on any runtime error, including an array overflow.
fehler:
        MsgBox(ü_kt("Die für die gewählte Sprache erforderliche Datei der Textbausteine wurde nicht gefunden!"))
    End Sub

    Public Sub öffnen_textbausteine()
        On Error GoTo fehler
        ' FreeFile returns an unused file number, which is kept in the public filenum.
        filenum = FreeFile()
        FileOpen(filenum, My.Application.Info.DirectoryPath & "\lang\sprachindex.txt", OpenMode.Input)
        Dim i As Integer = 0
        Do While Not EOF(filenum)
            i += 1
            spr_ans_grnd(i, 0) = LineInput(filenum)
        Loop
        FileClose(filenum)
        Exit Sub
fehler:
        MsgBox(ü_kt("Die Datei für die deutsche Oberfläche konnte nicht gefunden werden."))
    End Sub

    Public Function ü_kt(ByVal Text As String) As String
        Dim txt As String = ""
        Dim i As Short

        If Text Is Nothing Then
            Text = ""
        End If

        UmlauteErsetzenAD(Text)

        ' Linear search from row 0; with duplicate keys, the first row wins. An empty phrase
        ' equals the unfilled row 0 and comes back empty.
        For i = 0 To 4000
            If Text = spr_ans_grnd(i, 0) Then
                txt = spr_ans_grnd(i, 1)
                Exit For
            End If
        Next
        ' Untranslated phrases return their normalised form, so "Größe" gives "Groesse".
        If txt = "" Then txt = Text
        ü_kt = txt
    End Function

    ''' <summary>
    ''' Rewrites umlauts and symbols to ASCII so they can match the keys, for example "20°C" becomes
    ''' "20GradC".
    ''' </summary>
    Private Sub UmlauteErsetzenAD(ByRef Text As String)
        Text = Text.Replace("Ä", "Ae")
        Text = Text.Replace("ä", "ae")
        Text = Text.Replace("Ö", "Oe")
        Text = Text.Replace("ö", "oe")
        Text = Text.Replace("Ü", "Ue")
        Text = Text.Replace("ü", "ue")
        Text = Text.Replace("ß", "ss")
        Text = Text.Replace("²", "2")
        Text = Text.Replace("³", "3")
        Text = Text.Replace("°", "Grad")
        Text = Text.Replace("€", "Euro")
    End Sub
End Module

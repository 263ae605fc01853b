' Reads a history file of UTF-16 text, splits it on line feeds into entries, and adds each
' non-empty entry to a list as a GoogleItem. Scan calls ScanGoogle only when the requested
' category passes Check2 against the shared Google category. GoogleItem deletion calls ScanGoogle
' again, with counting off, to gather the current entries before rewriting the file.
Imports System.IO
Imports InstantCleanerPro
Imports InstantCleanerPro.Scanner

Friend Class CustomItemScanner
    Inherits ItemScanner

#Region "Scan Item"
    Public Overrides Sub Scan(ByVal list As BasicItemList, ByVal category As ItemCategory)

        'Toolbars
        If category.Check2(New ItemCategory() {ScannerShared.GoogleItemCategory}) Then
            ScanGoogle(list)
        End If

    End Sub
#End Region


#Region "Scan Google Toolbar history"
    ''' <summary>
    ''' Any exception, such as an unreadable file, is swallowed, and the list keeps whatever entries
    ''' were added before it.
    ''' </summary>
    Friend Sub ScanGoogle(ByVal list As BasicItemList, Optional ByVal countDetected As Boolean = True)
        Try
            Dim gtbHistory As String = ScannerShared.GoogleHistoryPath
            gtbHistory = Environment.ExpandEnvironmentVariables(gtbHistory)

            If IO.File.Exists(gtbHistory) Then
                Dim gtbhistoryStream As New BinaryReader(IO.File.OpenRead(gtbHistory))
                Dim entry As String = ""


                Dim bytes(1) As Byte
                Dim ch As Char

                While gtbhistoryStream.BaseStream.Position < gtbhistoryStream.BaseStream.Length
                    gtbhistoryStream.Read(bytes, 0, bytes.Length)
                    ' Each pair of bytes becomes one char, matching the UTF-16 bytes GoogleItem
                    ' writes; for example, 0A 00 61 00 gives a line feed and then 'a'.
                    ch = BitConverter.ToChar(bytes, 0)
                    If ch = vbLf Then
                        ' Empty entries are skipped, so the line feed GoogleItem writes before
                        ' each entry, including the first, adds nothing.
                        If entry.Length > 0 Then
                            list.Add(New GoogleItem(entry, gtbHistory, ScannerShared.GoogleItemCategory))
                            If countDetected Then Statistics.FilesDetected += 1L
                            entry = ""
                        End If
                    Else
                        entry &= ch
                    End If
                End While

                ' The last entry has no trailing line feed, so it is added here.
                If entry.Length > 0 Then
                    list.Add(New GoogleItem(entry, gtbHistory, ScannerShared.GoogleItemCategory))
                    If countDetected = True Then
                        Statistics.FilesDetected += 1L

                    End If
                End If

                gtbhistoryStream.Close()
            End If

        Catch
        End Try
    End Sub
#End Region


End Class

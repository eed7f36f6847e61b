Imports System.IO

Module tpASCIIFileMod

    ''' <summary>
    ''' Returns the file's text with each line ended by CrLf, whatever line ends the file has.
    ''' </summary>
    Public Function tpReadFile(ByVal FileName As String) As String
        Dim Text As New System.Text.StringBuilder()
        For Each Line As String In File.ReadAllLines(FileName)
            Text.Append(Line & vbCrLf)
        Next
        Return Text.ToString()
    End Function

    ''' <summary>
    ''' Sets FileName to the pay-period folder (Root\Company\PayPeriod) that the setup program
    ''' leaves on the first line of tpExportFile.tmp in the data root; without that file it is left
    ''' as it is.
    ''' </summary>
    Public Sub tpGetExportFileTmp(ByRef FileName As String)
        Dim TmpFile As String = Path.Combine(tpCommonMod.tpDataPath.Root, "tpExportFile.tmp")
        If File.Exists(TmpFile) Then
            FileName = File.ReadAllLines(TmpFile)(0).Trim
        End If
    End Sub

End Module

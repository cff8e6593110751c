''' <summary>
''' Wraps one reusable open-file dialog and one folder browser so callers get a chosen path as a
''' string. Each Select method shows its dialog modally and returns the path on OK or "" on Cancel;
''' any other result reaches End Function without a Return and yields Nothing. The file dialog is
''' shared, so a filter set by the MDB or CSV method stays in force for later calls, including
''' SelectFileItem.
''' </summary>
Public Class dlgFileFolderSeletor
    Dim folderBrowserDialog1 As FolderBrowserDialog
    Dim openFileDialog1 As OpenFileDialog
    Dim openFileName As String
    Dim folderName As String

    Public Sub New()
        openFileDialog1 = New OpenFileDialog
        folderBrowserDialog1 = New FolderBrowserDialog

        ' The description text is looked up in the global string table by key.
        folderBrowserDialog1.Description = gf_Get_GlobalString("2561")
        folderBrowserDialog1.ShowNewFolderButton = True
    End Sub

    Public Function SelectFileItem() As String
        Dim lresult As DialogResult

        lresult = openFileDialog1.ShowDialog()
        If (lresult = DialogResult.OK) Then
            openFileName = openFileDialog1.FileName
            Return openFileName
        ElseIf lresult = DialogResult.Cancel Then
            Return ""
        End If
    End Function


    Public Function SelectFolderItem(ByVal StartPath As String) As String
        Dim lresult As DialogResult

        ' An empty StartPath keeps whatever SelectedPath the browser already holds, such as a
        ' folder picked on an earlier call.
        If StartPath <> "" Then
            folderBrowserDialog1.SelectedPath = StartPath
        End If

        lresult = folderBrowserDialog1.ShowDialog()
        If (lresult = DialogResult.OK) Then
            folderName = folderBrowserDialog1.SelectedPath
            Return folderName
        ElseIf lresult = DialogResult.Cancel Then
            Return ""
        End If
    End Function

    Public Function SelectMDBFileItem() As String
        Dim lresult As DialogResult
        ' Replaces any earlier filter on the shared dialog.
        openFileDialog1.Filter = "MDB Files|*.mdb"

        lresult = openFileDialog1.ShowDialog()
        If (lresult = DialogResult.OK) Then
            openFileName = openFileDialog1.FileName
            Return openFileName
        ElseIf lresult = DialogResult.Cancel Then
            Return ""
        End If
    End Function

    Public Function SelectCSVFileItem() As String
        Dim lresult As DialogResult
        openFileDialog1.Filter = "CSV Files|*.csv"

        lresult = openFileDialog1.ShowDialog()
        If (lresult = DialogResult.OK) Then
            openFileName = openFileDialog1.FileName
            Return openFileName
        ElseIf lresult = DialogResult.Cancel Then
            Return ""
        End If
    End Function

    End Class

' Stand-in for the Windows shell's COM library Shell32 (Shell, Folder, FolderItems), which
' does not exist here. It holds only the members that the updater calls: the items of a zip
' file's folder, copied into another folder, are extracted there (folders and files alike).

Public Class Shell
    Public Function [NameSpace](vDir As Object) As Folder
        Return New Folder(CStr(vDir))
    End Function
End Class

Public Class Folder
    Private ReadOnly folderPath As String

    Friend Sub New(folderPath As String)
        Me.folderPath = folderPath
    End Sub

    Public Function Items() As FolderItems
        Return New FolderItems(folderPath)
    End Function

    ' Copies the items into this folder; items of a zip file are extracted, replacing what is there.
    Public Sub CopyHere(vItem As Object, Optional vOptions As Object = Nothing)
        Using archive As ZipArchive = ZipFile.OpenRead(CType(vItem, FolderItems).SourcePath)
            For Each entry As ZipArchiveEntry In archive.Entries
                Dim target As String = Path.Combine(folderPath, entry.FullName)
                If entry.Name = "" Then
                    Directory.CreateDirectory(target)
                Else
                    Directory.CreateDirectory(Path.GetDirectoryName(target))
                    entry.ExtractToFile(target, True)
                End If
            Next
        End Using
    End Sub
End Class

Public Class FolderItems
    Friend ReadOnly SourcePath As String

    Friend Sub New(sourcePath As String)
        Me.SourcePath = sourcePath
    End Sub
End Class

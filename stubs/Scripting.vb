' Stand-in for the Microsoft Scripting Runtime (scrrun), a COM library that is not to be had
' here: a small working replacement with only what frmProcessor calls, handing on to System.IO.

Namespace Scripting

    Public Class FileSystemObject

        Public Function FolderExists(ByVal FolderSpec As String) As Boolean
            Return Directory.Exists(FolderSpec)
        End Function

        Public Function GetFolder(ByVal FolderPath As String) As Folder
            Return New Folder(FolderPath)
        End Function

        Public Function FileExists(ByVal FileSpec As String) As Boolean
            Return System.IO.File.Exists(FileSpec)
        End Function

        Public Function GetFile(ByVal FilePath As String) As File
            Return New File(FilePath)
        End Function

    End Class

    Public Class Folder
        Private ReadOnly aPath As String

        Public Sub New(ByVal pPath As String)
            aPath = pPath
        End Sub

        Public ReadOnly Property Files As ICollection
            Get
                Return Directory.GetFiles(aPath)
            End Get
        End Property

    End Class

    Public Class File
        Private ReadOnly aPath As String

        Public Sub New(ByVal pPath As String)
            aPath = pPath
        End Sub

        ''' <summary>
        ''' Without Force a read-only file is refused.
        ''' </summary>
        Public Sub Delete(ByVal Force As Boolean)
            If Not Force AndAlso (System.IO.File.GetAttributes(aPath) And FileAttributes.ReadOnly) <> 0 Then
                Throw New IOException("Permission denied: " & aPath)
            End If
            System.IO.File.Delete(aPath)
        End Sub

    End Class

End Namespace

' Stand-in for the Scripting runtime's FileSystemObject, Folder and File (COM), over System.IO:
' only the members the parts call. Paths are used as given.
Imports System.IO

Namespace Scripting

    Public Enum SpecialFolderConst
        TemporaryFolder = 2
    End Enum

    Public Class Folder
        Private ReadOnly m_Path As String

        Friend Sub New(ByVal path As String)
            m_Path = path
        End Sub

        Public ReadOnly Property Path As String
            Get
                Return m_Path
            End Get
        End Property
    End Class

    Public Class File
        Private ReadOnly m_Info As FileInfo

        Friend Sub New(ByVal path As String)
            m_Info = New FileInfo(path)
        End Sub

        Public ReadOnly Property Size As Long
            Get
                m_Info.Refresh()
                Return m_Info.Length
            End Get
        End Property
    End Class

    Public Class FileSystemObject

        ' True only for an existing drive's root ("C:\", "/"), not for a folder below it.
        Public Function DriveExists(ByVal DriveSpec As String) As Boolean
            Return DriveSpec <> "" AndAlso Path.GetPathRoot(DriveSpec) = DriveSpec AndAlso Directory.Exists(DriveSpec)
        End Function

        Public Function FolderExists(ByVal FolderSpec As String) As Boolean
            Return Directory.Exists(FolderSpec)
        End Function

        Public Function FileExists(ByVal FileSpec As String) As Boolean
            Return IO.File.Exists(FileSpec)
        End Function

        ' Creates one folder; its parent must exist and the folder must not.
        Public Function CreateFolder(ByVal Path As String) As Folder
            If Directory.Exists(Path) OrElse IO.File.Exists(Path) Then Err.Raise(58, , "File already exists")
            Dim parent As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(Path))
            If parent IsNot Nothing AndAlso Not Directory.Exists(parent) Then Err.Raise(76, , "Path not found")
            Directory.CreateDirectory(Path)
            Return New Folder(Path)
        End Function

        ' Deletes the folder with everything in it.
        Public Sub DeleteFolder(ByVal FolderSpec As String, Optional ByVal Force As Boolean = False)
            If Not Directory.Exists(FolderSpec) Then Err.Raise(76, , "Path not found")
            Directory.Delete(FolderSpec, True)
        End Sub

        Public Sub CopyFile(ByVal Source As String, ByVal Destination As String, Optional ByVal OverWriteFiles As Boolean = True)
            IO.File.Copy(Source, Destination, OverWriteFiles)
        End Sub

        Public Function GetFile(ByVal FilePath As String) As File
            If Not IO.File.Exists(FilePath) Then Err.Raise(53, , "File not found")
            Return New File(FilePath)
        End Function

        ' Only the temporary folder is asked for; its path has no trailing separator.
        Public Function GetSpecialFolder(ByVal SpecialFolder As SpecialFolderConst) As Folder
            If SpecialFolder <> SpecialFolderConst.TemporaryFolder Then Err.Raise(5)
            Dim p As String = IO.Path.GetTempPath()
            If p.Length > 1 Then p = p.TrimEnd(IO.Path.DirectorySeparatorChar)
            Return New Folder(p)
        End Function
    End Class

    ' The creatable class of the runtime, as the interop assembly names it.
    Public Class FileSystemObjectClass
        Inherits FileSystemObject
    End Class

End Namespace

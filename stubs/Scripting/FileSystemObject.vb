' Stand-in for the Windows Scripting Runtime (FileSystemObject, Drive, DriveTypeConst), which has
' no COM on this machine. It holds only the members the program calls and works on this machine's
' files. Paths are taken as the program writes them: a backslash stands for a slash, and drive
' "X:" is the entry named "X:" in the working directory, a folder or a link to one. Every such
' lettered drive stands for a mounted removable device, whose volume name is the name of the
' folder the entry leads to.

Public Enum DriveTypeConst
    Removable = 1
End Enum

Public Class FileSystemObject

    Public Function FileExists(ByVal FileSpec As String) As Boolean
        Return IO.File.Exists(LocalPath(FileSpec))
    End Function

    Public Function GetDrive(ByVal DriveSpec As String) As Drive
        Return New Drive(Left(DriveSpec, 1) & ":")
    End Function

    ''' <summary>
    ''' The extension without its dot, or "" when the last part of the path has none.
    ''' </summary>
    Public Function GetExtensionName(ByVal Path As String) As String
        Return Mid(IO.Path.GetExtension(LocalPath(Path)), 2)
    End Function

    Public Sub CopyFile(ByVal Source As String, ByVal Destination As String, ByVal OverWriteFiles As Boolean)
        IO.File.Copy(LocalPath(Source), LocalPath(Destination), OverWriteFiles)
    End Sub

    Public Function GetFile(ByVal FilePath As String) As File
        Return New File(LocalPath(FilePath))
    End Function

    Private Shared Function LocalPath(ByVal Path As String) As String
        Return Replace(Path, "\", "/")
    End Function
End Class

Public Class Drive
    Private ReadOnly Entry As String

    Friend Sub New(ByVal DriveEntry As String)
        Entry = DriveEntry
    End Sub

    Public ReadOnly Property DriveType() As DriveTypeConst
        Get
            Return DriveTypeConst.Removable
        End Get
    End Property

    Public ReadOnly Property VolumeName() As String
        Get
            Dim target As New StringBuilder(4096)
            If realpath(Entry, target) = IntPtr.Zero Then
                Throw New IO.IOException("Cannot resolve drive " & Entry)
            End If
            Return IO.Path.GetFileName(target.ToString())
        End Get
    End Property

    <DllImport("libc", CharSet:=CharSet.Ansi)> _
    Private Shared Function realpath(ByVal path As String, ByVal resolved As StringBuilder) As IntPtr
    End Function
End Class

Public Class File
    Private ReadOnly FilePath As String

    Friend Sub New(ByVal LocalFilePath As String)
        FilePath = LocalFilePath
    End Sub

    Public ReadOnly Property Size() As Long
        Get
            Return New IO.FileInfo(FilePath).Length
        End Get
    End Property
End Class

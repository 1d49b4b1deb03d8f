' Stand-in for Windows.Storage: the Pictures library is the user's Pictures folder.
Imports System.IO

Namespace Windows.Storage

Public Enum CreationCollisionOption
    OpenIfExists = 3
End Enum

Public Class KnownFolders
    Public Shared ReadOnly Property PicturesLibrary As StorageFolder
        Get
            Return New StorageFolder(Environment.GetFolderPath(Environment.SpecialFolder.MyPictures, Environment.SpecialFolderOption.Create))
        End Get
    End Property
End Class

Public Class StorageFolder
    Public ReadOnly Path As String

    Friend Sub New(path As String)
        Me.Path = path
    End Sub

    Public Function CreateFolderAsync(desiredName As String, options As CreationCollisionOption) As Task(Of StorageFolder)
        ' options is ignored: an existing folder is simply opened, which matches only OpenIfExists
        ' in Windows.
        Return Task.FromResult(New StorageFolder(Directory.CreateDirectory(IO.Path.Combine(Path, desiredName)).FullName))
    End Function

    Public Function CreateFileAsync(desiredName As String) As Task(Of StorageFile)
        Dim file As New StorageFile(IO.Path.Combine(Path, desiredName))
        IO.File.Open(file.Path, FileMode.CreateNew).Dispose()
        Return Task.FromResult(file)
    End Function

    Public Function GetFilesAsync() As Task(Of List(Of StorageFile))
        Return Task.FromResult(Directory.GetFiles(Path).Order(StringComparer.Ordinal).Select(Function(f) New StorageFile(f)).ToList())
    End Function
End Class

Public Interface IStorageFile
    Function OpenReadAsync() As Task(Of FileStream)
    Function DeleteAsync() As Task
End Interface

Public Class StorageFile
    Implements IStorageFile
    Public ReadOnly Path, Name As String

    Friend Sub New(path As String)
        Me.Path = path
        Name = IO.Path.GetFileName(path)
    End Sub

    Public Function OpenReadAsync() As Task(Of FileStream) Implements IStorageFile.OpenReadAsync
        ' Returns a plain FileStream, where Windows gives a random-access stream with a content
        ' type.
        Return Task.FromResult(File.OpenRead(Path))
    End Function

    Public Function DeleteAsync() As Task Implements IStorageFile.DeleteAsync
        File.Delete(Path)
        Return Task.CompletedTask
    End Function
End Class

End Namespace

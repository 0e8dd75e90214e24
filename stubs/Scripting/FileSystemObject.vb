' Stand-in for the COM class Scripting.FileSystemObject, which can't be had here; compiled into SyriLix,
' where CreateObject("Scripting.FileSystemObject") makes it. It works on the real file system.
Namespace Scripting

    <System.Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject

        Public Function FolderExists(ByVal FolderSpec As String) As Boolean
            Return Directory.Exists(FolderSpec)
        End Function

        Public Sub CreateFolder(ByVal Path As String)
            Directory.CreateDirectory(Path)
        End Sub

        Public Function FileExists(ByVal FileSpec As String) As Boolean
            Return File.Exists(FileSpec)
        End Function

        Public Sub DeleteFile(ByVal FileSpec As String)
            File.Delete(FileSpec)
        End Sub

        ''' <summary>
        ''' Opens the file for reading (IOMode 1) or writing anew (IOMode 2), making it when it is missing.
        ''' </summary>
        Public Function OpenTextFile(ByVal FileName As String, ByVal IOMode As Integer, ByVal Create As Boolean) As TextStream
            If IOMode = 2 Then
                Return New TextStream(New StreamWriter(FileName, False))
            End If
            Return New TextStream(New StreamReader(New FileStream(FileName, FileMode.OpenOrCreate, FileAccess.Read)))
        End Function

    End Class

    Public Class TextStream

        Private ReadOnly reader As StreamReader
        Private ReadOnly writer As StreamWriter

        Friend Sub New(ByVal reader As StreamReader)
            Me.reader = reader
        End Sub

        Friend Sub New(ByVal writer As StreamWriter)
            Me.writer = writer
        End Sub

        Public ReadOnly Property AtEndOfStream() As Boolean
            Get
                Return reader.Peek() = -1
            End Get
        End Property

        Public Function ReadLine() As String
            Return reader.ReadLine()
        End Function

        Public Sub WriteLine(ByVal Text As String)
            writer.WriteLine(Text)
        End Sub

        Public Sub Close()
            If reader IsNot Nothing Then reader.Close()
            If writer IsNot Nothing Then writer.Close()
        End Sub

    End Class

End Namespace

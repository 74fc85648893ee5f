' Replacement for Windows' Scripting.FileSystemObject (a COM component of the Windows Script Runtime
' that can't be had here), with only the members the program calls. CreateObject finds it by its
' ProgId. Text files are read as UTF-8, which is what FileOpen/PrintLine write under Mono.

Namespace Scripting

    <ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject

        Public Function FileExists(FileSpec As String) As Boolean
            Return IO.File.Exists(FileSpec)
        End Function

        Public Sub DeleteFile(FileSpec As String)
            IO.File.Delete(FileSpec)
        End Sub

        ''' <summary>Creates an empty file; with Overwrite False an existing file is an error.</summary>
        Public Function CreateTextFile(FileName As String, Optional Overwrite As Boolean = True) As TextStream
            Return New TextStream(New IO.FileStream(FileName, If(Overwrite, IO.FileMode.Create, IO.FileMode.CreateNew), IO.FileAccess.Write))
        End Function

        ''' <summary>Opens a text file for reading.</summary>
        Public Function OpenTextFile(FileName As String) As TextStream
            Return New TextStream(IO.File.OpenRead(FileName))
        End Function
    End Class

    Public Class TextStream
        Private ReadOnly File As IO.Stream
        Private ReadOnly Reader As IO.StreamReader

        Friend Sub New(stream As IO.Stream)
            File = stream
            If stream.CanRead Then Reader = New IO.StreamReader(stream, New Text.UTF8Encoding(False))
        End Sub

        Public ReadOnly Property AtEndOfStream As Boolean
            Get
                Return Reader.Peek() < 0
            End Get
        End Property

        Public Function ReadLine() As String
            Return Reader.ReadLine()
        End Function

        Public Sub Close()
            File.Close()
        End Sub
    End Class

End Namespace

''' <summary>
''' The ID3v1 tag of an MP3 file: the last 128 bytes, "TAG", then title (30 bytes), artist (30),
''' album (30), year (4), comment (30) and genre (1), in Latin-1.
''' </summary>
Public Class MP3ID3v1
    Public Enum FrameTypes
        Title
        Album
    End Enum

    Public ReadOnly Property TagExists As Boolean
    Dim title, album As String

    Public Sub New(ByVal fileName As String)
        Dim tag(127) As Byte
        Using stream As New FileStream(fileName, FileMode.Open, FileAccess.Read)
            If stream.Length < 128 Then Exit Sub
            stream.Seek(-128, SeekOrigin.End)
            stream.Read(tag, 0, 128)
        End Using
        Dim latin1 As Encoding = Encoding.GetEncoding("ISO-8859-1")
        If latin1.GetString(tag, 0, 3) <> "TAG" Then Exit Sub
        TagExists = True
        title = latin1.GetString(tag, 3, 30).TrimEnd(ControlChars.NullChar, " "c)
        album = latin1.GetString(tag, 63, 30).TrimEnd(ControlChars.NullChar, " "c)
    End Sub

    Default Public ReadOnly Property Item(ByVal frame As FrameTypes) As String
        Get
            Return If(frame = FrameTypes.Title, title, album)
        End Get
    End Property
End Class

Imports System.IO
Imports System.Xml.Serialization

Namespace ViewModel
    ''' <summary>
    ''' The values kept between starts, stored as XML in Settings.txt.
    ''' </summary>
    Public Class Settings
        ''' <summary>
        ''' Starts at -1, the index a WPF selector uses for no selection, until a saved file
        ''' supplies another value.
        ''' </summary>
        Public Property SelectedPCDVersionIndex As Integer = -1
        Public Property SelectedPCDVersion As String = ""
        Public Property CanEditComment As Boolean

        Public Sub XMLSerialize(path As String)
            ' StreamWriter creates or overwrites the file, and the Using block closes it even when
            ' Serialize throws.
            Using writer As New StreamWriter(path)
                Dim serializer As New XmlSerializer(GetType(Settings))
                serializer.Serialize(writer, Me)
            End Using
        End Sub

        Public Shared Function XmlDeserialize(path As String) As Settings
            ' A missing file makes StreamReader throw, and XML that is not a Settings document
            ' makes Deserialize throw, so callers must handle both.
            Using reader As New StreamReader(path)
                Dim serializer As New XmlSerializer(GetType(Settings))
                Return DirectCast(serializer.Deserialize(reader), Settings)
            End Using
        End Function
    End Class
End Namespace

''' <summary>
''' Serializable records for a text stream and the chapters it carries. Each MediaInfoTextTrack owns
''' a list of MediaInfoTextChapterTrack entries, each pairing a start time with a label.
''' </summary>
<Serializable()>
Public Class MediaInfoTextTrack
#Region "Champs généraux"
    Public stream%
    Public id$
    Public Inform$
    'Data MediaInfo
    Public StreamKind$
    Public StreamKindID%
    Public StreamKindPos%
    Public StreamOrder As List(Of String)
    Public StreamListIndex%
    Public chapter As New List(Of MediaInfoTextChapterTrack)
#End Region
End Class

<Serializable()>
Public Class MediaInfoTextChapterTrack
#Region "Champs généraux"
    Public starttime#
    Public starttime_frame&
    Public libelle$
    ''' <summary>
    ''' The frame defaults to 0 when the caller knows only the seconds.
    ''' </summary>
    Public Sub New(ByVal seconds As Double, ByVal texte As String, Optional ByVal frame As Long = 0)
        libelle = texte
        starttime = seconds
        starttime_frame = frame
    End Sub
#End Region
End Class

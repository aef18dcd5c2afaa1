''' <summary>
''' Serializable record of one audio stream's properties, with the stream indexes MediaInfo reports.
''' Its Extension property derives a file extension from the audio type.
''' </summary>
<Serializable()>
Public Class MediaInfoAudioTrack
#Region "Champs généraux"
    Public stream%
    Public id$
    Public AudioType As MediaInfoAudioType
    Public Language$
    Public LanguageTwoLetter$
    Public LanguageInfo$
    Public Codec$
    Public Format$
    Public Format_Commercial$
    Public Title$
    Public Delay%
    Public bitrate$
    Public bitrate_mode$
    Public SamplingRate$
    Public channels$
    Public info$
    'Data MediaInfo
    Public StreamKind$
    Public StreamKindID%
    Public StreamKindPos%
    Public StreamOrder As List(Of String)
    Public StreamListIndex%
#End Region

    Public ReadOnly Property Extension$
        Get
            ' Both MP3 variants map to .mp3. Any other type yields its enum member name in
            ' lowercase with a leading dot, so renaming a MediaInfoAudioType member changes the
            ' extension.
            Select Case AudioType
                Case MediaInfoAudioType.MP3VBR, MediaInfoAudioType.MP3CBR
                    Return ".mp3"
                Case Else
                    Return "." & AudioType.ToString().ToLowerInvariant()
            End Select
        End Get
    End Property
End Class

' Serializable record of one subtitle stream, combining the properties read for it with selection
' options that use the Windows Forms CheckState. A default instance is an unchecked source track.
Imports System.Windows.Forms
<Serializable()>
Public Class MediaInfoSubtitleTrack
#Region "Champs généraux"
    Public stream%
    Public id$
    Public Codec$
    Public Format$
    ''' <summary>
    ''' The defaults are placeholder language codes until real ones are set, where und is the ISO
    ''' 639 code for undetermined.
    ''' </summary>
    Public LanguageTwoLetter$ = "un"
    Public Language_iso639_3$ = "und"
    Public LanguageInfo$
    Public info$ = ""
    'Data MediaInfo
    Public StreamKind$
    Public StreamKindID%
    Public StreamKindPos%
    Public StreamOrder As List(Of String)
    Public StreamListIndex%
    'Options de sélection
    Public state As CheckState = CheckState.Unchecked
    Public sourcetype As MediaInfoSubtitleType = MediaInfoSubtitleType.source
    Public sourcefile$ = ""
    Public forcer As Boolean = False 'hard sub de la video
    Public defaut As Boolean = False
    Public genlock As Boolean = False 'trackname
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Builds a checked external track, and uses its source path as the info text too.
    ''' </summary>
    Public Sub New(source$)
        state = CheckState.Checked
        sourcetype = MediaInfoSubtitleType.externe
        sourcefile = source
        info = source
    End Sub
#End Region
End Class

' Serializable record of one video stream's properties: codec and format, size, aspect ratios,
' frame rate, frame count and duration, plus the stream indexes MediaInfo reports.
Imports System.Windows.Forms
<Serializable()>
Public Class MediaInfoVideoTrack
#Region "Champs généraux"
    Public stream%
    Public id$
    Public Codec$
    Public format$
    Public dar#
    Public par#
    Public framerate#
    Public framecount&
    Public duration#
    Public width%
    Public height%
    Public info$
    'Data MediaInfo
    Public StreamKind$
    Public StreamKindID%
    Public StreamKindPos%
    Public StreamOrder As List(Of String)
    Public StreamListIndex%
#End Region


End Class

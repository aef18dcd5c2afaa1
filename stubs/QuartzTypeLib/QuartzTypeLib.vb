' Stand-in pour QuartzTypeLib (interop COM de quartz.dll, DirectShow) : FilgraphManager et ses
' interfaces d'automation, réduits aux membres appelés. FilgraphManager est le graphe du stand-in
' DirectShowLib (état, position, durée par ffprobe, aucune fenêtre vidéo : les propriétés gardent
' les valeurs données).
Namespace QuartzTypeLib

    Public Interface IVideoWindow
        Property WindowStyle As Integer
        Property Left As Integer
        Property Top As Integer
        Property Width As Integer
        Property Height As Integer
        Property Owner As Integer
        Property MessageDrain As Integer
        Sub SetWindowPosition(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer)
    End Interface

    Public Interface IBasicVideo2
        ''' <summary>Durée d'une image, en secondes.</summary>
        ReadOnly Property AvgTimePerFrame As Double
        Sub GetPreferredAspectRatio(ByRef plAspectX As Integer, ByRef plAspectY As Integer)
    End Interface

    ''' <summary>
    ''' Empty here, while the DirectShow IBasicAudio carries Volume and Balance.
    ''' </summary>
    Public Interface IBasicAudio
    End Interface

    Public Interface IMediaPosition
        ''' <summary>Position en secondes.</summary>
        Property CurrentPosition As Double
    End Interface

    ''' <summary>
    ''' Empty here, while the DirectShow IMediaEvent offers GetEvent and WaitForCompletion.
    ''' </summary>
    Public Interface IMediaEvent
    End Interface

    Public Class FilgraphManager
        Inherits DirectShowLib.FilterGraph
        Implements IVideoWindow, IBasicVideo2, IBasicAudio, IMediaPosition, IMediaEvent

        Public Overloads Sub RenderFile(ByVal strFilename As String)
            MyBase.RenderFile(strFilename, Nothing)
        End Sub

        Private Property vwStyle As Integer Implements IVideoWindow.WindowStyle
        ''' <summary>
        ''' Owner only keeps the number it is given here; in DirectShow, setting it makes the video
        ''' window a child of that window handle.
        ''' </summary>
        Private Property vwOwner As Integer Implements IVideoWindow.Owner
        Private Property vwDrain As Integer Implements IVideoWindow.MessageDrain

        Private Property vwLeft As Integer Implements IVideoWindow.Left
            Get
                Return X
            End Get
            Set(ByVal v As Integer)
                X = v
            End Set
        End Property

        Private Property vwTop As Integer Implements IVideoWindow.Top
            Get
                Return Y
            End Get
            Set(ByVal v As Integer)
                Y = v
            End Set
        End Property

        Private Property vwWidth As Integer Implements IVideoWindow.Width
            Get
                Return W
            End Get
            Set(ByVal v As Integer)
                W = v
            End Set
        End Property

        Private Property vwHeight As Integer Implements IVideoWindow.Height
            Get
                Return H
            End Get
            Set(ByVal v As Integer)
                H = v
            End Set
        End Property

        Private Sub vwPosition(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer) Implements IVideoWindow.SetWindowPosition
            X = Left : Y = Top : W = Width : H = Height
        End Sub

        Private ReadOnly Property bvAvgTimePerFrame As Double Implements IBasicVideo2.AvgTimePerFrame
            Get
                Return DureeImage()
            End Get
        End Property

        Private Sub bvAspect(ByRef plAspectX As Integer, ByRef plAspectY As Integer) Implements IBasicVideo2.GetPreferredAspectRatio
            DirectShowLib.DsError.ThrowExceptionForHR(GetPreferredAspectRatio(plAspectX, plAspectY))
        End Sub

        Private Property mpPosition As Double Implements IMediaPosition.CurrentPosition
            Get
                Return Position()
            End Get
            Set(ByVal v As Double)
                put_CurrentPosition(v)
            End Set
        End Property
    End Class

End Namespace

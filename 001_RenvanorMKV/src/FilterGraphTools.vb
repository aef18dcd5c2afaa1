Imports DirectShowLib
Imports Microsoft.Win32

''' <summary>
''' Outils de construction et de trace des graphes DirectShow, utilisés par DShow et framegrabber.
''' Une classe COM est "installée" quand DirectShowLib la fournit.
''' </summary>
Public Module FilterGraphTools

    ''' <summary>La classe de DirectShowLib qui porte ce CLSID, ou Nothing.</summary>
    Private Function Classe(ByVal clsid As Guid) As Type
        Return Array.Find(GetType(FilterGraph).Assembly.GetTypes(), Function(t) t.IsClass AndAlso Not t.IsAbstract AndAlso t.GUID = clsid)
    End Function

    Public Function IsThisComObjectInstalled(ByVal clsid As Guid) As Boolean
        Return Classe(clsid) IsNot Nothing
    End Function

    Public Function IsVMR9Present() As Boolean
        Return IsThisComObjectInstalled(GetType(VideoMixingRenderer9).GUID)
    End Function

    Public Function IsVMR7Present() As Boolean
        Return IsThisComObjectInstalled(GetType(VideoMixingRenderer).GUID)
    End Function

    ''' <summary>Crée le filtre de ce CLSID et l'ajoute au graphe sous le nom donné.</summary>
    Public Function AddFilterFromClsid(ByVal graph As IFilterGraph, ByVal clsid As Guid, ByVal name As String) As IBaseFilter
        Dim filter As IBaseFilter = CType(Activator.CreateInstance(Classe(clsid)), IBaseFilter)
        DsError.ThrowExceptionForHR(graph.AddFilter(filter, name))
        Return filter
    End Function

    ''' <summary>
    ''' Ajoute au graphe, sous ce nom, le filtre de la catégorie qui porte ce nom ; Nothing s'il n'y
    ''' en a pas.
    ''' </summary>
    Public Function AddFilterByName(ByVal graph As IFilterGraph, ByVal deviceCat As Guid, ByVal friendlyName As String) As IBaseFilter
        Dim filter As IBaseFilter = filtre(deviceCat, friendlyName)
        If filter IsNot Nothing Then DsError.ThrowExceptionForHR(graph.AddFilter(filter, friendlyName))
        Return filter
    End Function

    ''' <summary>Filtre DirectShow de la catégorie portant ce nom, Nothing s'il n'y est pas.</summary>
    Public Function filtre(ByVal categorie As Guid, ByVal nom As String) As IBaseFilter
        For Each d As DsDevice In DsDevice.GetDevicesOfCat(categorie)
            If d.Name = nom Then
                Dim o As Object = Nothing
                d.Mon.BindToObject(Nothing, Nothing, GetType(IBaseFilter).GUID, o)
                Return CType(o, IBaseFilter)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>Relie la broche sourcePinName de upFilter à la broche destPinName de downFilter.</summary>
    Public Sub ConnectFilters(ByVal graph As IGraphBuilder, ByVal upFilter As IBaseFilter, ByVal sourcePinName As String, ByVal downFilter As IBaseFilter, ByVal destPinName As String, ByVal useIntelligentConnect As Boolean)
        DsError.ThrowExceptionForHR(graph.Connect(FindPin(upFilter, PinDirection.Output, sourcePinName), FindPin(downFilter, PinDirection.Input, destPinName)))
    End Sub

    Private Function FindPin(ByVal filter As IBaseFilter, ByVal dir As PinDirection, ByVal name As String) As IPin
        Return ListPin_list(filter, dir).Find(Function(p) GetPinName(p) = name)
    End Function

    ''' <summary>
    ''' Décrit le graphe dans le journal. Aucun fichier n'est écrit : le nom reçu est celui de la
    ''' vidéo source.
    ''' </summary>
    Public Sub SaveGraphFile(ByVal graph As IFilterGraph, ByVal fileName As String)
        wtrace(String.Format("Graphe de {0} :", fileName))
        listfilter(graph)
    End Sub

    ''' <summary>Trace le nom de chaque filtre du graphe.</summary>
    Public Sub listfilter(ByVal graph As IFilterGraph)
        Dim e As IEnumFilters = Nothing
        Dim f(0) As IBaseFilter
        Dim fi As FilterInfo
        If graph Is Nothing OrElse graph.EnumFilters(e) <> 0 Then Exit Sub
        While e.Next(1, f, IntPtr.Zero) = 0
            f(0).QueryFilterInfo(fi)
            wtrace(String.Format("Filtre : {0}", fi.achName))
        End While
    End Sub

    ''' <summary>Trace les broches du filtre.</summary>
    Public Sub ListPin(ByVal filter As IBaseFilter)
        For Each dir As PinDirection In New PinDirection() {PinDirection.Input, PinDirection.Output}
            For Each p As IPin In ListPin_list(filter, dir)
                wtrace(String.Format("Broche {0} : {1}", dir, GetPinName(p)))
            Next
        Next
    End Sub

    ''' <summary>Les broches du filtre dans ce sens (liste vide sans filtre).</summary>
    Public Function ListPin_list(ByVal filter As IBaseFilter, ByVal dir As PinDirection) As List(Of IPin)
        Dim pins As New List(Of IPin)
        Dim p As IPin = DsFindPin.ByDirection(filter, dir, 0)
        While p IsNot Nothing
            pins.Add(p)
            p = DsFindPin.ByDirection(filter, dir, pins.Count)
        End While
        Return pins
    End Function

    Public Function GetPinName(ByVal pin As IPin) As String
        Dim pi As PinInfo
        pin.QueryPinInfo(pi)
        Return pi.name
    End Function

    ''' <summary>
    ''' Nom du filtre que le système inscrit pour lire un des types de la broche pinName :
    ''' HKCR\Media Type\{majeur}\{sous-type}, valeur "Source Filter" (un CLSID), dont le nom est la
    ''' valeur par défaut de HKCR\CLSID\{ce CLSID}. "" sans broche, type ni filtre inscrit (sous Mono,
    ''' le registre émulé est vide).
    ''' </summary>
    Public Function FindFilter_media(ByVal filter As IBaseFilter, ByVal pinName As String) As String
        Dim pin As IPin = If(FindPin(filter, PinDirection.Output, pinName), FindPin(filter, PinDirection.Input, pinName))
        Dim e As IEnumMediaTypes = Nothing
        Dim mt(0) As AMMediaType
        Dim nom As String = ""
        If pin Is Nothing OrElse pin.EnumMediaTypes(e) <> 0 Then Return ""
        While nom = "" AndAlso e.Next(1, mt, IntPtr.Zero) = 0
            Using k As RegistryKey = Registry.ClassesRoot.OpenSubKey("Media Type\" & mt(0).majorType.ToString("B") & "\" & mt(0).subType.ToString("B"))
                Dim clsid As String = If(k Is Nothing, "", TryCast(k.GetValue("Source Filter"), String))
                If clsid <> "" Then
                    Using c As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\" & clsid)
                        If c IsNot Nothing Then nom = If(TryCast(c.GetValue(""), String), "")
                    End Using
                End If
            End Using
            DsUtils.FreeAMMediaType(mt(0))
        End While
        Return nom
    End Function

End Module

Option Strict On
Option Explicit On

Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property

        ''' <summary>Sous Mono, une valeur jamais affectée s'enregistre vide : toutes sont réaffectées avant l'enregistrement.</summary>
        Public Overrides Sub Save()
            For Each p As Global.System.Configuration.SettingsProperty In Properties
                Me(p.Name) = Me(p.Name)
            Next
            MyBase.Save()
        End Sub
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property User() As String
            Get
                Return CType(Me("User"),String)
            End Get
            Set
                Me("User") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Serial() As String
            Get
                Return CType(Me("Serial"),String)
            End Get
            Set
                Me("Serial") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property processor_thread() As Integer
            Get
                Return CType(Me("processor_thread"),Integer)
            End Get
            Set
                Me("processor_thread") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TempDir() As String
            Get
                Return CType(Me("TempDir"),String)
            End Get
            Set
                Me("TempDir") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property TempDirMode() As Integer
            Get
                Return CType(Me("TempDirMode"),Integer)
            End Get
            Set
                Me("TempDirMode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("16")>  _
        Public Property Modulo() As Integer
            Get
                Return CType(Me("Modulo"),Integer)
            End Get
            Set
                Me("Modulo") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property UseAVS() As Boolean
            Get
                Return CType(Me("UseAVS"),Boolean)
            End Get
            Set
                Me("UseAVS") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("pcm_s16le")>  _
        Public Property demux_ff_audio() As String
            Get
                Return CType(Me("demux_ff_audio"),String)
            End Get
            Set
                Me("demux_ff_audio") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Syncframe() As Integer
            Get
                Return CType(Me("Syncframe"),Integer)
            End Get
            Set
                Me("Syncframe") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property opt_outmode() As Integer
            Get
                Return CType(Me("opt_outmode"),Integer)
            End Get
            Set
                Me("opt_outmode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property mHD_compatible() As Boolean
            Get
                Return CType(Me("mHD_compatible"),Boolean)
            End Get
            Set
                Me("mHD_compatible") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ModeAVS() As Integer
            Get
                Return CType(Me("ModeAVS"),Integer)
            End Get
            Set
                Me("ModeAVS") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property audio_CB() As Integer
            Get
                Return CType(Me("audio_CB"),Integer)
            End Get
            Set
                Me("audio_CB") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Video_CB() As Integer
            Get
                Return CType(Me("Video_CB"),Integer)
            End Get
            Set
                Me("Video_CB") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Premux() As Boolean
            Get
                Return CType(Me("Premux"),Boolean)
            End Get
            Set
                Me("Premux") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property premux_mode() As Integer
            Get
                Return CType(Me("premux_mode"),Integer)
            End Get
            Set
                Me("premux_mode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property premux_vcodec() As String
            Get
                Return CType(Me("premux_vcodec"),String)
            End Get
            Set
                Me("premux_vcodec") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property premux_vsync() As String
            Get
                Return CType(Me("premux_vsync"),String)
            End Get
            Set
                Me("premux_vsync") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property premux_acodec() As String
            Get
                Return CType(Me("premux_acodec"),String)
            End Get
            Set
                Me("premux_acodec") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property premux_async() As Integer
            Get
                Return CType(Me("premux_async"),Integer)
            End Get
            Set
                Me("premux_async") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("250")>  _
        Public Property IntroFrame() As Integer
            Get
                Return CType(Me("IntroFrame"),Integer)
            End Get
            Set
                Me("IntroFrame") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("und")>  _
        Public Property Chapter_Language() As String
            Get
                Return CType(Me("Chapter_Language"),String)
            End Get
            Set
                Me("Chapter_Language") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Chapter_Country() As String
            Get
                Return CType(Me("Chapter_Country"),String)
            End Get
            Set
                Me("Chapter_Country") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5")>  _
        Public Property Chapter_Pas() As Integer
            Get
                Return CType(Me("Chapter_Pas"),Integer)
            End Get
            Set
                Me("Chapter_Pas") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property OpenFileDialog_Filter() As Integer
            Get
                Return CType(Me("OpenFileDialog_Filter"),Integer)
            End Get
            Set
                Me("OpenFileDialog_Filter") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property DebitMode() As Integer
            Get
                Return CType(Me("DebitMode"),Integer)
            End Get
            Set
                Me("DebitMode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1500")>  _
        Public Property DebitBitrate() As Integer
            Get
                Return CType(Me("DebitBitrate"),Integer)
            End Get
            Set
                Me("DebitBitrate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property TauxBitrate() As Integer
            Get
                Return CType(Me("TauxBitrate"),Integer)
            End Get
            Set
                Me("TauxBitrate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Tune() As Integer
            Get
                Return CType(Me("Tune"),Integer)
            End Get
            Set
                Me("Tune") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Preset() As Integer
            Get
                Return CType(Me("Preset"),Integer)
            End Get
            Set
                Me("Preset") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Preset_TB() As Integer
            Get
                Return CType(Me("Preset_TB"),Integer)
            End Get
            Set
                Me("Preset_TB") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Profile() As Integer
            Get
                Return CType(Me("Profile"),Integer)
            End Get
            Set
                Me("Profile") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Dimension() As Integer
            Get
                Return CType(Me("Dimension"),Integer)
            End Get
            Set
                Me("Dimension") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CodecAudio() As Integer
            Get
                Return CType(Me("CodecAudio"),Integer)
            End Get
            Set
                Me("CodecAudio") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Frequence() As Integer
            Get
                Return CType(Me("Frequence"),Integer)
            End Get
            Set
                Me("Frequence") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property DebitAudio() As Integer
            Get
                Return CType(Me("DebitAudio"),Integer)
            End Get
            Set
                Me("DebitAudio") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ChanelAudio() As Integer
            Get
                Return CType(Me("ChanelAudio"),Integer)
            End Get
            Set
                Me("ChanelAudio") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Audio_Langage_1() As Integer
            Get
                Return CType(Me("Audio_Langage_1"),Integer)
            End Get
            Set
                Me("Audio_Langage_1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property debitmode_Audio() As Integer
            Get
                Return CType(Me("debitmode_Audio"),Integer)
            End Get
            Set
                Me("debitmode_Audio") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property debit_audio_constant() As Integer
            Get
                Return CType(Me("debit_audio_constant"),Integer)
            End Get
            Set
                Me("debit_audio_constant") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property CodecAudio2() As Integer
            Get
                Return CType(Me("CodecAudio2"),Integer)
            End Get
            Set
                Me("CodecAudio2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Frequence2() As Integer
            Get
                Return CType(Me("Frequence2"),Integer)
            End Get
            Set
                Me("Frequence2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property DebitAudio2() As Integer
            Get
                Return CType(Me("DebitAudio2"),Integer)
            End Get
            Set
                Me("DebitAudio2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ChanelAudio2() As Integer
            Get
                Return CType(Me("ChanelAudio2"),Integer)
            End Get
            Set
                Me("ChanelAudio2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Audio_Langage_2() As Integer
            Get
                Return CType(Me("Audio_Langage_2"),Integer)
            End Get
            Set
                Me("Audio_Langage_2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property debitmode_Audio2() As Integer
            Get
                Return CType(Me("debitmode_Audio2"),Integer)
            End Get
            Set
                Me("debitmode_Audio2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property debit_audio_constant2() As Integer
            Get
                Return CType(Me("debit_audio_constant2"),Integer)
            End Get
            Set
                Me("debit_audio_constant2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property AutoCrop() As Boolean
            Get
                Return CType(Me("AutoCrop"),Boolean)
            End Get
            Set
                Me("AutoCrop") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property DestFolder() As Integer
            Get
                Return CType(Me("DestFolder"),Integer)
            End Get
            Set
                Me("DestFolder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property DestFolder_Path() As String
            Get
                Return CType(Me("DestFolder_Path"),String)
            End Get
            Set
                Me("DestFolder_Path") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property DeleteFolder() As Boolean
            Get
                Return CType(Me("DeleteFolder"),Boolean)
            End Get
            Set
                Me("DeleteFolder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Expert_mode() As Boolean
            Get
                Return CType(Me("Expert_mode"),Boolean)
            End Get
            Set
                Me("Expert_mode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property opt_format_chap_mp4() As Integer
            Get
                Return CType(Me("opt_format_chap_mp4"),Integer)
            End Get
            Set
                Me("opt_format_chap_mp4") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property opt_level() As Integer
            Get
                Return CType(Me("opt_level"),Integer)
            End Get
            Set
                Me("opt_level") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property opt_ref() As Integer
            Get
                Return CType(Me("opt_ref"),Integer)
            End Get
            Set
                Me("opt_ref") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property opt_bframes() As Integer
            Get
                Return CType(Me("opt_bframes"),Integer)
            End Get
            Set
                Me("opt_bframes") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property opt_cabac() As Boolean
            Get
                Return CType(Me("opt_cabac"),Boolean)
            End Get
            Set
                Me("opt_cabac") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property opt_8x8dct() As Boolean
            Get
                Return CType(Me("opt_8x8dct"),Boolean)
            End Get
            Set
                Me("opt_8x8dct") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property opt_weightp() As Integer
            Get
                Return CType(Me("opt_weightp"),Integer)
            End Get
            Set
                Me("opt_weightp") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property opt_b_pyramid() As Integer
            Get
                Return CType(Me("opt_b_pyramid"),Integer)
            End Get
            Set
                Me("opt_b_pyramid") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property opt_open_gop() As Integer
            Get
                Return CType(Me("opt_open_gop"),Integer)
            End Get
            Set
                Me("opt_open_gop") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property opt_b_adapt() As Integer
            Get
                Return CType(Me("opt_b_adapt"),Integer)
            End Get
            Set
                Me("opt_b_adapt") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property opt_direct() As Integer
            Get
                Return CType(Me("opt_direct"),Integer)
            End Get
            Set
                Me("opt_direct") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property opt_me() As Integer
            Get
                Return CType(Me("opt_me"),Integer)
            End Get
            Set
                Me("opt_me") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("7")>  _
        Public Property opt_subme() As Integer
            Get
                Return CType(Me("opt_subme"),Integer)
            End Get
            Set
                Me("opt_subme") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("16")>  _
        Public Property opt_merange() As Decimal
            Get
                Return CType(Me("opt_merange"),Decimal)
            End Get
            Set
                Me("opt_merange") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property opt_analyse() As Integer
            Get
                Return CType(Me("opt_analyse"),Integer)
            End Get
            Set
                Me("opt_analyse") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property opt_trellis() As Integer
            Get
                Return CType(Me("opt_trellis"),Integer)
            End Get
            Set
                Me("opt_trellis") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property opt_no_mixed_ref() As Boolean
            Get
                Return CType(Me("opt_no_mixed_ref"),Boolean)
            End Get
            Set
                Me("opt_no_mixed_ref") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property opt_no_fast_pskip() As Boolean
            Get
                Return CType(Me("opt_no_fast_pskip"),Boolean)
            End Get
            Set
                Me("opt_no_fast_pskip") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property opt_no_weightb() As Boolean
            Get
                Return CType(Me("opt_no_weightb"),Boolean)
            End Get
            Set
                Me("opt_no_weightb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property opt_no_mbtree() As Boolean
            Get
                Return CType(Me("opt_no_mbtree"),Boolean)
            End Get
            Set
                Me("opt_no_mbtree") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property opt_aq_strength() As Integer
            Get
                Return CType(Me("opt_aq_strength"),Integer)
            End Get
            Set
                Me("opt_aq_strength") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property opt_psy_rd() As Integer
            Get
                Return CType(Me("opt_psy_rd"),Integer)
            End Get
            Set
                Me("opt_psy_rd") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property opt_psy_rd_trellis() As Integer
            Get
                Return CType(Me("opt_psy_rd_trellis"),Integer)
            End Get
            Set
                Me("opt_psy_rd_trellis") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property opt_no_dct_decimate() As Boolean
            Get
                Return CType(Me("opt_no_dct_decimate"),Boolean)
            End Get
            Set
                Me("opt_no_dct_decimate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("6")>  _
        Public Property opt_deblock_1() As Integer
            Get
                Return CType(Me("opt_deblock_1"),Integer)
            End Get
            Set
                Me("opt_deblock_1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("6")>  _
        Public Property opt_deblock_2() As Integer
            Get
                Return CType(Me("opt_deblock_2"),Integer)
            End Get
            Set
                Me("opt_deblock_2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("40")>  _
        Public Property opt_rc_lookahead() As Decimal
            Get
                Return CType(Me("opt_rc_lookahead"),Decimal)
            End Get
            Set
                Me("opt_rc_lookahead") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property opt_extra_options() As String
            Get
                Return CType(Me("opt_extra_options"),String)
            End Get
            Set
                Me("opt_extra_options") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property opt_pix_fmts() As Integer
            Get
                Return CType(Me("opt_pix_fmts"),Integer)
            End Get
            Set
                Me("opt_pix_fmts") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property opt_fps() As Integer
            Get
                Return CType(Me("opt_fps"),Integer)
            End Get
            Set
                Me("opt_fps") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property opt_options() As String
            Get
                Return CType(Me("opt_options"),String)
            End Get
            Set
                Me("opt_options") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://downloads.example/Files/videotool.version.html")>  _
        Public Property Update_Uri() As String
            Get
                Return CType(Me("Update_Uri"),String)
            End Get
            Set
                Me("Update_Uri") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://downloads.example/Files/videotool.exe")>  _
        Public Property Update_Downuri() As String
            Get
                Return CType(Me("Update_Downuri"),String)
            End Get
            Set
                Me("Update_Downuri") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.Renvanor.MKV.My.MySettings
            Get
                Return Global.Renvanor.MKV.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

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
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Plugin() As String
            Get
                Return CType(Me("Plugin"),String)
            End Get
            Set
                Me("Plugin") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property typefichier() As Integer
            Get
                Return CType(Me("typefichier"),Integer)
            End Get
            Set
                Me("typefichier") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property categorie() As Integer
            Get
                Return CType(Me("categorie"),Integer)
            End Get
            Set
                Me("categorie") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property codec_video() As Integer
            Get
                Return CType(Me("codec_video"),Integer)
            End Get
            Set
                Me("codec_video") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property resolution() As Integer
            Get
                Return CType(Me("resolution"),Integer)
            End Get
            Set
                Me("resolution") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property bitrate_video() As Integer
            Get
                Return CType(Me("bitrate_video"),Integer)
            End Get
            Set
                Me("bitrate_video") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property framerate() As Integer
            Get
                Return CType(Me("framerate"),Integer)
            End Get
            Set
                Me("framerate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property aspect_ratio() As Integer
            Get
                Return CType(Me("aspect_ratio"),Integer)
            End Get
            Set
                Me("aspect_ratio") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property codec_audio() As Integer
            Get
                Return CType(Me("codec_audio"),Integer)
            End Get
            Set
                Me("codec_audio") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property bitrate_audio() As Integer
            Get
                Return CType(Me("bitrate_audio"),Integer)
            End Get
            Set
                Me("bitrate_audio") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property sample_rate() As Integer
            Get
                Return CType(Me("sample_rate"),Integer)
            End Get
            Set
                Me("sample_rate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property extension() As Integer
            Get
                Return CType(Me("extension"),Integer)
            End Get
            Set
                Me("extension") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("%S")>  _
        Public Property mask_file() As String
            Get
                Return CType(Me("mask_file"),String)
            End Get
            Set
                Me("mask_file") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ResizeMethod() As Integer
            Get
                Return CType(Me("ResizeMethod"),Integer)
            End Get
            Set
                Me("ResizeMethod") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property pathdest() As String
            Get
                Return CType(Me("pathdest"),String)
            End Get
            Set
                Me("pathdest") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Video Mixing Renderer 9")>  _
        Public Property Pref_VideoRenderer() As String
            Get
                Return CType(Me("Pref_VideoRenderer"),String)
            End Get
            Set
                Me("Pref_VideoRenderer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("AC3Filter")>  _
        Public Property Pref_AudioDecoder() As String
            Get
                Return CType(Me("Pref_AudioDecoder"),String)
            End Get
            Set
                Me("Pref_AudioDecoder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Automatique")>  _
        Public Property Pref_PreviewMode() As String
            Get
                Return CType(Me("Pref_PreviewMode"),String)
            End Get
            Set
                Me("Pref_PreviewMode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Demo")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("%Y/%M/%J")>  _
        Public Property Mask_Colonne() As String
            Get
                Return CType(Me("Mask_Colonne"),String)
            End Get
            Set
                Me("Mask_Colonne") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Format_DVD() As Integer
            Get
                Return CType(Me("Format_DVD"),Integer)
            End Get
            Set
                Me("Format_DVD") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property AR_DVD() As Integer
            Get
                Return CType(Me("AR_DVD"),Integer)
            End Get
            Set
                Me("AR_DVD") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Bitrate_Video_DVD() As Integer
            Get
                Return CType(Me("Bitrate_Video_DVD"),Integer)
            End Get
            Set
                Me("Bitrate_Video_DVD") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Codec_Audio_DVD() As Integer
            Get
                Return CType(Me("Codec_Audio_DVD"),Integer)
            End Get
            Set
                Me("Codec_Audio_DVD") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Bitrate_Audio_DVD() As Integer
            Get
                Return CType(Me("Bitrate_Audio_DVD"),Integer)
            End Get
            Set
                Me("Bitrate_Audio_DVD") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Make_Iso_DVD() As Boolean
            Get
                Return CType(Me("Make_Iso_DVD"),Boolean)
            End Get
            Set
                Me("Make_Iso_DVD") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("renvanor.net")>  _
        Public Property ISO_Name_DVD() As String
            Get
                Return CType(Me("ISO_Name_DVD"),String)
            End Get
            Set
                Me("ISO_Name_DVD") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Chapitrage_DVD() As Integer
            Get
                Return CType(Me("Chapitrage_DVD"),Integer)
            End Get
            Set
                Me("Chapitrage_DVD") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property Migrate_Date() As Boolean
            Get
                Return CType(Me("Migrate_Date"),Boolean)
            End Get
            Set
                Me("Migrate_Date") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ffdshow Video Decoder")>  _
        Public Property Pref_VideoDecoder() As String
            Get
                Return CType(Me("Pref_VideoDecoder"),String)
            End Get
            Set
                Me("Pref_VideoDecoder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("MPEG-2 Splitter")>  _
        Public Property Pref_Splitter() As String
            Get
                Return CType(Me("Pref_Splitter"),String)
            End Get
            Set
                Me("Pref_Splitter") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Mask_Dir() As String
            Get
                Return CType(Me("Mask_Dir"),String)
            End Get
            Set
                Me("Mask_Dir") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("fr-FR")>  _
        Public Property Language() As String
            Get
                Return CType(Me("Language"),String)
            End Get
            Set
                Me("Language") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property NbrThreads() As Integer
            Get
                Return CType(Me("NbrThreads"),Integer)
            End Get
            Set
                Me("NbrThreads") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property MsgRemplace() As Boolean
            Get
                Return CType(Me("MsgRemplace"),Boolean)
            End Get
            Set
                Me("MsgRemplace") = value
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
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property Dvd_Subtitle() As Boolean
            Get
                Return CType(Me("Dvd_Subtitle"),Boolean)
            End Get
            Set
                Me("Dvd_Subtitle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{filename}")>  _
        Public Property Dvd_Subtitle_Mask() As String
            Get
                Return CType(Me("Dvd_Subtitle_Mask"),String)
            End Get
            Set
                Me("Dvd_Subtitle_Mask") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("arial.ttf")>  _
        Public Property Font_Subtitle() As String
            Get
                Return CType(Me("Font_Subtitle"),String)
            End Get
            Set
                Me("Font_Subtitle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property VPOS_Subtitle() As Integer
            Get
                Return CType(Me("VPOS_Subtitle"),Integer)
            End Get
            Set
                Me("VPOS_Subtitle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property HPOS_Subtitle() As Integer
            Get
                Return CType(Me("HPOS_Subtitle"),Integer)
            End Get
            Set
                Me("HPOS_Subtitle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("24")>  _
        Public Property FontSize_Subtitle() As Integer
            Get
                Return CType(Me("FontSize_Subtitle"),Integer)
            End Get
            Set
                Me("FontSize_Subtitle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2000")>  _
        Public Property DVDAUTHOR_MPLEX_BUFFER_SD() As Integer
            Get
                Return CType(Me("DVDAUTHOR_MPLEX_BUFFER_SD"),Integer)
            End Get
            Set
                Me("DVDAUTHOR_MPLEX_BUFFER_SD") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property DVDAUTHOR_MPLEX_TYPE() As Integer
            Get
                Return CType(Me("DVDAUTHOR_MPLEX_TYPE"),Integer)
            End Get
            Set
                Me("DVDAUTHOR_MPLEX_TYPE") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property DelayCheck() As Boolean
            Get
                Return CType(Me("DelayCheck"),Boolean)
            End Get
            Set
                Me("DelayCheck") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property DS_Video_Codec() As Integer
            Get
                Return CType(Me("DS_Video_Codec"),Integer)
            End Get
            Set
                Me("DS_Video_Codec") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property DS_Audio_Codec() As Integer
            Get
                Return CType(Me("DS_Audio_Codec"),Integer)
            End Get
            Set
                Me("DS_Audio_Codec") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property DS_nSamplesPerSec() As Integer
            Get
                Return CType(Me("DS_nSamplesPerSec"),Integer)
            End Get
            Set
                Me("DS_nSamplesPerSec") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property Default_Extension_Import_Files() As String
            Get
                Return CType(Me("Default_Extension_Import_Files"),String)
            End Get
            Set
                Me("Default_Extension_Import_Files") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property DS_Dimension() As Integer
            Get
                Return CType(Me("DS_Dimension"),Integer)
            End Get
            Set
                Me("DS_Dimension") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("720")>  _
        Public Property DS_Dimension_W() As Integer
            Get
                Return CType(Me("DS_Dimension_W"),Integer)
            End Get
            Set
                Me("DS_Dimension_W") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("576")>  _
        Public Property DS_Dimension_H() As Integer
            Get
                Return CType(Me("DS_Dimension_H"),Integer)
            End Get
            Set
                Me("DS_Dimension_H") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4")>  _
        Public Property Multiple_MOD() As String
            Get
                Return CType(Me("Multiple_MOD"),String)
            End Get
            Set
                Me("Multiple_MOD") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property AutoCropAVS() As Boolean
            Get
                Return CType(Me("AutoCropAVS"),Boolean)
            End Get
            Set
                Me("AutoCropAVS") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property FFMPEG_USEAVS() As String
            Get
                Return CType(Me("FFMPEG_USEAVS"),String)
            End Get
            Set
                Me("FFMPEG_USEAVS") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("8500")>  _
        Public Property QuEnc_VideoBitrate() As Long
            Get
                Return CType(Me("QuEnc_VideoBitrate"),Long)
            End Get
            Set
                Me("QuEnc_VideoBitrate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("MPEG-2")>  _
        Public Property QuEnc_VideoCodec() As String
            Get
                Return CType(Me("QuEnc_VideoCodec"),String)
            End Get
            Set
                Me("QuEnc_VideoCodec") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DVD 16/9")>  _
        Public Property QuEnc_Dimension() As String
            Get
                Return CType(Me("QuEnc_Dimension"),String)
            End Get
            Set
                Me("QuEnc_Dimension") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("AC3")>  _
        Public Property QuEnc_AudioCodec() As String
            Get
                Return CType(Me("QuEnc_AudioCodec"),String)
            End Get
            Set
                Me("QuEnc_AudioCodec") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("256")>  _
        Public Property QuEnc_AudioBitrate() As String
            Get
                Return CType(Me("QuEnc_AudioBitrate"),String)
            End Get
            Set
                Me("QuEnc_AudioBitrate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property QuEnc_DeInterlace() As Boolean
            Get
                Return CType(Me("QuEnc_DeInterlace"),Boolean)
            End Get
            Set
                Me("QuEnc_DeInterlace") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property QuEnc_DC() As String
            Get
                Return CType(Me("QuEnc_DC"),String)
            End Get
            Set
                Me("QuEnc_DC") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property QuEnc_VBR() As Boolean
            Get
                Return CType(Me("QuEnc_VBR"),Boolean)
            End Get
            Set
                Me("QuEnc_VBR") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("8500")>  _
        Public Property QuEnc_MaxBitrate() As String
            Get
                Return CType(Me("QuEnc_MaxBitrate"),String)
            End Get
            Set
                Me("QuEnc_MaxBitrate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("false")>  _
        Public Property QuEnc_CheckDetect() As String
            Get
                Return CType(Me("QuEnc_CheckDetect"),String)
            End Get
            Set
                Me("QuEnc_CheckDetect") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("XVID")>  _
        Public Property VFW_FourCC() As String
            Get
                Return CType(Me("VFW_FourCC"),String)
            End Get
            Set
                Me("VFW_FourCC") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property VFW_Dimension() As Integer
            Get
                Return CType(Me("VFW_Dimension"),Integer)
            End Get
            Set
                Me("VFW_Dimension") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("720")>  _
        Public Property VFW_Dimension_W() As Integer
            Get
                Return CType(Me("VFW_Dimension_W"),Integer)
            End Get
            Set
                Me("VFW_Dimension_W") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("576")>  _
        Public Property VFW_Dimension_H() As Integer
            Get
                Return CType(Me("VFW_Dimension_H"),Integer)
            End Get
            Set
                Me("VFW_Dimension_H") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property VFW_AudioCodec() As Integer
            Get
                Return CType(Me("VFW_AudioCodec"),Integer)
            End Get
            Set
                Me("VFW_AudioCodec") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("6")>  _
        Public Property VFW_AudioBitrate() As Integer
            Get
                Return CType(Me("VFW_AudioBitrate"),Integer)
            End Get
            Set
                Me("VFW_AudioBitrate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property VFW_Audioframerate() As Integer
            Get
                Return CType(Me("VFW_Audioframerate"),Integer)
            End Get
            Set
                Me("VFW_Audioframerate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property VirtualDubMod() As String
            Get
                Return CType(Me("VirtualDubMod"),String)
            End Get
            Set
                Me("VirtualDubMod") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("700")>  _
        Public Property VFW_VBitrate() As String
            Get
                Return CType(Me("VFW_VBitrate"),String)
            End Get
            Set
                Me("VFW_VBitrate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("arial.ttf")>  _
        Public Property AVS_Font_Subtitle() As String
            Get
                Return CType(Me("AVS_Font_Subtitle"),String)
            End Get
            Set
                Me("AVS_Font_Subtitle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property AVS_Use_Subtitle() As Boolean
            Get
                Return CType(Me("AVS_Use_Subtitle"),Boolean)
            End Get
            Set
                Me("AVS_Use_Subtitle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{filename}")>  _
        Public Property AVS_Mask_Subtitle() As String
            Get
                Return CType(Me("AVS_Mask_Subtitle"),String)
            End Get
            Set
                Me("AVS_Mask_Subtitle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("7")>  _
        Public Property AVS_position_Subtitle() As String
            Get
                Return CType(Me("AVS_position_Subtitle"),String)
            End Get
            Set
                Me("AVS_position_Subtitle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("12")>  _
        Public Property AVS_Size_Subtitle() As String
            Get
                Return CType(Me("AVS_Size_Subtitle"),String)
            End Get
            Set
                Me("AVS_Size_Subtitle") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property AVS_NoiseMethod() As String
            Get
                Return CType(Me("AVS_NoiseMethod"),String)
            End Get
            Set
                Me("AVS_NoiseMethod") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property AVS_ResizeMethod() As String
            Get
                Return CType(Me("AVS_ResizeMethod"),String)
            End Get
            Set
                Me("AVS_ResizeMethod") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("YV12")>  _
        Public Property AVS_ColorSpace() As String
            Get
                Return CType(Me("AVS_ColorSpace"),String)
            End Get
            Set
                Me("AVS_ColorSpace") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property PREVIEW_AVS() As Boolean
            Get
                Return CType(Me("PREVIEW_AVS"),Boolean)
            End Get
            Set
                Me("PREVIEW_AVS") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property NOPROGRESS() As Boolean
            Get
                Return CType(Me("NOPROGRESS"),Boolean)
            End Get
            Set
                Me("NOPROGRESS") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property OtherParam() As String
            Get
                Return CType(Me("OtherParam"),String)
            End Get
            Set
                Me("OtherParam") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("128")>  _
        Public Property Vignette_hauteur() As String
            Get
                Return CType(Me("Vignette_hauteur"),String)
            End Get
            Set
                Me("Vignette_hauteur") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5")>  _
        Public Property Vignette_nbr() As String
            Get
                Return CType(Me("Vignette_nbr"),String)
            End Get
            Set
                Me("Vignette_nbr") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property smpte() As Boolean
            Get
                Return CType(Me("smpte"),Boolean)
            End Get
            Set
                Me("smpte") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Date_Source() As Integer
            Get
                Return CType(Me("Date_Source"),Integer)
            End Get
            Set
                Me("Date_Source") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property PathAsSource() As Boolean
            Get
                Return CType(Me("PathAsSource"),Boolean)
            End Get
            Set
                Me("PathAsSource") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property getAVSDuration() As Boolean
            Get
                Return CType(Me("getAVSDuration"),Boolean)
            End Get
            Set
                Me("getAVSDuration") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property methodAVS() As Integer
            Get
                Return CType(Me("methodAVS"),Integer)
            End Get
            Set
                Me("methodAVS") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property x264() As String
            Get
                Return CType(Me("x264"),String)
            End Get
            Set
                Me("x264") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property MP4Box() As String
            Get
                Return CType(Me("MP4Box"),String)
            End Get
            Set
                Me("MP4Box") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property x264_Dimension() As Integer
            Get
                Return CType(Me("x264_Dimension"),Integer)
            End Get
            Set
                Me("x264_Dimension") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("640")>  _
        Public Property x264_Dimension_W() As Integer
            Get
                Return CType(Me("x264_Dimension_W"),Integer)
            End Get
            Set
                Me("x264_Dimension_W") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("480")>  _
        Public Property x264_Dimension_H() As Integer
            Get
                Return CType(Me("x264_Dimension_H"),Integer)
            End Get
            Set
                Me("x264_Dimension_H") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("7")>  _
        Public Property x264_Preset() As Integer
            Get
                Return CType(Me("x264_Preset"),Integer)
            End Get
            Set
                Me("x264_Preset") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property X264_Tune() As Integer
            Get
                Return CType(Me("X264_Tune"),Integer)
            End Get
            Set
                Me("X264_Tune") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("23")>  _
        Public Property x264_ModeQP() As Integer
            Get
                Return CType(Me("x264_ModeQP"),Integer)
            End Get
            Set
                Me("x264_ModeQP") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1000")>  _
        Public Property x264_VideoBitrate() As Integer
            Get
                Return CType(Me("x264_VideoBitrate"),Integer)
            End Get
            Set
                Me("x264_VideoBitrate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property x264_AudioCodec() As Integer
            Get
                Return CType(Me("x264_AudioCodec"),Integer)
            End Get
            Set
                Me("x264_AudioCodec") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("6")>  _
        Public Property x264_FrameRate() As Integer
            Get
                Return CType(Me("x264_FrameRate"),Integer)
            End Get
            Set
                Me("x264_FrameRate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property x264_AudioBitrate() As String
            Get
                Return CType(Me("x264_AudioBitrate"),String)
            End Get
            Set
                Me("x264_AudioBitrate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property x264_Mode() As Integer
            Get
                Return CType(Me("x264_Mode"),Integer)
            End Get
            Set
                Me("x264_Mode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property x264_device() As Integer
            Get
                Return CType(Me("x264_device"),Integer)
            End Get
            Set
                Me("x264_device") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property x264_profile() As Integer
            Get
                Return CType(Me("x264_profile"),Integer)
            End Get
            Set
                Me("x264_profile") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property x264_OtherOptions() As String
            Get
                Return CType(Me("x264_OtherOptions"),String)
            End Get
            Set
                Me("x264_OtherOptions") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("XVID")>  _
        Public Property Auto_Codec_Video() As String
            Get
                Return CType(Me("Auto_Codec_Video"),String)
            End Get
            Set
                Me("Auto_Codec_Video") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("VGA")>  _
        Public Property Auto_Resolution() As String
            Get
                Return CType(Me("Auto_Resolution"),String)
            End Get
            Set
                Me("Auto_Resolution") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1000")>  _
        Public Property Auto_Bitrate_Video() As String
            Get
                Return CType(Me("Auto_Bitrate_Video"),String)
            End Get
            Set
                Me("Auto_Bitrate_Video") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Auto_FrameRate() As String
            Get
                Return CType(Me("Auto_FrameRate"),String)
            End Get
            Set
                Me("Auto_FrameRate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Auto_AspectRatio() As String
            Get
                Return CType(Me("Auto_AspectRatio"),String)
            End Get
            Set
                Me("Auto_AspectRatio") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Auto_Codec_Audio() As String
            Get
                Return CType(Me("Auto_Codec_Audio"),String)
            End Get
            Set
                Me("Auto_Codec_Audio") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Auto_Sample_Rate() As String
            Get
                Return CType(Me("Auto_Sample_Rate"),String)
            End Get
            Set
                Me("Auto_Sample_Rate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Auto_Bitrate_Audio() As String
            Get
                Return CType(Me("Auto_Bitrate_Audio"),String)
            End Get
            Set
                Me("Auto_Bitrate_Audio") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Joindre_Encoder() As Integer
            Get
                Return CType(Me("Joindre_Encoder"),Integer)
            End Get
            Set
                Me("Joindre_Encoder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Joindre_Standard() As Integer
            Get
                Return CType(Me("Joindre_Standard"),Integer)
            End Get
            Set
                Me("Joindre_Standard") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Joindre_dimension() As Integer
            Get
                Return CType(Me("Joindre_dimension"),Integer)
            End Get
            Set
                Me("Joindre_dimension") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("640")>  _
        Public Property Joindre_dimension_w() As Integer
            Get
                Return CType(Me("Joindre_dimension_w"),Integer)
            End Get
            Set
                Me("Joindre_dimension_w") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("480")>  _
        Public Property Joindre_dimension_h() As Integer
            Get
                Return CType(Me("Joindre_dimension_h"),Integer)
            End Get
            Set
                Me("Joindre_dimension_h") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Ffmpeg_mux_audio() As Integer
            Get
                Return CType(Me("Ffmpeg_mux_audio"),Integer)
            End Get
            Set
                Me("Ffmpeg_mux_audio") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Ffmpeg_mux_mode() As Integer
            Get
                Return CType(Me("Ffmpeg_mux_mode"),Integer)
            End Get
            Set
                Me("Ffmpeg_mux_mode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Ffmpeg_mux_dar() As Integer
            Get
                Return CType(Me("Ffmpeg_mux_dar"),Integer)
            End Get
            Set
                Me("Ffmpeg_mux_dar") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Copy_methode() As Integer
            Get
                Return CType(Me("Copy_methode"),Integer)
            End Get
            Set
                Me("Copy_methode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Copy_PatchAR() As Integer
            Get
                Return CType(Me("Copy_PatchAR"),Integer)
            End Get
            Set
                Me("Copy_PatchAR") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Copy_PatchExtend() As Integer
            Get
                Return CType(Me("Copy_PatchExtend"),Integer)
            End Get
            Set
                Me("Copy_PatchExtend") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property tsMuxer() As String
            Get
                Return CType(Me("tsMuxer"),String)
            End Get
            Set
                Me("tsMuxer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property tsMuxer_Container() As Integer
            Get
                Return CType(Me("tsMuxer_Container"),Integer)
            End Get
            Set
                Me("tsMuxer_Container") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("false")>  _
        Public Property Vignette_DS() As String
            Get
                Return CType(Me("Vignette_DS"),String)
            End Get
            Set
                Me("Vignette_DS") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property HCEncoder_AudioCodec() As Integer
            Get
                Return CType(Me("HCEncoder_AudioCodec"),Integer)
            End Get
            Set
                Me("HCEncoder_AudioCodec") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("7")>  _
        Public Property HCEncoder_FrameRate() As Integer
            Get
                Return CType(Me("HCEncoder_FrameRate"),Integer)
            End Get
            Set
                Me("HCEncoder_FrameRate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4")>  _
        Public Property HCEncoder_AudioBitRate() As String
            Get
                Return CType(Me("HCEncoder_AudioBitRate"),String)
            End Get
            Set
                Me("HCEncoder_AudioBitRate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5")>  _
        Public Property HCEncoder_Dimension() As String
            Get
                Return CType(Me("HCEncoder_Dimension"),String)
            End Get
            Set
                Me("HCEncoder_Dimension") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1920")>  _
        Public Property HCEncoder_Dimension_W() As Integer
            Get
                Return CType(Me("HCEncoder_Dimension_W"),Integer)
            End Get
            Set
                Me("HCEncoder_Dimension_W") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1080")>  _
        Public Property HCEncoder_Dimension_H() As Integer
            Get
                Return CType(Me("HCEncoder_Dimension_H"),Integer)
            End Get
            Set
                Me("HCEncoder_Dimension_H") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("26000")>  _
        Public Property HCEncoder_VideoBitRate() As Integer
            Get
                Return CType(Me("HCEncoder_VideoBitRate"),Integer)
            End Get
            Set
                Me("HCEncoder_VideoBitRate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("28000")>  _
        Public Property HCEncoder_VideoBitRateMax() As Integer
            Get
                Return CType(Me("HCEncoder_VideoBitRateMax"),Integer)
            End Get
            Set
                Me("HCEncoder_VideoBitRateMax") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property HCEncoder_mode() As Integer
            Get
                Return CType(Me("HCEncoder_mode"),Integer)
            End Get
            Set
                Me("HCEncoder_mode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("8000")>  _
        Public Property HCEncoder_filelenght() As Integer
            Get
                Return CType(Me("HCEncoder_filelenght"),Integer)
            End Get
            Set
                Me("HCEncoder_filelenght") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property HCEncoder_muxer() As String
            Get
                Return CType(Me("HCEncoder_muxer"),String)
            End Get
            Set
                Me("HCEncoder_muxer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property HCEncoder_OtherOptions() As String
            Get
                Return CType(Me("HCEncoder_OtherOptions"),String)
            End Get
            Set
                Me("HCEncoder_OtherOptions") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ForceSHELL() As Boolean
            Get
                Return CType(Me("ForceSHELL"),Boolean)
            End Get
            Set
                Me("ForceSHELL") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Multiplexeur_MP4_Options() As String
            Get
                Return CType(Me("Multiplexeur_MP4_Options"),String)
            End Get
            Set
                Me("Multiplexeur_MP4_Options") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Multiplexeur_TS_delay() As Integer
            Get
                Return CType(Me("Multiplexeur_TS_delay"),Integer)
            End Get
            Set
                Me("Multiplexeur_TS_delay") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Multiplexeur_TS_AspectRatio() As Integer
            Get
                Return CType(Me("Multiplexeur_TS_AspectRatio"),Integer)
            End Get
            Set
                Me("Multiplexeur_TS_AspectRatio") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property Multiplexeur_PS_Mode() As Integer
            Get
                Return CType(Me("Multiplexeur_PS_Mode"),Integer)
            End Get
            Set
                Me("Multiplexeur_PS_Mode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Multiplexeur_PS_Buffer() As Integer
            Get
                Return CType(Me("Multiplexeur_PS_Buffer"),Integer)
            End Get
            Set
                Me("Multiplexeur_PS_Buffer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Multiplexeur_Mode() As Integer
            Get
                Return CType(Me("Multiplexeur_Mode"),Integer)
            End Get
            Set
                Me("Multiplexeur_Mode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property MakeVignette() As Integer
            Get
                Return CType(Me("MakeVignette"),Integer)
            End Get
            Set
                Me("MakeVignette") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://updates.example/versions.ini")>  _
        Public Property Update_Uri() As String
            Get
                Return CType(Me("Update_Uri"),String)
            End Get
            Set
                Me("Update_Uri") = value
            End Set
        End Property
    End Class
End Namespace

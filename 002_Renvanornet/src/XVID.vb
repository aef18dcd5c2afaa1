' Keeps a table of named Xvid encoder settings with default values and writes them to the current
' user's registry under Software\GNU\XviD. The constructor seeds the defaults through add, and
' setparam changes existing entries. registry and registryall then copy values into registry
' values of the same name. Lookups ignore letter case and stop at the first matching name. Slot 0
' of the pass array is never filled, so entries start at index 1.
Imports Microsoft.Win32

Public Class XVID

    ''' <summary>
    ''' Settings are held in insertion order. Index 0 is a placeholder left by ReDim pass(0).
    ''' </summary>
    Dim pass() As t_pass

    Public Sub New()
        ReDim pass(0)
        setFirstPass()
    End Sub


    Public Function registry(ByVal libelle As String) As Boolean
        Dim kEntries As RegistryKey
        Dim value As Object
        ' CreateSubKey opens the key, or creates it when absent, so the first save also builds the
        ' key path.
        kEntries = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\GNU\XviD")
        If Not kEntries Is Nothing Then
            ' getparam returns "" for an unknown name, and that empty string is what gets written.
            value = Me.getparam(libelle)
            kEntries.SetValue(libelle, value)
            kEntries.Close()
        End If
    End Function

    Public Sub registryall()
        Dim i As Integer
        For i = 1 To UBound(pass)
            ' Entries with an empty name are not written.
            If Not pass(i).libelle = "" Then
                registry(pass(i).libelle)
            End If
        Next
    End Sub

    Public Sub add(ByVal libelle As String, ByVal value As Object)
        ' add does not check for an existing name. A duplicate is appended, but getparam and
        ' setparam only ever reach the first entry with that name.
        ReDim Preserve pass(UBound(pass) + 1)
        pass(UBound(pass)).libelle = libelle
        pass(UBound(pass)).value = value
    End Sub

    ''' <summary>
    ''' Numeric defaults are stored as Integer and text defaults as String, so RegistryKey.SetValue
    ''' writes them as DWORD and string values respectively.
    ''' </summary>
    Public Sub setFirstPass()
        add("ar_mode", 0)
        add("ar_x", 16)
        add("ar_y", 9)
        add("aspect_ratio", 1)
        add("audio_mode", 0)
        add("audio_rate", 128)
        add("audio_size", 0)
        add("audio_type", 0)
        add("bitrate", 700)
        add("bquant_offset", 100)
        add("bquant_ratio", 150)
        add("Brightness", 0)
        add("chromame", 1)
        add("container_type", 1)
        add("curve_compression_high", 0)
        add("curve_compression_low", 0)
        add("Deblock_UV", 0)
        add("Deblock_Y", 0)
        add("debug", 0)
        add("Dering_UV", 0)
        add("Dering_Y", 0)
        add("desired_quant", 200)
        add("desired_size", 570000)
        add("discard1pass", 1)
        add("display_status", 0)
        add("FilmEffect", 0)
        add("fourcc_used", 0)
        add("fps", 2)
        add("frame_drop_ratio", 0)
        add("full1pass", 0)
        add("gmc", 0)
        add("hours", 1)
        add("interlacing", 0)
        add("keyframe_boost", 10)
        add("kfreduction", 20)
        add("kfthreshold", 1)
        add("lum_masking", 0)
        add("max_bframes", 2)
        add("max_bquant", 31)
        add("max_iquant", 31)
        add("max_key_interval", 300)
        add("max_pquant", 31)
        add("min_bquant", 1)
        add("min_iquant", 1)
        add("min_pquant", 1)
        add("minutes", 30)
        add("mode", 0)
        add("motion_search", 6)
        add("num_zones", 1)
        add("overflow_control_strength", 5)
        add("packed", 1)
        add("par_x", 1)
        add("par_y", 1)
        add("profile", "Home")
        add("qpel", 0)
        add("quality", "General purpose")
        add("quant_type", 0)
        add("rc_averaging_period", 100)
        add("rc_buffer", 100)
        add("rc_reaction_delay_factor", 16)
        add("seconds", 0)
        add("stats", "\video.pass")
        add("subtitle_size", 0)
        add("target_size", 665600)
        add("tff", 0)
        add("trellis_quant", 1)
        add("turbo", 0)
        add("twopass_max_overflow_degradation", 5)
        add("twopass_max_overflow_improvement", 5)
        add("use_2pass_bitrate", 0)
        add("use_bvop", 1)
        add("vhq_bframe", 0)
        add("vhq_mode", 1)
        add("vop_debug", 0)
        add("zone0_bvop_threshold", 0)
        add("zone0_cartoon_mode", 0)
        add("zone0_chroma_opt", 0)
        add("zone0_frame", 0)
        add("zone0_greyscale", 0)
        add("zone0_mode", 0)
        add("zone0_quant", 500)
        add("zone0_type", 0)
        add("zone0_weight", 100)
    End Sub

    Public ReadOnly Property getparam(Optional ByVal libelle As String = "") As Object
        Get
            Dim i As Object
            ' "" is the result when no name matches.
            getparam = ""
            For i = 1 To UBound(pass)
                If (pass(i).libelle.ToUpper = libelle.ToUpper) Then
                    getparam = pass(i).value
                    Exit For
                End If
            Next
        End Get
    End Property

    Public Function setparam(ByVal libelle As String, ByVal Value_Renamed As Object) As Boolean
        Dim i As Integer
        ' Returns False when no entry has the name, and no entry is created in that case.
        setparam = False
        For i = 1 To UBound(pass)
            If (pass(i).libelle.ToUpper = libelle.ToUpper) Then
                pass(i).value = Value_Renamed
                setparam = True
                Exit For
            End If
        Next
    End Function

End Class

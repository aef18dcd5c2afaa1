Option Strict On
Option Explicit On


Namespace My
    
    Partial Friend NotInheritable Class MySettings
        ''' <summary>Sous Mono, une valeur jamais affectée s'enregistre vide : toutes sont réaffectées avant l'enregistrement.</summary>
        Public Overrides Sub Save()
            For Each p As Global.System.Configuration.SettingsProperty In Properties
                Me(p.Name) = Me(p.Name)
            Next
            MyBase.Save()
        End Sub
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.Renvanor.net.My.MySettings
            Get
                Return Global.Renvanor.net.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

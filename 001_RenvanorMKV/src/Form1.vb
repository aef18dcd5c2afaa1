' Declares the form's fields: event-bound menu items and a button, a trace writer and listener,
' list view hit state, a volume shared by all instances, and a one-second time constant.
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Soap
Imports DirectShowLib
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods declared with Handles on these controls receive their events.
    ''' </summary>
    Friend WithEvents PToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button23 As System.Windows.Forms.Button

    Dim d As Integer
    Public _sw As IO.StreamWriter
    Public _tl As Diagnostics.TextWriterTraceListener


    Dim LVUsersLastHit As Point
    Dim LVColumnLVUsersLastHit As Long

#Region " - VARIABLES - "
    ''' <summary>
    ''' Shared, so every Form1 instance reads and writes this one value.
    ''' </summary>
    Public Shared volume_audio As Long
    Dim LVColumnLVUsersLastHit2 As Long
    Public listview2_click As Boolean

#End Region
#Region " - CONSTANTES - "
    ''' <summary>
    ''' DirectShow reference time counts 100-nanosecond units, so one second is 10,000,000 and 2.5
    ''' seconds is 25,000,000.
    ''' </summary>
    Public Const one_second As Long = 10000000L
#End Region

End Class

Imports System.Drawing
Imports System

#Region "Info"
#Region "General"
''' <summary>
''' Max equals the number of kinds above it and is not itself a kind.
''' </summary>
Public Enum StreamKind As UInteger
    General = 0
    Visual = 1
    Audio = 2
    Text = 3
    Chapters = 4
    Image = 5
    Menu = 6
    Max = 7
End Enum

Public Enum InfoKind As UInteger
    Name = 0
    Text = 1
    Measure = 2
    Options = 3
    NameText = 4
    MeasureText = 5
    Info = 6
    HowTo = 7
    Max = 8
End Enum

''' <summary>
''' These values run 0 to 3 in sequence, so they cannot be combined as bit flags.
''' </summary>
Public Enum InfoOptions As UInteger
    ShowInInform = &H0
    Reserved = &H1
    ShowInSupported = &H2
    TypeOfValue = &H3
    Max = &H4
End Enum
#End Region
#End Region

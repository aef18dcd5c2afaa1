' Wraps the native MediaInfo library through its narrow-character entry points and passes every
' string in and out as NUL-terminated UTF-8 bytes. Each MediaInfo object owns one native handle.
' New creates the handle and sets the charset, legacy-field and line-separator options on it, and
' only the finalizer deletes it. Callers Open a file, then query it with Get_, Count_Get or
' Inform, and Close it. The enums carry numeric codes that go straight to the native calls.
Imports System.Drawing
Imports System

#Region "Info"
#Region "General"
''' <summary>
''' These values go unchanged to the native calls as the stream category, so their numbers must
''' match the library's own codes. Max marks the count and is not a category.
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

''' <summary>
''' InfoKind serves both as the kind of value Get_ asks for and as the kind of key that its
''' Parameter names. Get_ defaults to returning Text, looked up by Name.
''' </summary>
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

Public Enum InfoOptions As UInteger
    ShowInInform = &H0
    Reserved = &H1
    ShowInSupported = &H2
    TypeOfValue = &H3
    Max = &H4
End Enum
#End Region
#End Region

Public Enum MediaInfoAudioType
    Unknown
    AC3
    DTS
    WAV
    MP3VBR
    MP3CBR
    AACHE
    AACLC
    MP2
    EAC3
End Enum

Public Enum MediaInfoSubtitleType
    source
    externe
End Enum

''' <summary>
''' Enveloppe de la bibliothèque MediaInfo (API MediaInfoA_*, chaînes en UTF-8).
''' </summary>
Public Class MediaInfo
    <Runtime.InteropServices.DllImport("MediaInfo.dll")> Private Shared Function MediaInfoA_New() As IntPtr
    End Function
    <Runtime.InteropServices.DllImport("MediaInfo.dll")> Private Shared Sub MediaInfoA_Delete(ByVal Handle As IntPtr)
    End Sub
    <Runtime.InteropServices.DllImport("MediaInfo.dll")> Private Shared Function MediaInfoA_Open(ByVal Handle As IntPtr, ByVal FileName As Byte()) As IntPtr
    End Function
    <Runtime.InteropServices.DllImport("MediaInfo.dll")> Private Shared Sub MediaInfoA_Close(ByVal Handle As IntPtr)
    End Sub
    <Runtime.InteropServices.DllImport("MediaInfo.dll")> Private Shared Function MediaInfoA_Inform(ByVal Handle As IntPtr, ByVal Reserved As IntPtr) As IntPtr
    End Function
    <Runtime.InteropServices.DllImport("MediaInfo.dll")> Private Shared Function MediaInfoA_Get(ByVal Handle As IntPtr, ByVal StreamKind As StreamKind, ByVal StreamNumber As IntPtr, ByVal Parameter As Byte(), ByVal KindOfInfo As InfoKind, ByVal KindOfSearch As InfoKind) As IntPtr
    End Function
    <Runtime.InteropServices.DllImport("MediaInfo.dll")> Private Shared Function MediaInfoA_Option(ByVal Handle As IntPtr, ByVal Opt As Byte(), ByVal Value As Byte()) As IntPtr
    End Function
    <Runtime.InteropServices.DllImport("MediaInfo.dll")> Private Shared Function MediaInfoA_Count_Get(ByVal Handle As IntPtr, ByVal StreamKind As StreamKind, ByVal StreamNumber As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' New creates this native handle once and every call receives it. Only Finalize deletes it, so
    ''' Close does not release it.
    ''' </summary>
    Private Handle As IntPtr

    ''' <summary>
    ''' Chaîne .NET vers octets UTF-8 terminés par un zéro.
    ''' </summary>
    Private Shared Function U8(ByVal s As String) As Byte()
        ' The appended NUL turns the byte array into a C string whose end the native side can
        ' find. For example, "ab" becomes the three bytes 61 62 00.
        Return Text.Encoding.UTF8.GetBytes(s & ChrW(0))
    End Function

    ''' <summary>
    ''' Relit une chaîne UTF-8 terminée par un zéro rendue par la bibliothèque.
    ''' </summary>
    Private Shared Function S8(ByVal p As IntPtr) As String
        ' A null pointer from the library becomes an empty string, not an error.
        If p = IntPtr.Zero Then Return ""
        Dim n As Integer = 0
        ' The length is found by scanning for the terminating zero byte. For an empty native
        ' string n stays 0, Dim b(-1) yields an empty array, and "" is returned.
        While Runtime.InteropServices.Marshal.ReadByte(p, n) <> 0
            n += 1
        End While
        Dim b(n - 1) As Byte
        Runtime.InteropServices.Marshal.Copy(p, b, 0, n)
        Return Text.Encoding.UTF8.GetString(b)
    End Function

    Public Sub New()
        Handle = MediaInfoA_New()
        ' CharSet is set to UTF-8 so that the library's input and output match what U8 encodes and
        ' S8 decodes.
        MediaInfoA_Option(Handle, U8("CharSet"), U8("UTF-8"))
        MediaInfoA_Option(Handle, U8("Legacy"), U8("1")) ' rend les anciens champs (« Codec ») que lit le code
        MediaInfoA_Option(Handle, U8("LineSeparator"), U8(vbCrLf)) ' fins de ligne CR LF, comme sous Windows, que découpe GetTextTracks
    End Sub

    Protected Overrides Sub Finalize()
        ' The native handle is freed only when the garbage collector finalizes this object.
        MediaInfoA_Delete(Handle)
    End Sub

    ''' <summary>
    ''' Rend une valeur non nulle quand le fichier est ouvert. Hors Windows, les \ deviennent /.
    ''' </summary>
    Public Function Open(ByVal FileName As String) As IntPtr
        If IO.Path.DirectorySeparatorChar = "/"c Then FileName = FileName.Replace("\", "/")
        Return MediaInfoA_Open(Handle, U8(FileName))
    End Function

    Public Sub Close()
        MediaInfoA_Close(Handle)
    End Sub

    Public Function Inform() As String
        Return S8(MediaInfoA_Inform(Handle, IntPtr.Zero))
    End Function

    Public Function Get_(ByVal StreamKind As StreamKind, ByVal StreamNumber As Integer, ByVal Parameter As String, Optional ByVal KindOfInfo As InfoKind = InfoKind.Text, Optional ByVal KindOfSearch As InfoKind = InfoKind.Name) As String
        ' StreamNumber is widened into a pointer-sized argument. A null result and an empty native
        ' string both come back as "" through S8.
        Return S8(MediaInfoA_Get(Handle, StreamKind, New IntPtr(StreamNumber), U8(Parameter), KindOfInfo, KindOfSearch))
    End Function

    Public Function Option_(ByVal Opt As String, Optional ByVal Value As String = "") As String
        Return S8(MediaInfoA_Option(Handle, U8(Opt), U8(Value)))
    End Function

    ''' <summary>
    ''' Sans StreamNumber (-1), rend le nombre de flux de ce type.
    ''' </summary>
    Public Function Count_Get(ByVal StreamKind As StreamKind, Optional ByVal StreamNumber As Integer = -1) As Integer
        ' The pointer-sized count is read as 64 bits and then narrowed to Integer.
        Return CInt(MediaInfoA_Count_Get(Handle, StreamKind, New IntPtr(StreamNumber)).ToInt64())
    End Function
End Class

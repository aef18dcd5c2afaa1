' Calls Video for Windows functions from msvfw32 and winmm to test whether a video compressor is
' installed, list the installed ones, and show a codec's configuration or about dialog. Codecs are
' named by four-character codes, which mmioStringToFOURCC or FCC2Long turn into integers and
' FourCCToString turns back. The dialog and lookup helpers open a codec of type "vidc" in query
' mode, send to it or read from it, and then close it. codeclist fills the shared iICINFO array
' and countcodec, which callers read afterwards.
Imports System
Imports System.Runtime.InteropServices
Public Class VFW

    Public Enum ICMODE
        QUERY = 4
    End Enum

    Public Enum MMIO
        TOUPPER = &H10
    End Enum

    Public Enum ICM
        GETSTATE = &H5000
        SETSTATE = &H5001
        CONFIGURE = &H500A
        ABOUT = &H500B
    End Enum

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Public Structure sICINFO
        Dim dwSize As Integer
        Dim fccType As Integer
        Dim fccHandler As Integer
        Dim dwFlags As Integer
        Dim dwVersion As Integer
        Dim dwVersionICM As Integer
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=16)> Dim szName As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=128)> Dim szDescription As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=128)> Dim szDriver As String
    End Structure

    Public Declare Function ICInfo Lib "msvfw32.dll" (ByVal fcctype As Int32, ByVal fccHandler As Int32, ByRef lpicinfo As sICINFO) As Int32
    Public Declare Function ICGetInfo Lib "msvfw32.dll" (ByVal hic As Int32, ByRef picinfo As sICINFO, ByVal cb As Int32) As Int32
    Public Declare Function ICClose Lib "msvfw32.dll" (ByVal hic As Int32) As Int32

    Private Declare Function ICOpen Lib "msvfw32.dll" (ByVal fccType As Int32, ByVal fccHandler As Int32, ByVal wMode As Int32) As Int32
    Private Declare Function ICSendMessage Lib "msvfw32.dll" (ByVal hic As Int32, ByVal msg As ICM, ByVal dw1 As IntPtr, ByVal dw2 As Int32) As Int32
    Private Declare Function mmioStringToFOURCC Lib "winmm.dll" (ByVal sz As String, ByVal uFlags As Int32) As Int32


    Public Shared iICINFO() As sICINFO
    Public Shared countcodec As Integer

    ''' <summary>
    ''' Packs the four characters little-endian, with the first character in the lowest byte. For
    ''' example, "abcd" gives 97 + 98*256 + 99*65536 + 100*16777216 = 1684234849.
    ''' </summary>
    Public Shared Function FCC2Long(ByVal FOURCC As String) As Integer
        FCC2Long = Asc(Left$(FOURCC, 1))
        FCC2Long = FCC2Long + (Asc(Mid$(FOURCC, 2, 1)) * 256.0)
        FCC2Long = FCC2Long + (Asc(Mid$(FOURCC, 3, 1)) * 65536.0)
        FCC2Long = FCC2Long + (Asc(Mid$(FOURCC, 4, 1)) * 16777216.0)
    End Function

    Public Shared Function FourCCToString(ByVal lFourCC As Integer) As String

        Dim lA As Integer

        FourCCToString = Chr(lFourCC And &HFF)

        FourCCToString = FourCCToString & Chr((lFourCC And &HFF00&) \ &H100&)

        FourCCToString = FourCCToString & Chr((lFourCC And &HFF0000) \ &H10000)

        ' Masking the top byte with &H7F000000 keeps the quotient non-negative for negative codes.
        ' Bit 7 is then put back when the sign bit was set, so a top byte of &H80 or more still
        ' yields its own character.
        lA = (lFourCC And &H7F000000) \ &H1000000

        If (lFourCC And &H80000000) = &H80000000 Then
            lA = lA Or &H80&
        End If
        FourCCToString = FourCCToString & Chr(lA)

    End Function


    'return True if codec present
    Public Shared Function isCodec(ByVal fourcc As String) As Boolean
        Dim hic As Integer
        ' Only a nonzero handle from ICOpen counts as an installed codec.
        hic = GetEncoderHandle(fourcc, VFW.ICMODE.QUERY)

        If hic = 0 Then
            isCodec = False
        Else
            isCodec = True
        End If
        ICClose(hic)

    End Function


    Public Shared Function codeclist() As Integer

        Dim hic As Integer
        Dim i As Integer = 0
        Dim j As Integer = 0

        ' The array starts with one slot and grows by one after each stored codec, so one spare
        ' slot always sits at the end for the next ICInfo call to fill.
        ReDim iICINFO(0)
        Do While ICInfo(mmioStringToFOURCC("vidc", 0), i, iICINFO(j))
            ICInfo(mmioStringToFOURCC("vidc", 0), i, iICINFO(j))
            hic = ICOpen(iICINFO(j).fccType, iICINFO(j).fccHandler, 4)
            If hic > 0 Then
                ' Handles whose type is not "vidc" are not kept, and their slot is refilled on the
                ' next pass.
                If iICINFO(j).fccType <> mmioStringToFOURCC("vidc", 0) Then
                    ICClose(hic)
                Else
                    Dim icisize As Int32 = Len(iICINFO(j))
                    ' 568 is six 4-byte integers plus 272 two-byte characters for the three name
                    ' fields, which is the size of sICINFO with Unicode strings.
                    ICGetInfo(hic, iICINFO(j), 568)
                    ReDim Preserve iICINFO(UBound(iICINFO) + 1)
                    j = j + 1
                End If
            End If
            ICClose(hic)
            i = i + 1
        Loop
        ' j counts the stored codecs, so the result is the index of the last stored entry. With
        ' two codecs stored, j is 2 and 1 is returned, while the array holds three slots.
        countcodec = j - 1
        Return j - 1
    End Function

    Public Shared Sub getinfo(ByVal h As Integer)
        Dim hic As Int32
        Dim iCi As sICINFO
        Dim cctype, ccHandler As Int32

        ' Flag &H10, which is MMIO.TOUPPER, upper-cases the text before it is packed.
        cctype = mmioStringToFOURCC("vidc", &H10)
        ccHandler = mmioStringToFOURCC("xvid", &H10)

        hic = ICOpen(cctype, ccHandler, ICMODE.QUERY)
        ICGetInfo(hic, iCi, Len(iCi))
        ICClose(hic)
    End Sub

    Public Shared Sub ShowEncoderForm(ByVal fccCode As String, ByVal owner As IntPtr)
        Dim hic As Int32

        hic = GetEncoderHandle(fccCode, ICMODE.QUERY)
        ' The owner window handle goes in the first message parameter, so the codec's dialog is
        ' parented to that window.
        ICSendMessage(hic, ICM.CONFIGURE, owner, 0)
        ICClose(hic)
    End Sub

    Public Shared Function GetEncoderHandle(ByVal fccCode As String, ByVal mode As ICMODE) As Integer
        Dim hic As Int32
        Dim cctype, ccHandler As Int32

        cctype = mmioStringToFOURCC("vidc", &H10)
        ccHandler = mmioStringToFOURCC(fccCode, &H10)

        hic = ICOpen(cctype, ccHandler, mode)
        Return hic
    End Function

    Public Shared Sub ShowAboutDialog(ByVal fourCC As String, ByVal handle As IntPtr)
        Dim hic As Int32

        hic = GetEncoderHandle(fourCC, ICMODE.QUERY)
        ICSendMessage(hic, ICM.ABOUT, handle, 0)
        ICClose(hic)
    End Sub

End Class

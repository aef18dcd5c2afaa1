Imports System
Imports System.Runtime.InteropServices


Public Class VFW

#Region "Codec List"

    ''' <summary>
    ''' The field order and the inline string sizes of 16, 128 and 128 characters must match the
    ''' native structure, because ICInfo and ICGetInfo fill it by reference.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> Public Structure sICINFO
        Public dwSize As Integer
        Public fccType As Integer
        Public fccHandler As Integer
        Public dwFlags As Integer
        Public dwVersion As Integer
        Public dwVersionICM As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public szName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)> Public szDescription As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)> Public szDriver As String
    End Structure

    <DllImport("msvfw32.dll")> _
    Public Shared Function ICInfo(ByVal fcctype As Integer, ByVal fccHandler As Integer, ByRef lpicinfo As sICINFO) As Integer
    End Function

    <DllImport("msvfw32.dll")> _
    Public Shared Function ICGetInfo(ByVal hic As Integer, ByRef picinfo As sICINFO, ByVal cb As Integer) As Integer
    End Function

    <DllImport("msvfw32.dll")> _
    Public Shared Function ICClose(ByVal hic As Integer) As Integer
    End Function

    Public Enum MMIO As Integer
        TOUPPER = &H10
    End Enum

    ''' <summary>
    ''' Filled by codeclist, which always leaves one spare empty slot at the end. countcodec holds
    ''' the highest filled index.
    ''' </summary>
    Public Shared iICINFO() As sICINFO
    Public Shared countcodec As Integer

#End Region

#Region "ShowEncoderConfiguration"

    ' Declare the externally defined API functions.
    ' ShowEncoderConfiguration
    Public Enum ICM
        GETSTATE = &H5000
        SETSTATE = &H5001
        CONFIGURE = &H500A
        ABOUT = &H500B
    End Enum

    Public Enum ICMODE
        QUERY = &H4
    End Enum

    <DllImport("msvfw32.dll")> _
    Private Shared Function ICOpen(ByVal fccType As Integer, ByVal fccHandler As Integer, ByVal wMode As Integer) As Integer
    End Function
    <DllImport("msvfw32.dll")> _
    Private Shared Function ICSendMessage(ByVal hic As Integer, ByVal msg As ICM, ByVal dw1 As IntPtr, ByVal dw2 As Integer) As Integer
    End Function
    <DllImport("winmm.dll")> _
    Private Shared Function mmioStringToFOURCC(ByVal sz As String, ByVal uFlags As Integer) As Integer
    End Function

#End Region

#Region "FonctionVFW"

    ''' <summary>
    ''' Packs the four characters with the first character in the lowest byte. For "XVID", 88 +
    ''' 86*256 + 73*65536 + 68*16777216 = 1145656920. A fourth character code of 128 or more takes
    ''' the sum past Integer.MaxValue and the conversion throws. A string shorter than four
    ''' characters makes Asc fail on an empty string.
    ''' </summary>
    Public Shared Function FCC2Long(ByVal FOURCC As String) As Integer
        Dim FCCInt As Integer
        FCCInt = Asc(Left(FOURCC, 1))
        FCCInt = FCCInt + (Asc(Mid(FOURCC, 2, 1)) * 256.0)
        FCCInt = FCCInt + (Asc(Mid(FOURCC, 3, 1)) * 65536.0)
        FCCInt = FCCInt + (Asc(Mid(FOURCC, 4, 1)) * 16777216.0)
        Return FCCInt
    End Function

    '=== FourCCToString =========================================================
    ' Purpose:	Convert a four-character code (fourCC) to a VB string...
    '		Taken from the MSDN Codec Documentation: 
    '       http://msdn.microsoft.com/library/en-us/dncompression/html/cod_vidc.asp
    '============================================================================
    Public Shared Function FourCCToString(ByVal lFourCC As Integer) As String
        ' Reverses FCC2Long, lowest byte first, so 1145656920 gives back "XVID". The top byte is
        ' masked with &H7F000000 so the division does not work on a negative value, and bit 31 is
        ' then restored with Or 128.
        Dim strResult As String = Chr(lFourCC And &HFF)
        strResult = strResult & Chr((lFourCC And &HFF00&) \ 256)
        strResult = strResult & Chr((lFourCC And &HFF0000) \ &H10000)

        Dim lHiByte As Integer = (lFourCC And &H7F000000) \ &H1000000

        If (lFourCC And &H80000000) = &H80000000 Then
            lHiByte = (lHiByte Or 128L)
        End If
        strResult = strResult & Chr(lHiByte)

        Return strResult
    End Function

#End Region

#Region "ISCODEC"
    '=== IsCodec =================================================================
    ' Purpose:	Returns true/false if four-character code is a valid codec
    '             it tries to open it by the name given.
    '============================================================================
    Public Shared Function isCodec(ByVal fourcc As String) As Boolean
        Dim h As Integer
        Dim rc As Boolean
        ' A non-zero handle from the query-mode open means a compressor with this code exists.
        ' ICClose is called on the handle even when it is 0.
        h = VFW.GetEncoderHandle(fourcc, VFW.ICMODE.QUERY)

        If h = 0 Then
            rc = False
        Else
            rc = True
        End If
        VFW.ICClose(h)
        Return rc
    End Function
#End Region

#Region "LISTVFWCODEC"

    '=== CodecList ===========================================================
    ' Purpose:	Populates the combo box with a list of codecs 'Form_Load 
    '========================================================================
    Public Shared Function codeclist() As Integer
        ' Walks installed video compressors by index i until ICInfo returns 0; the call in the
        ' loop condition already fills iICINFO(j). Each entry of type "vidc" that opens gets full
        ' details from ICGetInfo, and the array grows by one slot. Other entries stay in slot j
        ' and are overwritten on the next pass. With three compressors, slots 0 to 2 are filled,
        ' the array has four slots and the result is 2. With none, the result is -1.
        Dim i As Integer
        Dim j As Integer
        Dim h As Integer

        ' new VFW array
        i = 0
        j = 0
        ReDim iICINFO(0)

        ' code list
        While VFW.ICInfo(VFW.mmioStringToFOURCC("vidc", 0), i, iICINFO(j)) <> 0
            VFW.ICInfo(VFW.mmioStringToFOURCC("vidc", 0), i, iICINFO(j))
            h = VFW.ICOpen(iICINFO(j).fccType, iICINFO(j).fccHandler, 4)

            If h <= 0 Then
                'no codec
            Else
                If iICINFO(j).fccType <> VFW.mmioStringToFOURCC("vidc", 0) Then
                    'no codec
                Else

                    Dim strl As Integer = Len(iICINFO(j))
                    VFW.ICGetInfo(h, iICINFO(j), 568)

                    ReDim Preserve iICINFO(UBound(iICINFO) + 1)

                    j = j + 1
                End If
            End If

            VFW.ICClose(h)
            i = i + 1
        End While
        countcodec = j - 1
        Return j - 1
    End Function
#End Region

#Region "GETINFOCODEC"
    ''' <summary>
    ''' Queries the compressor registered as "xvid" into a local structure. The parameter h is not
    ''' read, and nothing is returned or stored.
    ''' </summary>
    Public Shared Sub getinfo(ByVal h As Integer)
        Dim lpfccType As Integer
        Dim lpfccHandler As Integer
        Dim myICINFO As New VFW.sICINFO
        Dim hic As Integer

        lpfccType = VFW.mmioStringToFOURCC("vidc", VFW.MMIO.TOUPPER)
        lpfccHandler = VFW.mmioStringToFOURCC("xvid", VFW.MMIO.TOUPPER)
        hic = VFW.ICOpen(lpfccType, lpfccHandler, VFW.ICMODE.QUERY)
        VFW.ICGetInfo(hic, myICINFO, Len(myICINFO))
        VFW.ICClose(hic)

    End Sub

#End Region

    ''' <summary>
    ''' Sends CONFIGURE with owner as the parent window handle, then closes the handle that
    ''' GetEncoderHandle opened.
    ''' </summary>
    Public Shared Sub ShowEncoderForm(ByVal fccCode As String, ByVal owner As IntPtr)
        Dim handle As Integer = VFW.GetEncoderHandle(fccCode, VFW.ICMODE.QUERY)

        VFW.ICSendMessage(handle, VFW.ICM.CONFIGURE, owner, 0)
        VFW.ICClose(handle)
    End Sub

    ''' <summary>
    ''' MMIO.TOUPPER uppercases both strings before conversion, so "xvid" and "XVID" give the same
    ''' code. ICOpen returns 0 when no matching compressor can be opened.
    ''' </summary>
    Public Shared Function GetEncoderHandle(ByVal fccCode As String, ByVal mode As VFW.ICMODE) As Integer
        Dim lpfccType As Integer
        Dim lpfccHandler As Integer

        lpfccType = VFW.mmioStringToFOURCC("vidc", VFW.MMIO.TOUPPER)
        lpfccHandler = VFW.mmioStringToFOURCC(fccCode, VFW.MMIO.TOUPPER)
        Return VFW.ICOpen(lpfccType, lpfccHandler, mode)
    End Function

    ''' <summary>
    ''' Same pattern as ShowEncoderForm, but sends ABOUT to show the compressor's about box.
    ''' </summary>
    Public Shared Sub ShowAboutDialog(ByVal fourCC As String, ByVal handle As IntPtr)
        Dim tmpHandle As Integer = VFW.GetEncoderHandle(fourCC, VFW.ICMODE.QUERY)
        VFW.ICSendMessage(tmpHandle, VFW.ICM.ABOUT, handle, 0)
        VFW.ICClose(tmpHandle)
    End Sub
End Class

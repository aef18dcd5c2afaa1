Imports Renvanor.MKV

Public Class MediaInfoTests
    <Fact>
    Public Sub LitLaVraieTailleEtDureeDuneVideo()
        Dim mi As New MediaInfo
        Assert.NotEqual(IntPtr.Zero, mi.Open(Videos.DeuxPistes()))
        Assert.Equal(1, mi.Count_Get(StreamKind.Visual))
        Assert.Equal(2, mi.Count_Get(StreamKind.Audio))
        Assert.Equal("320", mi.Get_(StreamKind.Visual, 0, "Width"))
        Assert.Equal("240", mi.Get_(StreamKind.Visual, 0, "Height"))
        ' MediaInfo reports the general Duration as text in milliseconds, so CInt makes it a
        ' number and the range accepts a clip of about four seconds.
        Assert.InRange(CInt(mi.Get_(StreamKind.General, 0, "Duration")), 3900, 4100)
        Assert.Contains("320", mi.Inform())
        mi.Close()
    End Sub
End Class

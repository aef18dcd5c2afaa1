Imports System.IO
Imports System.Net

Class Web_update

    Private version As String

	Public Shared Downuri As String

    ' Get If Your connected
    Private Declare Function InternetGetConnectedState Lib "wininet" _
    (ByRef conn As Integer, ByVal val As Integer) As Boolean
    ' End

    Shared Sub Main()

        ' Get If Your connected
        Dim Conn As Integer
        If Not If(Environment.OSVersion.Platform = PlatformID.Win32NT, InternetGetConnectedState(Conn, 0), My.Computer.Network.IsAvailable) Then Exit Sub
        ' End

        Dim strReader As StreamReader
        Dim objStream As Stream
        Dim strUri As String = My.Settings.Update_Uri
        Downuri = My.Settings.Update_Downuri

        Dim objRequest As HttpWebRequest = WebRequest.Create(strUri.ToString())
        Dim objResponse As HttpWebResponse = objRequest.GetResponse()
        Dim length As Int32
        objStream = objResponse.GetResponseStream()

        Dim Bytes(100000) As [Byte]

        Dim rc, numToRead As Int32
        numToRead = Bytes.Length
        length = 0
        Do While (numToRead > 0)
            ' Try reading in the required # of bytes	
            rc = objStream.Read(Bytes, length, numToRead)

            ' Check for a completed aborted download
            '  and terminate our reading loop accordingly
            If (rc = 0) Then Exit Do

            ' Increment the number of bytes read
            length += rc

            ' Decrement the number of bytes remaining
            ' for this file
            numToRead -= rc
        Loop

        ' Write the bytes read to disk
        Dim objfs As New FileStream(routine.GetTempDir_Windows() & "version.txt", System.IO.FileMode.OpenOrCreate, FileAccess.Write)
        objfs.Write(Bytes, 0, length)
        objStream.Close()
        objfs.Close()

        strReader = New StreamReader(routine.GetTempDir_Windows() & "version.txt")

        Dim remoteVersion As Version = Nothing
        Try
            remoteVersion = New Version(Text.RegularExpressions.Regex.Match(strReader.ReadToEnd(), "\d+(\.\d+)+").Value)
        Catch ex As Exception
            routine.wtrace(ex)
        Finally
            strReader.Close()
        End Try
        If remoteVersion Is Nothing Then Exit Sub

        ' End

		If remoteVersion > My.Application.Info.Version Then
            Try
                Dialog2.ShowDialog()
            Catch ex As Exception
                routine.wtrace(ex)
            End Try

        Else
            MessageBox.Show("Il n'y a pas de mise à jour disponible.", "Mise à jour", MessageBoxButtons.OK)
        End If

    End Sub

End Class

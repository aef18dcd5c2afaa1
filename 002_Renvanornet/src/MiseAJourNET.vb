Imports System.Text
Imports Microsoft.Win32
Imports System.Net

Module miseajournet

    Private Const BINDF_GETNEWESTVERSION = &H10L

    Private m_Adresse As String
    Private m_Logiciel As String
    Private m_Version As String
    ''' <summary>
    ''' Set to False at the start of each download_file call and to True only after DownloadFile
    ''' returns. Callers read it right after the call, because the returned string is either a
    ''' timing message or an error message.
    ''' </summary>
    Private m_TelechargementReussi As Boolean


    Private Declare Function GetPrivateProfileString _
        Lib "kernel32" _
         Alias "GetPrivateProfileStringA" _
              (ByVal lpApplicationName As String, ByVal _
                   lpKeyName As String, ByVal lpDefault As String, _
                        ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, _
                             ByVal lpFileName As String) As Integer

    Private Declare Function WritePrivateProfileString Lib "kernel32" _
        Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String,
        ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As _
            String) As Integer


    Private Declare Function URLDownloadToFile _
      Lib "urlmon" _
       Alias "URLDownloadToFileA" _
        (ByVal pCaller As Long, _
         ByVal szURL As String, _
         ByVal szFileName As String, _
         ByVal dwReserved As Long, _
         ByVal lpfnCB As Long) As Long

    Private Declare Function InternetGetConnectedState _
 Lib "wininet.dll" _
 (ByRef lpdwFlags As Integer, _
  ByVal dwReserved As Integer) As Integer

    Private Declare Function ShellExecute _
       Lib "shell32.dll" _
   Alias "ShellExecuteA" _
 (ByVal hWnd As Long, _
  ByVal lpOperation As String, _
  ByVal lpFile As String, _
  ByVal lpParameters As String, _
  ByVal lpDirectory As String, _
  ByVal nShowCmd As Long) As Long

    ''' <summary>
    ''' Downloads url to the path chemin. The returned string is the elapsed-time message on success
    ''' or the exception text on failure. For example, 2500 ms elapsed gives "2.5" seconds, written
    ''' with the current culture's decimal separator.
    ''' </summary>
    Private Function download_file(ByVal url As String, ByVal chemin As String) As String
        Dim monClient As New WebClient()
        Dim counter As Long = System.Environment.TickCount
        m_TelechargementReussi = False
        Try
            monClient.DownloadFile(url, chemin)
            m_TelechargementReussi = True
            Return "téléchargement effectué en " & (System.Environment.TickCount - counter) / 1000 & " secondes"
        Catch ex As Exception
            Return ex.Message.ToString()
        Finally
            ' The Finally block disposes the client on both the success and the failure path,
            ' after the Return value has already been built.
            monClient.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the value of the key Variable in section EnTete of Fichier, or "" when the key is
    ''' absent or any exception occurs. On Win32NT it calls the kernel32 API; on other platforms it
    ''' parses the file itself.
    ''' </summary>
    Private Function INI_Charger(Fichier As String, EnTete As String, Variable As String) As String
        Dim Valeur As String = ""
        Try
            Dim Longueur As Integer
            Dim Chaine As New StringBuilder(32768)
            If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
                ' Sans kernel32 : la valeur de la clé dans sa section, lue ligne à ligne
                Dim Section As String = ""
                For Each Ligne As String In IO.File.ReadAllLines(Fichier)
                    Ligne = Ligne.Trim
                    ' Section and key names are compared case-insensitively, and the first
                    ' matching line wins. The value is everything after the first "=", trimmed, so
                    ' "Version = 2.1" in the right section yields "2.1".
                    If Ligne.StartsWith("[") Then Section = Ligne.Trim("["c, "]"c) Else If String.Compare(Section, EnTete, True) = 0 And String.Compare(Ligne.Split("="c)(0).Trim, Variable, True) = 0 Then Return Ligne.Substring(Ligne.IndexOf("=") + 1).Trim
                Next
                Return Valeur
            End If
            ' nSize matches the StringBuilder capacity of 32768, so longer values are cut to fit.
            ' A missing key copies the default Valeur, which is "".
            Longueur = GetPrivateProfileString(EnTete, Variable, Valeur, Chaine, 32768, Fichier)
            Return Chaine.ToString

        Catch
            Return Valeur
        End Try
    End Function

    ''' <summary>
    ''' Returns "" in every case, whatever WritePrivateProfileString reports.
    ''' </summary>
    Public Function ecrireINI(ByVal Fichier As String, ByVal entete As String, ByVal variable As String, ByVal valeur As String) As String
        WritePrivateProfileString(entete, variable, valeur, Fichier)
        Return ""
    End Function


    Private Function Compare_Version(Val1 As String, Val2 As String) As Boolean
        Dim i As Long
        Dim S1 As String
        S1 = ""
        For i = 1 To Len(Val1)
            If IsNumeric(Mid(Val1, i, 1)) = True Or Mid(Val1, i, 1) = "." Then S1 = S1 & Mid(Val1, i, 1)
        Next
        Dim V1() As String
        V1 = S1.Split("."c)
        S1 = ""
        For i = 1 To Len(Val2)
            If IsNumeric(Mid(Val2, i, 1)) = True Or Mid(Val2, i, 1) = "." Then S1 = S1 & Mid(Val2, i, 1)
        Next
        Dim V2() As String
        V2 = S1.Split("."c)
        Compare_Version = False
        For i = 0 To Math.Max(V1.Length, V2.Length) - 1
            Dim N1 As Double = If(i < V1.Length, Val(V1(i)), 0)
            Dim N2 As Double = If(i < V2.Length, Val(V2(i)), 0)
            If N2 <> N1 Then
                Compare_Version = (N2 > N1)
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Checks connectivity, downloads versions.ini to the temp folder and reads Version, Infos and
    ''' URL from section RENVANOR.NET. It then deletes the file, compares versions and, if the user
    ''' agrees, downloads the installer and can launch it. Any exception ends in an error box.
    ''' </summary>
    Sub verifierMaj()
        Try

            Dim NonUtilise As Integer = 0

            ' Win32NT uses the wininet connection check; other platforms use
            ' My.Computer.Network.IsAvailable. The flags written into NonUtilise are not read.
            If If(Environment.OSVersion.Platform = PlatformID.Win32NT, InternetGetConnectedState(NonUtilise, 0) <> 0, My.Computer.Network.IsAvailable) Then

                ' The returned text is not checked here. The three reads and the Kill below all
                ' use the file at this path.
                download_file(My.Settings.Update_Uri, GetTempDir_Windows & "versions.ini")
                Dim ValNouvelleVersion As String = INI_Charger(GetTempDir_Windows & "versions.ini", "RENVANOR.NET", "Version")
                Dim ValInfos As String = INI_Charger(GetTempDir_Windows & "versions.ini", "RENVANOR.NET", "Infos")
                Dim ValLienUrl As String = INI_Charger(GetTempDir_Windows & "versions.ini", "RENVANOR.NET", "URL")
                ' The deletion must come after all three reads, since they each read the file.
                Kill(GetTempDir_Windows & "versions.ini")


                ' The "Version " prefix does not affect the result, because Compare_Version keeps
                ' only digits and dots.
                If Compare_Version(String.Format("Version {0}", My.Application.Info.Version.ToString), ValNouvelleVersion) = True Then

                    Dim Reponse As Integer = MsgBox("Vous disposez actuellement de la version : " + String.Format("Version {0}", My.Application.Info.Version.ToString) + vbCrLf + vbCrLf _
                                                    + "Une nouvelle version du logiciel est disponible :" + vbCrLf _
                                                    + "Il s'agit de la version " + ValNouvelleVersion + vbCrLf + vbCrLf _
                                                    + "Les nouveautés de cette version :" + vbCrLf _
                                                    + ValInfos + vbCrLf + vbCrLf _
                                                    + "Souhaitez-vous télécharger cette nouvelle version ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)

                    If Reponse = vbYes Then
                        ' Clears any earlier installer at the same path before the new download.
                        IO.File.Delete(GetTempDir_Windows & "Renvanor.net.exe")
                        Dim Resultat As String = download_file(ValLienUrl, GetTempDir_Windows & "Renvanor.net.exe")
                        ' The flag, not the returned text, decides between the error box and the
                        ' completion box.
                        If Not m_TelechargementReussi Then
                            MessageBox.Show(Resultat, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                        MessageBox.Show(Resultat, "Téléchargement Terminé", MessageBoxButtons.OK)
                        If MessageBox.Show("Voulez vous installez le logiciel", "Installation", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
                            ' Launches the downloaded installer. Choosing Cancel skips the launch,
                            ' and the sub still ends at Exit Sub.
                            Shell(GetTempDir_Windows & "Renvanor.net.exe")
                        End If
                        Exit Sub
                    End If
                Else
                    MessageBox.Show("Vous disposez de la dernière version", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Else
                MessageBox.Show("Connexion à internet non disponible" & Environment.NewLine & "Impossible de vérifier l'existence de mises à jour", "Alerte", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch myerror As Exception
            ' Catches failures from the downloads, the file deletions and the launch, and shows
            ' their message.
            MessageBox.Show(myerror.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub


End Module

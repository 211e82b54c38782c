' Stand-in for the separate updater AutoUpdate.exe. Arguments: "Program.exe|<repository>|<manifest>|<user>".
' Downloads every file that the manifest's INSTALLDIR tree lists from the repository into this
' folder, then starts the program again.
Module AutoUpdate
    Dim Repository As String
    Dim Client As New WebClient
    ' The program's folder; a "\" in the path that started this process separates folders too.
    ReadOnly Folder As String = Path.GetDirectoryName(GetType(AutoUpdate).Assembly.Location.Replace("\"c, Path.DirectorySeparatorChar))

    Sub Main(Args As String())
        Dim w = String.Join(" ", Args).Split("|"c)
        Repository = w(1)
        Dim Manifest As New XmlDocument
        Manifest.LoadXml(Client.DownloadString(Repository & w(2)))
        Download(Manifest.DocumentElement, "")
        Process.Start(New ProcessStartInfo(Path.Combine(Folder, w(0))) With {.UseShellExecute = False, .WorkingDirectory = Folder})
    End Sub

    Sub Download(Node As XmlNode, SubPath As String)
        For Each e As XmlElement In Node.ChildNodes.OfType(Of XmlElement)
            If e.HasAttribute("name") Then
                Directory.CreateDirectory(Path.Combine(Folder, SubPath))
                Client.DownloadFile(Repository & SubPath & e.GetAttribute("name"), Path.Combine(Folder, SubPath, e.GetAttribute("name")))
            Else
                Download(e, SubPath & e.Name & "/")
            End If
        Next
    End Sub
End Module

Imports System
Imports System.Windows.Forms
Imports System.IO
Imports System.Security
Imports System.Xml
Partial Public Class UpdatesFrm
    ''' <summary>
    ''' Set from the first pipe-separated field in DoWork, which is the product name followed by
    ''' ".exe".
    ''' </summary>
    Friend ExeFile As String
    ''' <summary>
    ''' RemoteUri and ManifestFile are joined with no separator to form the download address, so the
    ''' repository URL must end with its own path separator.
    ''' </summary>
    Dim RemoteUri, Key, ManifestFile, UserID, CommandLine As String
    ''' <summary>
    ''' Written by the worker thread in DoWork and read in RunWorkerCompleted, which runs only after
    ''' DoWork has returned, so no locking is needed.
    ''' </summary>
    Dim nUpdates As Integer
    Dim ServiceMain As IServiceMain

    ''' <summary>
    ''' This catch covers only starting the worker. Exceptions thrown inside DoWork reach
    ''' RunWorkerCompleted through e.Error.
    ''' </summary>
    Private Sub ActualizacionesDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            Cursor = Cursors.WaitCursor
            StartWorker()

        Catch ex As Exception
            MessageBox.Show(Util.GetResxMessage("UpdateFrmErrorQueryingUpdates") & vbLf + ex.Message,
            Util.GetResxMessage("AppMessage"), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub


    Private WithEvents BackgroundWorker1 As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' The IsBusy guard is needed because RunWorkerAsync throws InvalidOperationException if the
    ''' worker is already running.
    ''' </summary>
    Public Sub StartWorker()
        If BackgroundWorker1.IsBusy Then
            Return
        End If

        BackgroundWorker1.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Runs off the UI thread. It downloads the manifest, then counts the files that need updating.
    ''' The rethrow is what makes a failure visible as e.Error.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Try
            ServiceMain = New ServiceMain
            CurrentRepositoyUrl = ServiceMain.GetCurrentRepositoyUrl()

            Dim p_LoggedUser As String = "user"
            ' Builds the same string that OK_Button_Click passes to AutoUpdate.exe, so the parsed
            ' fields match what the updater receives. For product App it splits into App.exe, the
            ' repository URL, ServerManifest.xml and user. A "|" inside the URL would shift these
            ' fields.
            Dim par As String = Application.ProductName & ".exe|" & CurrentRepositoyUrl & "|ServerManifest.xml|" & p_LoggedUser
            Dim w() As String = Split(par, "|")
            ExeFile = w(0)
            RemoteUri = w(1)
            ManifestFile = w(2)
            UserID = w(3)

            CommandLine = Command()

            ' Exits the process with code 1. Only an empty repository URL can trigger this,
            ' because the other two fields always carry fixed text.
            If ExeFile = "" Or RemoteUri = "" Or ManifestFile = "" Then
                Environment.Exit(1)
            End If

            Using wc As New Net.WebClient
                ' Overwrites any earlier copy in the startup folder. The next lines read that
                ' local copy.
                wc.DownloadFile(RemoteUri + ManifestFile, Application.StartupPath & "\" & ManifestFile)
            End Using

            Dim xmlDoc As New XmlDocument
            xmlDoc.Load(Application.StartupPath & "\" & ManifestFile)

            nUpdates = 0
            ' The absolute path matches only a root element named INSTALLDIR. With any other root
            ' the count stays 0 and "no updates" is shown.
            For Each xNode As XmlNode In xmlDoc.SelectNodes("/INSTALLDIR")
                nUpdates += GetCountFilesForUpdate(xmlDoc, xNode, String.Empty)
            Next xNode
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Runs on the UI thread, so the cursor and controls can be changed here.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Try
            Cursor = Cursors.Default
            ' A failed check is shown as such, not as "no updates".
            If e.Error IsNot Nothing Then
                LblProcess.Text = Util.GetResxMessage("UpdateFrmErrorQueryingUpdates")
                MessageBox.Show(LblProcess.Text & vbLf + e.Error.Message,
                Util.GetResxMessage("AppMessage"), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Return
            End If
            ' Picks the singular or plural message. For counts above one, nUpdates fills the {0}
            ' placeholder.
            Using rsxr As New System.Resources.ResXResourceSet(My.Resources.langFile)
                If nUpdates = 0 Then
                    LblProcess.Text = rsxr.GetString("UpdatesFrmNoUpdatesAvailable")
                ElseIf nUpdates = 1 Then
                    LblProcess.Text = rsxr.GetString("UpdatesFrmThereIsAnUpdateAvailable")
                Else
                    LblProcess.Text = String.Format(rsxr.GetString("UpdateFrmThereAreNUpgradeAvailable"), nUpdates)
                End If
                If nUpdates <> 0 Then
                    OK_Button.Visible = True
                End If
            End Using

        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Starts AutoUpdate.exe from the startup folder with the same four fields, then ends this
    ''' process at once with exit code 1 instead of closing the form.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            ' Comenzando el proceso
            Dim myProcessStartInfo As New ProcessStartInfo(Application.StartupPath & "\AutoUpdate.exe")
            Dim p_LoggedUser As String = "user"
            Dim par As String = Application.ProductName & ".exe|" & CurrentRepositoyUrl & "|ServerManifest.xml|" & p_LoggedUser
            myProcessStartInfo.Arguments = par
            myProcessStartInfo.UseShellExecute = False
            System.Diagnostics.Process.Start(myProcessStartInfo)
            Environment.Exit(1)
        Catch ex As Exception
            MessageBox.Show(Util.GetResxMessage("UpdateFrmErrorInstallingUpdates") & vbLf + ex.Message,
            Util.GetResxMessage("AppMessage"), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    ''' <summary>
    ''' Walks the manifest recursively. A child with attributes is a file entry, and a child without
    ''' attributes but with children is a folder. Each level appends its element name and "\" to
    ''' Path, and INSTALLDIR is replaced by the startup folder. For example, file a.dll inside lib
    ''' resolves to StartupPath\lib\a.dll.
    ''' </summary>
    Private Function GetCountFilesForUpdate(ByRef xmlDoc As XmlDocument, ByRef NodeRoot As XmlNode, ByVal Path As String) As Integer
        Dim CountFiles As Integer = 0
        If NodeRoot.HasChildNodes Then
            For Each xElement As XmlNode In NodeRoot.ChildNodes
                If xElement.Attributes.Count > 0 Then
                    ' File entries must carry name, version and lastmodified. A missing one makes
                    ' GetNamedItem return Nothing, and the resulting exception ends the check
                    ' through DoWork.
                    Dim fName As String = xElement.Attributes.GetNamedItem("name").Value
                    Dim fVers As String = xElement.Attributes.GetNamedItem("version").Value
                    Dim fMod As String = xElement.Attributes.GetNamedItem("lastmodified").Value

                    Dim flgUpdate As Boolean = False
                    Dim filePath As String = (Path & NodeRoot.LocalName & "\").Replace("INSTALLDIR", Application.StartupPath) & fName
                    ' CDate parses with the current culture. DateTime.Compare ignores Kind, so
                    ' this date is compared as if it were UTC.
                    Dim fDate As Date = CDate(fMod)
                    Dim FileExists As Boolean = File.Exists(filePath)

                    ' A missing file always counts. Otherwise a newer manifest version counts, and
                    ' if the version is not newer, a newer manifest date still counts.
                    If (Not FileExists) Then
                        flgUpdate = True
                    Else
                        If fVers <> "" Then
                            Dim versInfo As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(filePath)
                            Dim vers As String = GetVersion(fVers)
                            flgUpdate = (vers > GetVersion(versInfo.FileMajorPart & "." & versInfo.FileMinorPart & "." & versInfo.FileBuildPart & "." & versInfo.FilePrivatePart))
                            If (Not flgUpdate) Then
                                flgUpdate = (DateTime.Compare(fDate, File.GetLastWriteTimeUtc(filePath)) > 0)
                            End If
                        Else
                            flgUpdate = (DateTime.Compare(fDate, File.GetLastWriteTimeUtc(filePath)) > 0)
                        End If
                    End If
                    If (flgUpdate) Then

                        CountFiles += 1
                    End If


                ElseIf xElement.HasChildNodes Then
                    ' Folder element: its file count is added under the extended path.
                    CountFiles += GetCountFilesForUpdate(xmlDoc, xElement, Path & NodeRoot.LocalName & "\")
                End If
            Next xElement
        End If
        Return CountFiles
    End Function

    ''' <summary>
    ''' Counts every node without children under NodeRoot, whether or not the file exists locally.
    ''' </summary>
    Private Function GetCountFiles(ByRef xmlDoc As XmlDocument, ByRef NodeRoot As XmlNode, ByVal Path As String) As Integer
        Dim CountFiles As Integer = 0
        If NodeRoot.HasChildNodes Then
            For Each xElement As XmlNode In NodeRoot.ChildNodes
                If xElement.HasChildNodes Then
                    CountFiles += GetCountFiles(xmlDoc, xElement, Path & NodeRoot.LocalName & "\")
                Else
                    CountFiles += 1
                End If
            Next xElement
        End If
        Return CountFiles
    End Function

    ''' <summary>
    ''' Commas are treated as dots, and at least four parts are required or indexing fails. Each
    ''' part is truncated to an integer and padded to five digits, so "2,1,0,15" gives
    ''' 00002000010000000015. A part above 99999 widens its field and breaks the ordering.
    ''' </summary>
    Private Function GetVersion(ByVal Version As String) As String
        Dim s() As String
        s = Split(Version.Replace(",", "."), ".")
        Return String.Format("{0:00000}{1:00000}{2:00000}{3:00000}", Int(s(0)), Int(s(1)), Int(s(2)), Int(s(3)))
    End Function


End Class

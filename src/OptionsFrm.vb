' Lets the user choose one node from a locally stored node list and makes it the application's
' active connection. The constructor builds an empty string-typed table with the node columns.
' Initialize calls GetInfoNodesHttp, makes the node file readable, loads it into that table and
' binds the table to the combo box, preselecting the node named in the current settings. Saving
' copies the chosen row into the in-memory settings, rewrites a config file under the user's
' application-data folder, passes it to EncryptFile and then calls LoadConnection. The combo box
' is empty until Initialize has bound the table, so saving depends on it having run.
Imports System.IO
Imports System.Xml
Imports System.Configuration
Imports CCLControls
Imports System.Text

Public Class OptionsFrm
    Dim ServiceMain As IServiceMain = New ServiceMain()

    Dim _Consulta As String = String.Empty


    Private dtNodes As DataTable = Nothing
    Private ctx As SWSecure.SecurityContext = Nothing

    Sub New(ByRef ctx As SWSecure.SecurityContext)
        ' Llamada necesaria para el Diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Me.LblTitle.Text = "Opciones"
        Me.ctx = ctx
        Me.Text = "Opciones"

        ' DataTable.ReadXml only fills rows whose element names match the table name and column
        ' names, so "NodesDesktop" and these column names must match the node file. Every column
        ' is a String, so NodePort is kept and written back as text.
        dtNodes = New DataTable("NodesDesktop")
        dtNodes.Columns.Add("NodeCode", GetType(String))
        dtNodes.Columns.Add("NodeName", GetType(String))
        dtNodes.Columns.Add("NodeProtocol", GetType(String))
        dtNodes.Columns.Add("NodeHost", GetType(String))
        dtNodes.Columns.Add("NodePort", GetType(String))
        dtNodes.Columns.Add("NodeServer", GetType(String))
        dtNodes.Columns.Add("NodeServiceName", GetType(String))
        dtNodes.Columns.Add("NodeSid", GetType(String))
        dtNodes.Columns.Add("NodeUserName", GetType(String))
        dtNodes.Columns.Add("NodePassword", GetType(String))
    End Sub

    ''' <summary>
    ''' Errors are reported to the user here and not rethrown, so the Try in OptionsFrm_Load does
    ''' not see failures from reading the node file.
    ''' </summary>
    Public Sub Initialize()
        Dim Decrypted As Boolean = False
        Try
            GetInfoNodesHttp()
            ' The node list is stored protected. It is made readable before ReadXml parses it and
            ' protected again in Finally, also when reading it fails.
            DecryptFile(System.IO.Directory.GetCurrentDirectory() & "\" & NodesInfo, System.IO.Directory.GetCurrentDirectory() & "\" & NodesInfo + "_Mod")
            ' The flag is set only after DecryptFile returns, so if decrypting throws, Finally
            ' does not call EncryptFile on a file that was never made readable.
            Decrypted = True


            Dim filePath As String = System.IO.Directory.GetCurrentDirectory() & "\" & NodesInfo

            dtNodes.ReadXml(filePath)

            ' NodeName is both the shown text and the value, so the saved setting on the next line
            ' selects a node by its name, trimmed first.
            cmbNodes.DisplayMember = "NodeName"
            cmbNodes.ValueMember = "NodeName"
            cmbNodes.DataSource = dtNodes

            cmbNodes.SelectedValue = AppConfiguration.Settings("NodeName").Trim()

        Catch ex As Exception
            CCLControls.CCLUtilidades.ShowError(ex.Message)
        Finally
            If Decrypted Then EncryptFile(System.IO.Directory.GetCurrentDirectory() & "\" & NodesInfo, System.IO.Directory.GetCurrentDirectory() & "\" & NodesInfo + "_Mod")
        End Try

    End Sub

    Private Sub OptionsFrm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try

            Initialize()

        Catch ex As Exception
            CCLControls.CCLUtilidades.ShowError(ex.Message)
        End Try

    End Sub

    Private Sub BtnClose_Click(sender As System.Object, e As System.EventArgs) Handles BtnClose.Click
        Me.Close()

    End Sub

    Private Sub BtnSave_Click(sender As System.Object, e As System.EventArgs) Handles BtnSave.Click
        Try
            Dim row As DataRow = Nothing

            ' SelectedIndex is -1 when no node is selected, for example when the list is empty. In
            ' that case nothing is written and the user is alerted.
            If cmbNodes.SelectedIndex > -1 Then
                ' The items are DataRowView objects because the data source is a DataTable, so the
                ' cast reaches the underlying row with every node column.
                row = DirectCast(cmbNodes.SelectedItem, DataRowView).Row

                Using langFile As Resources.ResXResourceSet = New Resources.ResXResourceSet(My.Resources.langFile)

                    ' Button2 is the default button, so pressing Enter on the confirmation does
                    ' not pick the first button.
                    If CCLControls.CCLUtilidades.Confirmacion(langFile.GetString("OptionsFrmConfirmSave"), MessageBoxDefaultButton.Button2) Then
                        ' Only eight values are copied into the in-memory settings. NodeUserName
                        ' and NodePassword go only into the file written below.
                        AppConfiguration.Settings("NodeCode") = row("NodeCode").ToString.Trim
                        AppConfiguration.Settings("NodeName") = row("NodeName").ToString.Trim
                        AppConfiguration.Settings("NodeProtocol") = row("NodeProtocol").ToString.Trim
                        AppConfiguration.Settings("NodeHost") = row("NodeHost").ToString.Trim
                        AppConfiguration.Settings("NodePort") = row("NodePort").ToString.Trim
                        AppConfiguration.Settings("NodeServer") = row("NodeServer").ToString.Trim
                        AppConfiguration.Settings("NodeServiceName") = row("NodeServiceName").ToString.Trim
                        AppConfiguration.Settings("NodeSid") = row("NodeSid").ToString.Trim

                        ' The file lives in the per-user ApplicationData folder under a subfolder
                        ' named after the product. The folder is created if it is missing, so the
                        ' StreamWriter below can open the file.
                        AppDataDirectory = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\" & Application.ProductName

                        If System.IO.Directory.Exists(AppDataDirectory) = False Then System.IO.Directory.CreateDirectory(AppDataDirectory)
                        AppConfigFile = Path.Combine(AppDataDirectory, "appSigware.config")
                        If System.IO.File.Exists(AppConfigFile) Then System.IO.File.Delete(AppConfigFile)

                        ' The XML is built line by line. Each node value passes through
                        ' SecurityElement.Escape, so a value containing & or a quote cannot break
                        ' an attribute. For example, a&b is written as a&amp;b. The first three
                        ' keys are written unescaped from their current values.
                        Using outFile As New StreamWriter(AppConfigFile)
                            outFile.WriteLine("<?xml version=" & ControlChars.Quote & "1.0" & ControlChars.Quote & " encoding=" & ControlChars.Quote & "utf-8" & ControlChars.Quote & " ?>")
                            outFile.WriteLine("<configuration>")

                            outFile.WriteLine("<appSettings>")
                            outFile.WriteLine("<add key=" + ControlChars.Quote & "AppSettingsKeyValidated" + ControlChars.Quote & " value=" & ControlChars.Quote & AppSettingsKeyValidated & ControlChars.Quote & "/>")
                            outFile.WriteLine("<add key=" & ControlChars.Quote & "NodesFile" & ControlChars.Quote & " value=" & ControlChars.Quote & NodesFile & ControlChars.Quote & "/>")
                            outFile.WriteLine("<add key=" & ControlChars.Quote & "MetadataEntityFile" & ControlChars.Quote & " value=" & ControlChars.Quote & NodeMetadataEntityFile & ControlChars.Quote & "/>")

                            outFile.WriteLine("<add key=" + ControlChars.Quote & "NodeCode" + ControlChars.Quote & " value=" & ControlChars.Quote & Security.SecurityElement.Escape(row("NodeCode").ToString.Trim) & ControlChars.Quote & "/>")
                            outFile.WriteLine("<add key=" + ControlChars.Quote & "NodeName" + ControlChars.Quote & " value=" & ControlChars.Quote & Security.SecurityElement.Escape(row("NodeName").ToString.Trim) & ControlChars.Quote & "/>")
                            outFile.WriteLine("<add key=" + ControlChars.Quote & "NodeProtocol" + ControlChars.Quote & " value=" & ControlChars.Quote & Security.SecurityElement.Escape(row("NodeProtocol").ToString.Trim) & ControlChars.Quote & "/>")
                            outFile.WriteLine("<add key=" + ControlChars.Quote & "NodeHost" + ControlChars.Quote & " value=" & ControlChars.Quote & Security.SecurityElement.Escape(row("NodeHost").ToString.Trim) & ControlChars.Quote & "/>")
                            outFile.WriteLine("<add key=" + ControlChars.Quote & "NodePort" + ControlChars.Quote & " value=" & ControlChars.Quote & Security.SecurityElement.Escape(row("NodePort").ToString.Trim) & ControlChars.Quote & "/>")
                            outFile.WriteLine("<add key=" + ControlChars.Quote & "NodeServer" + ControlChars.Quote & " value=" & ControlChars.Quote & Security.SecurityElement.Escape(row("NodeServer").ToString.Trim) & ControlChars.Quote & "/>")
                            outFile.WriteLine("<add key=" + ControlChars.Quote & "NodeServiceName" + ControlChars.Quote & " value=" & ControlChars.Quote & Security.SecurityElement.Escape(row("NodeServiceName").ToString.Trim) & ControlChars.Quote & "/>")
                            outFile.WriteLine("<add key=" + ControlChars.Quote & "NodeSid" + ControlChars.Quote & " value=" & ControlChars.Quote & Security.SecurityElement.Escape(row("NodeSid").ToString.Trim) & ControlChars.Quote & "/>")
                            outFile.WriteLine("<add key=" + ControlChars.Quote & "NodeUserName" + ControlChars.Quote & " value=" & ControlChars.Quote & Security.SecurityElement.Escape(row("NodeUserName").ToString.Trim) & ControlChars.Quote & "/>")
                            outFile.WriteLine("<add key=" + ControlChars.Quote & "NodePassword" + ControlChars.Quote & " value=" & ControlChars.Quote & Security.SecurityElement.Escape(row("NodePassword").ToString.Trim) & ControlChars.Quote & "/>")

                            outFile.WriteLine("</appSettings>")
                            outFile.WriteLine("</configuration>")
                        End Using
                        ' EncryptFile runs only after the Using block has closed the writer, so
                        ' the complete file has been flushed to disk. LoadConnection(True) runs
                        ' last, after both the settings and the file hold the new node.
                        EncryptFile(AppConfigFile, AppConfigFileOut)

                        LoadConnection(True)
                    End If

                End Using
            Else
                CCLControls.CCLUtilidades.ShowAlert("Es necesario seleccionar un nodo")
            End If

        Catch ex As Exception
            ' This path passes the whole exception to ShowError, while Initialize and
            ' OptionsFrm_Load pass only its message.
            CCLControls.CCLUtilidades.ShowError(ex)
        End Try
    End Sub

End Class

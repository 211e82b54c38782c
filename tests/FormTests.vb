''' <summary>
''' Drives the forms as a user would, using timers that click buttons while the forms run their own
''' message loops, and checks what they show and the files they leave. The start test runs
''' Globals.Main end to end. The options tests load the node list and save or refuse a node. The
''' update test serves manifests from a local folder. Each test that changes shared state puts it
''' back so later tests start on the same node.
''' </summary>
Public Class FormTests
    Inherits NodeTests

    ''' <summary>
    ''' The label keeps this text while the check runs, and the tests wait until it changes.
    ''' </summary>
    Const Searching = "Buscando actualizaciones..."

    <Fact> Sub StartShowsUpdatesThenOptionsAndTheirButtonsCloseThem()
        Dim Seen As New List(Of String)
        ' Main blocks inside ShowDialog and then Application.Run, so only a timer ticking in those
        ' loops can read and close the forms.
        Dim t As New Timer With {.Interval = 200, .Enabled = True}
        AddHandler t.Tick, Sub()
                               ' ToList copies the open forms first, because clicking a button
                               ' closes a form and changes OpenForms during the loop.
                               For Each f In Application.OpenForms.OfType(Of UpdatesFrm).Where(Function(o) o.LblProcess.Text <> Searching).ToList
                                   Seen.Add(f.LblProcess.Text)
                                   f.Cancel_Button.PerformClick()
                               Next
                               For Each f In Application.OpenForms.OfType(Of OptionsFrm).ToList
                                   Seen.Add(f.cmbNodes.Text)
                                   f.BtnClose.PerformClick()
                               Next
                           End Sub
        Globals.Main()
        t.Dispose()
        ' One entry per form, in start order: the update label, then the node that the options
        ' combo shows.
        Assert.Equal({"Hay una actualización disponible.", "Nodo local"}, Seen)
    End Sub

    Function ShowOptions() As OptionsFrm
        Dim f As New OptionsFrm(New SWSecure.SecurityContext)
        f.Show()
        Return f
    End Function

    <Fact> Sub NodeListFillsTheComboAndSelectsTheSavedNode()
        AppConfiguration.Settings("NodeName") = "Nodo pruebas"
        Using f = ShowOptions()
            Assert.Equal({"Nodo local", "Nodo pruebas"}, f.cmbNodes.Items.Cast(Of DataRowView).Select(Function(r) r("NodeName").ToString))
            ' The saved NodeName picks the second item, index 1.
            Assert.Equal(1, f.cmbNodes.SelectedIndex)
        End Using
        AppConfiguration.Settings("NodeName") = "Nodo local"
        ' The node list is kept protected in the working folder, also when reading it fails.
        Assert.ThrowsAny(Of Xml.XmlException)(Function() XDocument.Load(NodesInfo))
        AppConfiguration.Settings.Remove("NodeName")
        ShowOptions().Dispose()
        AppConfiguration.Settings("NodeName") = "Nodo local"
        ' With no saved node name the form shows an error box, which the base class answers and
        ' records by its caption.
        Assert.Equal("Error", Answered)
        Assert.ThrowsAny(Of Xml.XmlException)(Function() XDocument.Load(NodesInfo))
    End Sub

    <Fact> Sub UnreachableNodeListShowsTheError()
        ' Port 9 is not listening. The next test's constructor reloads NodesFile from the
        ' settings.
        NodesFile = "http://127.0.0.1:9/NodesDesktop.xml"
        Using f = ShowOptions()
            Assert.Equal("Error", Answered)
            Assert.Equal(0, f.cmbNodes.Items.Count)
        End Using
    End Sub

    <Fact> Sub SaveOnYesWritesTheProtectedConfigAndConnectsToTheChosenNode()
        Exec("CREATE DATABASE IF NOT EXISTS belnozo_pruebas")
        ' A second database with its own repository URL lets GetCurrentRepositoyUrl show which
        ' node ContextMain is connected to.
        Exec("CREATE OR REPLACE TABLE belnozo_pruebas.TRP_REPOSITORIES SELECT 1 REP_ID, @v REP_URL, 'S' REP_CURRENT", "http://pruebas/")
        File.Delete(AppConfigFile)
        Using f = ShowOptions()
            Try
                f.cmbNodes.SelectedIndex = 1
                AnswerWith = "No"
                f.BtnSave.PerformClick()
                Assert.Equal("Confirmación", Answered)
                ' Answering No writes nothing.
                Assert.False(File.Exists(AppConfigFile))
                AnswerWith = "Yes"
                f.BtnSave.PerformClick()
                Assert.ThrowsAny(Of Xml.XmlException)(Function() XDocument.Load(AppConfigFile))
                Assert.Equal("http://pruebas/", New ServiceMain().GetCurrentRepositoyUrl())
                ' A new start reads the saved node over the defaults (its NodeSid holds &, < and quotes).
                AppConfiguration.Settings("NodeServiceName") = "belnozo"
                LoadConnection(True)
                ' Still the second database's URL, so LoadConnection took the node from the saved
                ' config and not from the setting just changed.
                Assert.Equal("http://pruebas/", New ServiceMain().GetCurrentRepositoyUrl())
            Finally
                ' Restores the first node and removes the config so later tests start on the
                ' default node.
                f.cmbNodes.SelectedIndex = 0
                AnswerWith = "Yes"
                f.BtnSave.PerformClick()
                File.Delete(AppConfigFile)
            End Try
        End Using
    End Sub

    <Fact> Sub SaveWithNoNodeChosenAlertsAndWritesNothing()
        File.Delete(AppConfigFile)
        Using f = ShowOptions()
            f.cmbNodes.SelectedIndex = -1
            f.BtnSave.PerformClick()
            Assert.Equal("Aviso", Answered)
            Assert.False(File.Exists(AppConfigFile))
        End Using
    End Sub

    <Fact> Sub CheckCountsTheFilesToUpdate()
        Dim Repo = Path.Combine(Path.GetTempPath(), "BelnoZoRepo") & "/"
        Directory.CreateDirectory(Repo)
        Dim Check = Function(Manifest As XElement) As String
                        File.Delete(Repo & "ServerManifest.xml")
                        ' With Nothing the manifest is absent, so the check must fail.
                        Manifest?.Save(Repo & "ServerManifest.xml")
                        Using f As New UpdatesFrm
                            f.Show()
                            ' A 30-second limit keeps a check that never finishes from hanging the
                            ' test. DoEvents lets the form work meanwhile.
                            Dim Limit = Now.AddSeconds(30)
                            Do While f.LblProcess.Text = Searching AndAlso Now < Limit
                                Application.DoEvents()
                            Loop
                            ' Appends " Instalar" when the OK button shows, so one string checks
                            ' both the label and the button.
                            Return f.LblProcess.Text & If(f.OK_Button.Visible, " Instalar", "")
                        End Using
                    End Function
        Dim Old = "2000-01-01 00:00:00"
        Exec("UPDATE TRP_REPOSITORIES SET REP_URL = @v", "file://" & Repo)
        ' Started from another working folder.
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Try
            Assert.Equal("Error al consultar las actualizaciones.", Check(Nothing))
            Assert.Equal("BelnoZo", Answered)
            Assert.Equal("No hay actualizaciones disponibles.", Check(<INSTALLDIR><f name="BelnoZo.exe" version="1.0.0.0" lastmodified=<%= Old %>/></INSTALLDIR>))
            Assert.Equal("Hay una actualización disponible. Instalar", Check(<INSTALLDIR><f name="Falta.txt" version="" lastmodified=<%= Old %>/></INSTALLDIR>))
            ' Each entry is expected to count: one file is missing, one has a higher version and
            ' one a later lastmodified. The earlier case with the same version and an old date
            ' counts none.
            Assert.Equal("Hay 3 actualizaciones disponibles. Instalar", Check(
                <INSTALLDIR>
                    <f name="Falta.txt" version="" lastmodified=<%= Old %>/>
                    <f name="BelnoZo.exe" version="9.0.0.0" lastmodified=<%= Old %>/>
                    <f name="BelnoZo.exe.config" version="" lastmodified="2100-01-01 00:00:00"/>
                </INSTALLDIR>))
        Finally
            ' Restores the working folder and the repository URL that other tests rely on.
            Directory.SetCurrentDirectory(Application.StartupPath)
            Exec("UPDATE TRP_REPOSITORIES SET REP_URL = @v", "http://127.0.0.1:8089/")
        End Try
    End Sub
End Class

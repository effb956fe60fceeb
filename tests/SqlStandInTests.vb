Imports System.IO
Imports P2A2021

Public Class SqlStandInTests

    ' The navigation data's bulk insert (FlightData.BulkInsert: KeepIdentity, columns mapped by name),
    ' given the navigation database's own connection string, writes the rows through the SQL Server
    ' stand-in into that database.
    <Fact>
    Public Sub BulkInsertWritesTheRowsIntoTheNavigationDatabase()
        Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
            Try
                Dim links As New List(Of AirspaceATCController) From {
                    New AirspaceATCController With {.Airspace_Id = 90000, .ATCController_Id = 7},
                    New AirspaceATCController With {.Airspace_Id = 90000, .ATCController_Id = 9}}
                FlightData.BulkInsert(db.Database.Connection.ConnectionString, "AirspaceATCController", links)
                Assert.Equal({7, 9}, db.Database.SqlQuery(Of Integer)("SELECT ATCController_Id FROM AirspaceATCController WHERE Airspace_Id = 90000 ORDER BY 1"))
            Finally
                db.Database.ExecuteSqlCommand("DELETE FROM AirspaceATCController WHERE Airspace_Id = 90000")
            End Try
        End Using
    End Sub

    ' The import's clean-up SQL names its table with SQL Server's schema (frmTaxiwayGateMnt.ReadCenters.vb)
    ' and runs through Entity Framework on the navigation database.
    <Fact>
    Public Sub DboQualifiedDeleteRunsThroughEntityFramework()
        Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
            db.BoundaryPoints.Add(New BoundaryPoint With {.AirspaceId = 90000})
            db.SaveChanges()
            Assert.True(db.Database.ExecuteSqlCommand("delete From dbo.BoundaryPoints where AirspaceId NOT in (select Id from Airspaces)") >= 1)
            Assert.False(db.BoundaryPoints.AsNoTracking.Any(Function(b) b.AirspaceId = 90000))
            Assert.True(db.BoundaryPoints.AsNoTracking.Any())
        End Using
    End Sub

    ' In the grammar manager a phrase is added and saved, a grammar file chosen, copied in and saved to
    ' the grammar database (a bulk copy); opened again, the phrase data holds the phrase and the
    ' grammar database the grammar.
    <Fact>
    Public Sub GrammarManagerSavesThePhraseAndTheGrammar()
        Const phrase = "request taxi to the fuel pumps"
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim grammarFile = Path.Combine(folder, "Fuel.grxml")
        File.WriteAllText(grammarFile, "<grammar version=""1.0"" xml:lang=""en-US"" root=""fuel"" xmlns=""http://www.w3.org/2001/06/grammar"">" &
                          "<rule id=""fuel"" scope=""public""><item>" & phrase & "</item></rule></grammar>")
        Dim phraseData = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Pilot2ATC", "GrammarData.xml")
        Dim oldPhraseData = If(File.Exists(phraseData), File.ReadAllText(phraseData), Nothing)
        RunWithin(60,
            Sub()
                Try
                    Using f As New frmGrammarMgr
                        f.Show()
                        f.btnAddPhrase.PerformClick()
                        f.txtSelectedPhrase.Text = phrase
                        f.txtSelectedPhrase.DataBindings("Text").WriteValue()
                        f.btnSaveAddedPhrase.PerformClick()
                        AnswerOpenFileDialog(grammarFile)
                        f.btnGRXMLFileBrwse.PerformClick()
                        f.btnCopyGrammar.PerformClick()
                        f.btnSaveGrammar.PerformClick()
                    End Using
                    Using f As New frmGrammarMgr
                        f.Show()
                        Assert.Contains(New GrmrDataMgr().GrmrDataItems, Function(g) g.Phrase = phrase)
                        Using cn As New SqlClient.SqlConnection(f.CreateLocalDBGrmrConnStr("\Pilot2ATC.mdf")), cmd = cn.CreateCommand
                            cn.Open()
                            cmd.CommandText = "SELECT ID, Grammar FROM GrammarData"
                            Using r = cmd.ExecuteReader
                                Assert.True(r.Read())
                                Assert.Equal(1, r.GetInt32(0))
                                Assert.Contains(phrase, r.GetString(1))
                                Assert.False(r.Read())
                            End Using
                        End Using
                    End Using
                Finally
                    If oldPhraseData Is Nothing Then File.Delete(phraseData) Else File.WriteAllText(phraseData, oldPhraseData)
                    Directory.Delete(folder, True)
                End Try
            End Sub)
    End Sub

    ' The main window's start-up backs up the navigation database (the file that stands for its .mdf)
    ' into the program's Data\P2A2021Lib folder; the SQL Server service it stops and starts is not there.
    <Fact>
    Public Sub StartUpBacksUpTheNavigationDatabase()
        Dim backupFolder = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Data", "P2A2021Lib")
        Dim backup = Path.Combine(backupFolder, "P2A2021Lib_Base.sqlite")
        File.Delete(backup)
        Try
            RunWithin(60,
                Sub()
                    Try
                        Using main As New frmP2AMain
                            main.Show()
                            Application.DoEvents()
                        End Using
                    Finally
                        If gSim IsNot Nothing Then gSim.ShutDown()
                        gSim = Nothing
                    End Try
                End Sub)
            Dim navData = P2ASQLite.SQLiteFiles.SQLiteFileFor(FlightData.BaseDBFileName)
            Assert.Equal(File.ReadAllBytes(navData).Length, File.ReadAllBytes(backup).Length)
        Finally
            File.Delete(backup)
        End Try
    End Sub

    ''' <summary>Chooses the file in the next open-file dialog, as a user would, and confirms it.</summary>
    Private Shared Sub AnswerOpenFileDialog(fileName As String)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick,
            Sub()
                Dim dlg = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(d) d.Text = "Open")
                If dlg Is Nothing Then Return
                t.Dispose()
                ChooseFile(dlg, fileName)
            End Sub
        t.Start()
    End Sub
End Class

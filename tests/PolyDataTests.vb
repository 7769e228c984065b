Imports Response = PolyData.PolyData.SaveResponse

' Each call a program makes, through the library as the program joins it, then the rules those calls rest on.
Public Class PolyDataTests
    Implements IClassFixture(Of StandIn)
    ''' <summary>
    ''' The fixture instance is shared by every test in the class, and parallel runs are disabled,
    ''' so the tests take turns on one database and data one test writes is seen by the next.
    ''' </summary>
    Private ReadOnly S As StandIn
    Private ReadOnly Pd As PolyData.PolyData

    ''' <summary>
    ''' xUnit builds the StandIn once for the class and hands that same instance to each test
    ''' instance, so Pd here is the sa connection it opened.
    ''' </summary>
    Public Sub New(ByVal S As StandIn)
        Me.S = S
        Pd = S.Pd
    End Sub

    ''' <summary>
    ''' Every single-value check goes through this helper, which returns Nothing rather than DBNull
    ''' when the query yields no row.
    ''' </summary>
    Private Function Scalar(ByVal SQL As String) As Object
        Return Pd.GetDataScalar(SQL, False, False)
    End Function

    <Fact>
    Public Sub ConnectsFromConnectionString()
        ' The connection string names sa, yet the library reports the database user dbo, with dbo
        ' also as domain; the login is not a Windows login, so WinCnx is False.
        Assert.Equal("127.0.0.1," & S.Port, Pd.Server)
        Assert.Equal("TEST", Pd.DataBase)
        Assert.Equal("dbo", Pd.User)
        Assert.Equal("dbo", Pd.Domain)
        Assert.Equal("secret", Pd.PassWord)
        Assert.False(Pd.WinCnx)
        Assert.False(Pd.ExportDataForbidden)
    End Sub

    <Fact>
    Public Sub RoleMemberGetsRoleAsDomain()
        ' As sa, bob joins role COMPTA and gets a settings row with export forbidden set to 1; the
        ' role and the row stay in the shared database afterwards.
        Pd.ExecuteQuery("CREATE ROLE COMPTA; ALTER ROLE COMPTA ADD MEMBER bob; INSERT UTILISATEUR_RENSEIGNEMENTS(UTILISATEUR, EXPORT_DONNEES_INTERDIT) VALUES ('bob', 1)", True, 0)
        ' bob logs in with the same password as every user in ConnectionString; his domain comes
        ' from his role, not from his name.
        Dim Bob As PolyData.PolyData = S.Connect("bob")
        Assert.Equal("bob", Bob.User)
        Assert.Equal("COMPTA", Bob.Domain)
        Assert.True(Bob.ExportDataForbidden)
    End Sub

    <Fact>
    Public Sub ConnectsFromServerAndDatabase()
        ' The five-argument constructor takes server, database, login and password directly, and
        ' sa again maps to user dbo.
        Dim P As PolyData.PolyData = S.Connect(Function() New PolyData.PolyData("127.0.0.1," & S.Port, "TEST", "sa", "secret", False))
        Assert.Equal("dbo", P.User)
        Assert.Equal("TEST", P.DataBase)
        Assert.Equal("secret", P.PassWord)
    End Sub

    <Fact>
    Public Sub ConnectsThroughDialogThenAutomatically()
        ' Saved connection values under the library's registry key are cleared, so the first
        ' construction from an empty string must ask through the SQLConnect dialog.
        For Each Name As String In Pd.SubKey.GetValueNames()
            Pd.SubKey.DeleteValue(Name)
        Next
        ' The answer is queued before the constructor, which shows the dialog and waits for it;
        ' ChkAutoLoad saves the settings for later connections.
        Dim Dialog = Dialogs.Answer("SQLConnect", Sub(F)
                                                      Dialogs.Find(Of TextBox)(F, "TxtServer").Text = "127.0.0.1," & S.Port
                                                      Dialogs.Find(Of TextBox)(F, "TxtDataBase").Text = "TEST"
                                                      Dialogs.Find(Of TextBox)(F, "TxtUser").Text = "sa"
                                                      Dialogs.Find(Of TextBox)(F, "TxtPassword").Text = "secret"
                                                      Dialogs.Find(Of CheckBox)(F, "ChkTactile").Checked = True
                                                      Dialogs.Find(Of CheckBox)(F, "ChkAutoLoad").Checked = True
                                                      Dialogs.Click(F, "Ok")
                                                  End Sub)
        Dim First As PolyData.PolyData = S.Connect(Function() New PolyData.PolyData(""))
        Assert.True(Dialog.IsCompleted)
        Assert.Equal("TEST", First.DataBase)
        Assert.True(First.Tactile)
        Assert.False(First.LowDebit)
        ' Shown stays False only if the second construction reads the saved settings and never
        ' opens the dialog; Tactile coming back True shows the checkbox was stored too.
        Dim Shown As Boolean = False
        Dialogs.Answer("SQLConnect", Sub(F)
                                         Shown = True
                                         Dialogs.Click(F, "Ok")
                                     End Sub)
        Dim Second As PolyData.PolyData = S.Connect(Function() New PolyData.PolyData(""))
        Assert.False(Shown)
        Assert.Equal("dbo", Second.User)
        Assert.True(Second.Tactile)
    End Sub

    <Fact>
    Public Sub LicenceDialogKeepsOkDisabledForAWrongKey()
        ' Both flags start True so the checks prove that Ok was disabled for a wrong numeric key
        ' and for a non-numeric one; BtnDemo then closes the dialog.
        Dim Id As String = Nothing, WrongKey As Boolean = True, NotANumber As Boolean = True
        Dim Check = Dialogs.Answer("GetSecurity", Sub(F)
                                                      Id = Dialogs.Find(Of TextBox)(F, "TxtSecurityCode").Text
                                                      Dialogs.Find(Of TextBox)(F, "TxtKey").Text = "12345678"
                                                      WrongKey = Dialogs.Find(Of Button)(F, "Ok").Enabled
                                                      Dialogs.Find(Of TextBox)(F, "TxtKey").Text = "abc"
                                                      NotANumber = Dialogs.Find(Of Button)(F, "Ok").Enabled
                                                      Dialogs.Click(F, "BtnDemo")
                                                  End Sub)
        ' The connection is built directly rather than through S.Connect, because this test
        ' answers the licence dialog itself; Wait then surfaces any timeout from the answering
        ' task.
        Dim P As New PolyData.PolyData(S.ConnectionString("sa"))
        Check.Wait()
        Assert.Matches("^\d{5}-\d{5}-\d{5}$", Id)
        Assert.False(WrongKey)
        Assert.False(NotANumber)
        Assert.Equal("dbo", P.User)
    End Sub

    <Fact>
    Public Sub GetDataReadsATable()
        ' The filter matches Martin (QTE 2) and Durand (QTE 3); ordered by QTE descending, Durand
        ' comes first, and the last argument keeps a single row. TableMain carries the source
        ' table, with ID as its key.
        Dim Dt As DataTable = Pd.GetData("CLIENT", "QTE >= 2 AND ID <= 3", "QTE DESC", 1)
        Assert.Equal(1, Dt.Rows.Count)
        Assert.Equal("Durand", Dt.Rows(0)("NOM"))
        Assert.Equal("ID", CType(Dt.ExtendedProperties("TableMain"), DataTable).PrimaryKey.Single().ColumnName)
    End Sub

    <Fact>
    Public Sub GetDataQueryTiesColumnsToTableMain()
        ' The lower-case name still finds Dupont. The alias C is kept, the renamed column
        ' NOM_CLIENT points back to NOM, and ID becomes the key. The two WHERE builders both use
        ' it: one with the alias and no brackets, the other bracketed without the alias.
        Dim Dt As DataTable = Pd.GetDataQuery("SELECT C.ID, C.NOM AS NOM_CLIENT, C.MONTANT FROM CLIENT C WHERE C.NOM = 'dupont'", "CLIENT")
        Assert.Equal(10.5D, CDec(Dt.Rows(0)("MONTANT")))
        Assert.Equal("C", Dt.ExtendedProperties("Alias"))
        Assert.Equal("NOM", Dt.Columns("NOM_CLIENT").ExtendedProperties("ColumnName"))
        Assert.Same(Dt.Columns("ID"), Dt.PrimaryKey.Single())
        Assert.Equal("C.ID=1 ", Pd.GetSQLPrimary(Dt.Rows(0), False, False))
        Assert.Equal(" WHERE [ID] = 1", Pd.GetPrimaryWhere(Dt.Rows(0)))
    End Sub

    <Fact>
    Public Sub RunningTotals()
        ' Columns named polydata_cumul_ or polydata_cumulz_ plus a column name are filled by the
        ' library. For QTE 1, 2, 3 the forward sums are 1, 3, 6, and the sums taken back from the
        ' last row are 6, 5, 3.
        Dim Dt As DataTable = Pd.GetDataQuery("SELECT ID, QTE, 0 AS polydata_cumul_QTE, 0 AS polydata_cumulz_QTE FROM CLIENT WHERE ID <= 3 ORDER BY ID")
        Assert.Equal({1, 3, 6}, Dt.Rows.Cast(Of DataRow).Select(Function(R) CInt(R("polydata_cumul_QTE"))))
        Assert.Equal({6, 5, 3}, Dt.Rows.Cast(Of DataRow).Select(Function(R) CInt(R("polydata_cumulz_QTE"))))
    End Sub

    <Fact>
    Public Sub NothingIfZeroStructureOnlyAndGivenTable()
        ' The positional flags, as the checks show: the third warns by message box, the fourth
        ' returns structure only (no rows, all five CLIENT columns), and the fifth gives Nothing
        ' when no row comes back.
        Assert.Null(Pd.GetDataQuery("SELECT * FROM CLIENT WHERE 1 = 0", Nothing, True, False, True))
        Dim Struct As DataTable = Pd.GetDataQuery("SELECT * FROM CLIENT", Nothing, True, True, False)
        Assert.Equal(0, Struct.Rows.Count)
        Assert.Equal(5, Struct.Columns.Count)
        Dim Given As New DataTable
        ' A passed table is filled and returned as the same instance; filling it a second time
        ' still leaves three rows, so a refill replaces its rows rather than appending to them.
        Assert.Same(Given, Pd.GetDataQuery("SELECT * FROM CLIENT WHERE ID <= 3", "CLIENT", True, False, False, Given))
        Pd.GetDataQuery("SELECT * FROM CLIENT WHERE ID <= 3", "CLIENT", True, False, False, Given)
        Assert.Equal(3, Given.Rows.Count)
    End Sub

    <Fact>
    Public Sub SqlErrorRaisesEventOrWarns()
        Dim Errors As New List(Of String)
        ' SQLError fires on each failure. With the third argument False no box shows; with True a
        ' box captioned PolyData also appears, answered No here.
        AddHandler Pd.SQLError, Sub(M) Errors.Add(M)
        Assert.Null(Pd.GetDataQuery("SELECT * FROM NOPE", Nothing, False))
        Assert.Single(Errors)
        Dim Box = Dialogs.AnswerMessage(DialogResult.No)
        Assert.Null(Pd.GetDataQuery("SELECT * FROM NOPE", Nothing, True))
        Assert.Equal("PolyData", Box.Result)
        Assert.Equal(2, Errors.Count)
    End Sub

    <Fact>
    Public Sub GetDataScalar()
        ' The count comes back as a Long, not an Integer.
        Assert.Equal(3L, Scalar("SELECT COUNT(*) FROM CLIENT WHERE ID <= 3"))
        Assert.Null(Scalar("SELECT NOM FROM CLIENT WHERE 1 = 0"))
    End Sub

    <Fact>
    Public Sub ExecuteQueryRunsOrWritesDisconnectData()
        Pd.ExecuteQuery("UPDATE CLIENT SET NE_LE = '2000-01-02' WHERE ID = 2", True, 0)
        Assert.Equal(New Date(2000, 1, 2), Scalar("SELECT NE_LE FROM CLIENT WHERE ID = 2"))
        Dim Xml As String = Application.StartupPath & "\DisconnectData.xml"
        ' The file is removed first so the Contains check sees only this run's queries.
        File.Delete(Xml)
        ' While Disconnected is set, ExecuteQuery appends the query to DisconnectData.xml in the
        ' startup folder instead of running it, so client 2 still exists afterwards.
        Pd.Disconnected = True
        Pd.ExecuteQuery("DELETE CLIENT WHERE ID = 2", True, 0)
        Pd.Disconnected = False
        Assert.Contains("<Query>DELETE CLIENT WHERE ID = 2</Query>", File.ReadAllText(Xml))
        Assert.Equal(1L, Scalar("SELECT COUNT(*) FROM CLIENT WHERE ID = 2"))
        File.Delete(Xml)
    End Sub

    <Fact>
    Public Sub SaveDatarowInsertsUpdatesDeletes()
        ' A filter that matches nothing gives an empty table that still has CLIENT's schema and
        ' TableMain, so new rows can be saved from it.
        Dim Dt As DataTable = Pd.GetData("CLIENT", "1 = 0")
        Dim Dr As DataRow = Dt.NewRow()
        Dr("NOM") = "Bernard"
        Dr("QTE") = 4
        Dr("MONTANT") = 1.5D
        Dt.Rows.Add(Dr)
        ' After the insert, the identity value lands in Dr("ID"), which the Where text below
        ' relies on.
        Assert.Equal(Response.Ok, Pd.SaveDatarow(Dr))
        Dim Where As String = " FROM CLIENT WHERE ID = " & Dr("ID")
        Assert.Equal("Bernard", Scalar("SELECT NOM" & Where))
        ' A save accepts the row's changes, so saving again without edits answers UnChanged.
        Assert.Equal(Response.UnChanged, Pd.SaveDatarow(Dr))
        Dr("QTE") = 5
        Dr("MONTANT") = 2.5D
        ' The column list limits the update to QTE: QTE becomes 5, while MONTANT stays 1.5 in the
        ' database though the row holds 2.5.
        Assert.Equal(Response.Ok, Pd.SaveDatarow(Dr, False, 0, "QTE"))
        Assert.Equal(5, Scalar("SELECT QTE" & Where))
        Assert.Equal(1.5D, CDec(Scalar("SELECT MONTANT" & Where)))
        Dr("NOM") = "Bernardin"
        ' This save updates NOM, yet MONTANT stays 1.5, so the 2.5 left in the row is not written
        ' again.
        Assert.Equal(Response.Ok, Pd.SaveDatarow(Dr))
        Assert.Equal("Bernardin", Scalar("SELECT NOM" & Where))
        Assert.Equal(1.5D, CDec(Scalar("SELECT MONTANT" & Where)))
        Dr.Delete()
        ' A deleted row is saved as a delete, and the scalar then finds no row.
        Assert.Equal(Response.Ok, Pd.SaveDatarow(Dr))
        Assert.Null(Scalar("SELECT NOM" & Where))
    End Sub

    <Fact>
    Public Sub SaveDatarowAnswers()
        ' Each case answers with its own code: Nothing, a row never added to its table, a table
        ' read without a main table name, and a table whose source has no primary key.
        Assert.Equal(Response.DrNothing, Pd.SaveDatarow(Nothing))
        Dim Dt As DataTable = Pd.GetData("CLIENT", "ID = 1")
        Assert.Equal(Response.Detached, Pd.SaveDatarow(Dt.NewRow()))
        Dim NoMain As DataTable = Pd.GetDataQuery("SELECT * FROM CLIENT")
        NoMain.Rows(0)("QTE") = 9
        Assert.Equal(Response.NoTableMain, Pd.SaveDatarow(NoMain.Rows(0)))
        Dim NoKey As DataTable = Pd.GetData("SANS_CLE")
        NoKey.Rows.Add("x")
        Assert.Equal(Response.NoPrimaryKey, Pd.SaveDatarow(NoKey.Rows(0)))
    End Sub

    <Fact>
    Public Sub SqlErrorMessages()
        ' Dup repeats Dupont, breaking NOM's UNIQUE rule. The True argument shows the server error
        ' in a box whose caption names the kind of failure.
        Dim Dt As DataTable = Pd.GetData("CLIENT", "ID = 1")
        Dim Dup As DataRow = Dt.NewRow()
        Dup("NOM") = "Dupont"
        Dt.Rows.Add(Dup)
        Dim Box = Dialogs.AnswerMessage(DialogResult.OK)
        Assert.Equal(Response.SQLError, Pd.SaveDatarow(Dup, True))
        Assert.Equal("Tentative doublon détecté", Box.Result)
        ' Client 1 is still referenced by order 1, so the delete fails as an orphan attempt.
        Dt.Rows(0).Delete()
        Box = Dialogs.AnswerMessage(DialogResult.OK)
        Assert.Equal(Response.SQLError, Pd.SaveDatarow(Dt.Rows(0), True))
        Assert.Equal("Tentative orphelin détecté", Box.Result)
    End Sub

    <Fact>
    Public Sub ExecuteProcedure()
        ' Both procedures go into the shared database and stay there.
        Pd.ExecuteQuery("CREATE PROCEDURE PU_MONTANT @Nom NVARCHAR(50), @Montant DECIMAL(18,2) AS UPDATE CLIENT SET MONTANT = @Montant WHERE NOM = @Nom", True, 0)
        Pd.ExecuteQuery("CREATE PROCEDURE PS_CLIENT @Nom NVARCHAR(50) AS SELECT * FROM CLIENT WHERE NOM = @Nom", True, 0)
        Pd.ExecuteProcedure("PU_MONTANT", {New SqlParameter("@Nom", "Martin"), New SqlParameter("@Montant", 42.5D)})
        Dim Dt As New DataTable
        ' With a DataTable as third argument, the procedure's result set is loaded into it; the
        ' update above must run first for 42.5 to show.
        Pd.ExecuteProcedure("PS_CLIENT", {New SqlParameter("@Nom", "Martin")}, Dt)
        Assert.Equal(42.5D, CDec(Dt.Rows.Cast(Of DataRow).Single()("MONTANT")))
    End Sub

    <Fact>
    Public Sub GetDate()
        ' The server runs on the same machine, so its clock is expected within a minute of Now.
        Assert.InRange(Pd.GetDate(), Now.AddMinutes(-1), Now.AddMinutes(1))
    End Sub

    <Fact>
    Public Sub GetParameterCreatesTheMissingOne()
        ' A missing parameter is created with the given default, and that default comes back as
        ' passed. The next read returns the stored value as text and ignores the new default.
        Assert.Equal(42, Pd.GetParameter("DELAI", 42))
        Assert.Equal("42", Pd.GetParameter("DELAI", 7))
    End Sub

    <Fact>
    Public Sub SaveConfigAndGetConfig()
        Pd.SaveConfig("COULEUR", "Bleu")
        Assert.Equal("Bleu", Pd.GetConfig("COULEUR"))
        ' Saving Nothing clears the value, and reading it back then gives Nothing.
        Pd.SaveConfig("COULEUR", Nothing)
        Assert.Null(Pd.GetConfig("COULEUR"))
    End Sub

    <Fact>
    Public Sub InsertTraceOnlyWithShiftAndAlt()
        ' Without Shift and Alt held, InsertTrace records nothing.
        Pd.InsertTrace("SELECT 1", Now, Now)
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM SYS_TRACE"))
        ' The user holds Shift and Alt in a window of the program.
        Using F As New Form With {.Text = "Trace"}
            F.Show()
            Try
                ' An external tool focuses the Trace window and holds the keys down. The loop then
                ' pumps messages for up to ten seconds until the modifiers read Shift plus Alt.
                Process.Start("xdotool", "search --sync --name ^Trace$ windowfocus --sync keydown shift keydown alt").WaitForExit()
                Dim Deadline As Date = Now.AddSeconds(10)
                While Control.ModifierKeys <> (Keys.Shift Or Keys.Alt) And Now < Deadline
                    Application.DoEvents()
                End While
                Pd.InsertTrace("SELECT 'l''essai'", Now, Now)
            Finally
                ' The keys are released even on failure, so later tests don't run with them held.
                Process.Start("xdotool", "keyup alt keyup shift").WaitForExit()
            End Try
        End Using
        ' The doubled quote is stored as written, and only this one trace row is expected.
        Assert.Equal("SELECT 'l''essai'", Scalar("SELECT SQL FROM SYS_TRACE"))
    End Sub

    <Fact>
    Public Sub SaveXml()
        ' Saving twice to the same file overwrites it, so the read-back finds the edited name
        ' under a table named CLIENT.
        Dim FileName As String = Path.GetTempFileName()
        Dim Dt As DataTable = Pd.GetData("CLIENT", "ID = 1")
        Pd.SaveXml(Dt, FileName)
        Dt.Rows(0)("NOM") = "Dupond"
        Pd.SaveXml(Dt, FileName)
        Dim Ds As New DataSet
        Ds.ReadXml(FileName)
        Assert.Equal("Dupond", Ds.Tables("CLIENT").Rows(0)("NOM"))
        File.Delete(FileName)
    End Sub

    <Fact>
    Public Sub PrototypeData()
        Dim Dt As DataTable = Pd.GetData("CLIENT", "ID = 1")
        ' With True, a string becomes a LIKE prefix match with its quote doubled, and numbers get
        ' a leading = and a dot for decimals. A Byte without the flag is just its digits, a
        ' Boolean with it is " = 1", and the row overload gives a quoted literal.
        Assert.Equal("LIKE 'l''a%'", Pd.PrototypeData(Dt.Columns("NOM"), "l'a", True))
        Assert.Equal("'l''a'", Pd.PrototypeData(Dt.Rows(0), "NOM", "l'a"))
        Assert.Equal("=5", Pd.PrototypeData(Dt.Columns("QTE"), 5, True))
        Assert.Equal("=10.5", Pd.PrototypeData(Dt.Columns("MONTANT"), 10.5D, True))
        Assert.Equal("2", Pd.PrototypeData(New DataColumn("B", GetType(Byte)), CByte(2)))
        Assert.Equal(" = 1", Pd.PrototypeData(New DataColumn("B", GetType(Boolean)), True, True))
    End Sub

    <Fact>
    Public Sub Messages()
        ' PolyMessage returns the button pressed and uses its second argument as caption.
        ' Translate returns the text unchanged here, and IsNull swaps DBNull for the fallback.
        Dim Box = Dialogs.AnswerMessage(DialogResult.OK)
        Assert.Equal(DialogResult.OK, Pd.PolyMessage("Bonjour", "Titre"))
        Assert.Equal("Titre", Box.Result)
        Assert.Equal("Bonjour", Pd.Translate("Bonjour"))
        Assert.Equal(0, Pd.IsNull(DBNull.Value, 0))
    End Sub

    <Fact>
    Public Sub PasswordDialog()
        ' Pwd_Form is shown modally: its masked text box Mt takes the password, and BtnApply
        ' closes it with OK and exposes the text through Pwd.
        Dim F As New PolyData.Pwd_Form
        Dialogs.Answer("Pwd_Form", Sub(Form)
                                       Dialogs.Find(Of MaskedTextBox)(Form, "Mt").Text = "secret"
                                       Dialogs.Click(Form, "BtnApply")
                                   End Sub)
        Assert.Equal(DialogResult.OK, F.ShowDialog())
        Assert.Equal("secret", F.Pwd)
    End Sub
End Class

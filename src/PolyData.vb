Option Compare Text

Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Data.SqlTypes

Partial Public Class PolyData
#Region "Property"
    ''' <summary>
    ''' Set only when the constructor receives an empty connection string. It stays Nothing
    ''' otherwise, and that is what decides whether the dialog's flags are copied at the end of the
    ''' constructor.
    ''' </summary>
    Private WithEvents _ConnectDialog As SQLConnect
    Private _ConnectionString As String
    Private _Server As String
    Private _DataBase As String
    Private _User As String
    Private _Password As String
    ''' <summary>
    ''' True when the connection string contains the exact text "Integrated Security=SSPI".
    ''' String.Contains is case-sensitive, unlike the = comparisons under Option Compare Text.
    ''' </summary>
    Private _Win_Connection As Boolean
    ''' <summary>
    ''' Either "dbo", or the first custom database role the current user belongs to. It stays
    ''' Nothing when no such role matches.
    ''' </summary>
    Private _Domain As String
    Private _DtConfig As DataTable 'To fill by the developper
    Private _StopEvt As Boolean
    Private _RowCount As Integer
    ''' <summary>
    ''' Cache of schema-only tables keyed by table name. GetTableMain fills it, and the DsMain
    ''' property exposes it.
    ''' </summary>
    Private _DsMain As New DataSet
    ''' <summary>
    ''' Registry key opened (and created if absent) under a fixed vendor key in HKEY_CURRENT_USER,
    ''' named after the program folder. When the "DataDirectory" domain value is empty or unset, the
    ''' whole startup path is used with slashes turned into spaces, so C:\App\Bin becomes "C: App
    ''' Bin". Otherwise a truncated form of the startup path is used. The field initializer runs
    ''' before the constructor body, so the key is ready when it is handed to the dialog's LoadData.
    ''' </summary>
    Private _SubKey As RegistryKey = Registry.CurrentUser.CreateSubKey("VELBETOR Informatique").CreateSubKey(If(AppDomain.CurrentDomain.GetData("DataDirectory") = "", Application.StartupPath.Replace("\", " ").Replace("/", " "), Application.StartupPath.Substring(0, Application.StartupPath.LastIndexOf("\") - 1).Replace("\", " ")))
    Private _Disconnected As Boolean
    Private _LowDebit As Boolean
    Private _Tactile As Boolean
    Private _Demo As Boolean = False
    Private _ExportDataForbidden As Boolean = False
    Private NbRetry As Short = 0

    ''' <summary>
    ''' While this is Nothing, Translate hands every word back unchanged.
    ''' </summary>
    Private DtTranslate As DataTable
#End Region
#Region "Event"
    ''' <summary>
    ''' Raised by GetColumnName when the main table cannot be found in a query's FROM list.
    ''' </summary>
    Public Event Message(ByVal Message As String)
    ''' <summary>
    ''' Raised by PrototypeData, ExecuteProcedure and DataQueryErrorMessage so that callers can log
    ''' errors without a message box.
    ''' </summary>
    Public Event SQLError(ByVal Message As String)
    ''' <summary>
    ''' Outcome codes returned by SaveDatarow.
    ''' </summary>
    Public Enum SaveResponse
        UnChanged
        SQLError
        StopEvt
        DrNothing
        NoTableMain
        Detached
        NoPrimaryKey
        Ok
    End Enum

#End Region
#Region "public"
    ''' <summary>
    ''' Builds a connection string from its parts and hands it to the string constructor, so both
    ''' paths share the same setup.
    ''' </summary>
    Public Sub New(ByVal Server As String, _
            ByVal Database As String, _
            ByVal UserName As String, _
            ByVal Password As String, IntegratedSecurity As Boolean)

        ' In VB an empty string equals Nothing, so an empty password leaves the password key out
        ' entirely. Example: server SRV, database DB, user u, no password, no integrated security
        ' gives "data source=SRV;initial catalog=DB;persist security info=True;user
        ' id=u;workstation id=<machine>;packet size=4096".
        Me.New(IIf(IntegratedSecurity, "Integrated Security=SSPI;", "") + "data source=" + Server + ";initial catalog=" + Database + ";persist security info=True;user id=" + UserName + ";workstation id=" + System.Environment.MachineName + ";packet size=4096" + IIf(Password = Nothing, "", ";password=" + Password))

    End Sub

    ''' <summary>
    ''' Resolves the connection string, either from the argument or from the connection dialog. It
    ''' then reads the server, database, user, role and export flag by querying the server, so the
    ''' database must be reachable before this returns.
    ''' </summary>
    Public Sub New(ByVal BaseConnectionString As String)
        ' A Nothing argument also equals "" here, so it takes the dialog path too.
        If BaseConnectionString = "" Then '1er cas
            _ConnectDialog = New SQLConnect 'Constructeur
            _ConnectDialog.LoadData(_SubKey)
            ' When the dialog reports AutoLoad, no prompt is shown and its ConnectionString is
            ' used exactly as LoadData left it.
            If Not _ConnectDialog.AutoLoad Then
                Do
                    ' Cancelling the dialog ends the whole process rather than leaving a
                    ' half-built object. An OK with an empty connection string shows the dialog
                    ' again.
                    If _ConnectDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Application.Exit() : Process.GetCurrentProcess.Kill() : Exit Sub
                Loop While _ConnectDialog.ConnectionString = ""
            End If 'Ensuite les différentes connections
            _ConnectionString = _ConnectDialog.ConnectionString
        Else
            _ConnectionString = BaseConnectionString
        End If


        ' The connection is never opened here. It only parses DataSource and Database out of the
        ' string.
        Dim Sc As New SqlConnection(_ConnectionString)

        _Server = Sc.DataSource
        _DataBase = Sc.Database
        ' USER_NAME() gives the database user name as the server sees it. For a Windows login this
        ' can differ from the user id in the string.
        _User = GetDataScalar("SELECT USER_NAME()", False, False)
        _Win_Connection = ConnnectionString.Contains("Integrated Security=SSPI")
        ' Option Compare Text makes this comparison case-insensitive.
        If _User = "dbo" Then
            _Domain = _User
        Else
            ' Lists the database roles, leaving out the fixed db_ roles and public. The first role
            ' for which IS_MEMBER returns 1 becomes the domain. A NULL result is mapped to 0 and
            ' so counts as not a member.
            For Each Dr As DataRow In GetDataQuery("SELECT Name FROM sysusers WHERE ISSQLROLE = 1 AND Name NOT LIKE 'db_%' AND Name <> 'Public'").Rows
                If IsNull(GetDataScalar("SELECT IS_MEMBER('" + Dr.Item("Name").ToString.Replace("'", "''") + "')", False, False), 0) = 1 Then
                    _Domain = Dr.Item("Name")
                    Exit For
                End If
            Next

        End If
        ' With an explicit connection string these four flags keep their defaults of False.
        If _ConnectDialog IsNot Nothing Then
            _Disconnected = _ConnectDialog.Disconnected
            _LowDebit = _ConnectDialog.LowDebit
            _Tactile = _ConnectDialog.Tactile
            _Demo = _ConnectDialog.Demo
        End If
        'Continuer la connection
        GlobalFunction.TestKey(Me)
        ' A missing row or a NULL value both come back as False.
        _ExportDataForbidden = IsNull(GetDataScalar("SELECT EXPORT_DONNEES_INTERDIT FROM UTILISATEUR_RENSEIGNEMENTS WHERE UTILISATEUR = USER_NAME()", False, False), False)

    End Sub
    ''' <summary>
    ''' Convenience overload. Example: GetData("CLIENT", "ACTIF=1", "NOM", 10) runs "SELECT TOP 10
    ''' * FROM CLIENT WHERE ACTIF=1 ORDER BY NOM". Note that Avertir defaults to False here, while
    ''' the short GetDataQuery overload defaults it to True.
    ''' </summary>
    Public Function GetData(ByVal TableName As String, Optional ByVal RowFilter As String = Nothing, Optional ByVal OrderBy As String = Nothing, Optional ByVal Top_n As Integer = 0, Optional ByVal Avertir As Boolean = False, Optional ByVal StructureOnly As Boolean = False) As DataTable
        Return GetData(TableName, RowFilter, OrderBy, Top_n, Avertir, StructureOnly, False, Nothing)
    End Function
    Public Function GetData(ByVal TableName As String, ByVal RowFilter As String, ByVal OrderBy As String, ByVal Top_n As Integer, ByVal Avertir As Boolean, ByVal StructureOnly As Boolean, ByVal NothingIfZero As Boolean) As DataTable
        Return GetData(TableName, RowFilter, OrderBy, Top_n, Avertir, StructureOnly, NothingIfZero, Nothing)
    End Function
    ''' <summary>
    ''' An empty or Nothing RowFilter or OrderBy drops its clause, because "" = Nothing is True in
    ''' VB. A Top_n of 0 means no TOP clause. TableName is inserted into the SQL text as given and
    ''' is also passed on as the main table name.
    ''' </summary>
    Public Function GetData(ByVal TableName As String, ByVal RowFilter As String, ByVal OrderBy As String, ByVal Top_n As Integer, ByVal Avertir As Boolean, ByVal StructureOnly As Boolean, ByVal NothingIfZero As Boolean, ByVal Table_Name As String) As DataTable
        Dim Select_SQL As String
        '/* Construction de la requete */
        Select_SQL = "SELECT " & IIf(Top_n = 0, "", "TOP " & Top_n.ToString) & " * FROM " & TableName & IIf(RowFilter = Nothing, "", " WHERE " & RowFilter) & IIf(OrderBy = Nothing, "", " ORDER BY " & OrderBy)
        GetData = GetDataQuery(Select_SQL, TableName, Avertir, StructureOnly, NothingIfZero, Nothing, 0, Table_Name)
    End Function
    ''' <summary>
    ''' All GetDataQuery overloads funnel into the eight-argument one, filling in Nothing or 0 for
    ''' the arguments they omit.
    ''' </summary>
    Public Function GetDataQuery(ByVal SQLString As String, ByVal TableMain As String, _
         ByVal Avertir As Boolean, ByVal StructureOnly As Boolean, _
         ByVal NothingIfZero As Boolean, ByVal _Dt As DataTable) As DataTable
        Return GetDataQuery(SQLString, TableMain, Avertir, StructureOnly, NothingIfZero, _Dt, 0, Nothing)
    End Function
    Public Function GetDataQuery(ByVal Ch_Select As String, ByVal TableMain As String, ByVal Avertir As Boolean, ByVal StructureOnly As Boolean, ByVal NothingIfZero As Boolean, ByVal _Dt As DataTable, ByVal TimeOut As Integer) As DataTable
        Return GetDataQuery(Ch_Select, TableMain, Avertir, StructureOnly, NothingIfZero, _Dt, TimeOut, Nothing)
    End Function
    Public Function GetDataQuery(ByVal SQLString As String, Optional ByVal TableMain As String = Nothing, Optional ByVal Avertir As Boolean = True, Optional ByVal StructureOnly As Boolean = False, Optional ByVal NothingIfZero As Boolean = False) As DataTable 'Fontion belle et bonne
        Return GetDataQuery(SQLString, TableMain, Avertir, StructureOnly, NothingIfZero, Nothing, 0, Nothing)

    End Function
    ''' <summary>
    ''' Passes everything except Table_Name on to GetDataQuery2.
    ''' </summary>
    Public Function GetDataQuery(ByVal SQLString As String, ByVal TableMain As String, ByVal Avertir As Boolean, ByVal StructureOnly As Boolean, ByVal NothingIfZero As Boolean, ByVal _Dt As DataTable, ByVal TimeOut As Integer, ByVal Table_Name As String) As DataTable

        Return GetDataQuery2(SQLString, TableMain, Avertir, StructureOnly, NothingIfZero, _Dt, TimeOut)

    End Function

    ''' <summary>
    ''' Returns the schema of a base table (columns, primary key, auto-increment) without any rows.
    ''' The result is cached in _DsMain, so each table name is read from the server only once. On
    ''' failure it returns Nothing and caches nothing, so the next call tries again.
    ''' </summary>
    Private Function GetTableMain(ByVal TableName As String, ByVal Avertir As Boolean) As DataTable
        If _DsMain.Tables.Contains(TableName) Then Return _DsMain.Tables(TableName)
        Dim Sc As New SqlConnection(ConnnectionString)
        ' TOP 0 returns no rows, only the metadata that FillSchema needs.
        Dim SqlCde As New SqlCommand("SELECT TOP 0 * FROM " & TableName, Sc)
        Dim Da As New SqlDataAdapter(SqlCde)
        Dim Dt As New DataTable(TableName)
        Try
            ' The adapter opens and closes the closed connection itself around this call.
            Da.FillSchema(Dt, SchemaType.Mapped)
            _DsMain.Tables.Add(Dt)
            Return Dt
        Catch ex As SqlException
            If Avertir Then PolyMessage(ex.Message, "Polymorphe 2.0", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            If Avertir Then PolyMessage(ex.Message, "Polymorphe 2.0", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Fills running-total columns. A column named polydata_cumul_X accumulates column X from the
    ''' first row down, and polydata_cumulz_X accumulates it from the last row up. The total is
    ''' seeded with the cumul column's own value in row 0. Example: X = 5, 3, 2 with a seed of 0
    ''' gives 5, 8, 10 top-down, or 10, 5, 2 bottom-up.
    ''' </summary>
    Private Sub FillPolyDataCumul(ByVal Dt As DataTable)
        If Dt.Rows.Count > 0 Then
            For Each Dc As DataColumn In Dt.Columns
                If Dc.ColumnName.ToLower.StartsWith("polydata_cumul") Then
                    ' Computed columns from a query can come back read-only, so the flag is
                    ' cleared before writing the totals.
                    Dc.ReadOnly = False
                    Try
                        Dim Cumul As Decimal = CType(Dt.Rows(0).Item(Dc.ColumnName), Decimal)
                        ' The plain prefix is removed first. "polydata_cumul_" does not occur
                        ' inside "polydata_cumulz_", so only the matching prefix is stripped.
                        Dim FieldName As String = Dc.ColumnName.ToLower.Replace("polydata_cumul_", "").Replace("polydata_cumulz_", "")
                        For i As Integer = IIf(Dc.ColumnName.ToLower.StartsWith("polydata_cumulz"), Dt.Rows.Count - 1, 0) To IIf(Dc.ColumnName.ToLower.StartsWith("polydata_cumulz"), 0, Dt.Rows.Count - 1) Step IIf(Dc.ColumnName.ToLower.StartsWith("polydata_cumulz"), -1, 1)
                            ' Reads the Original version of the source value, so the rows must
                            ' have one. An Added row or a DBNull seed throws, and the error is
                            ' shown for that column only.
                            Cumul += IsNull(Dt.Rows(i).Item(FieldName, DataRowVersion.Original), 0)
                            Dt.Rows(i).Item(Dc.ColumnName) = Cumul
                        Next
                    Catch ex As Exception
                        PolyMessage("Erreur dans la colonne cumulée " & Dc.ColumnName & vbNewLine & ex.Message, "Polymorphe 2.0", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                    End Try
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Looks up the column by name on the row's table. An unknown name yields Nothing, which sends
    ''' the value down the quoted-string branch.
    ''' </summary>
    Public Function PrototypeData(ByVal Dr As DataRow, ByVal ColumnName As String, ByVal Data As Object, Optional ByVal WithLike As Boolean = False) As Object
        Return PrototypeData(Dr.Table.Columns(ColumnName), Data, WithLike)
    End Function
    ''' <summary>
    ''' Turns a value into SQL literal text for the column's type. With WithLike it becomes a
    ''' comparison fragment instead: " = 1" for a Boolean, "=5" for a number, or "LIKE 'abc%'" for
    ''' text, which is a prefix match.
    ''' </summary>
    Public Function PrototypeData(ByVal Dc As DataColumn, ByVal Data As Object, Optional ByVal WithLike As Boolean = False) As Object
        Dim Answer As Object
        If Dc Is Nothing Then
            Try
                Answer = "'" & Data.ToString & "'"
                Return Answer
            Catch ex As Exception
                RaiseEvent SQLError(ex.Message)
            End Try
            Answer = "'" & Data.ToString & "'"
        Else
            ' Option Compare Text lets "System.Uint16" and the similar cases match the real type
            ' name "System.UInt16".
            Select Case Dc.DataType.ToString
                Case "System.Boolean"
                    ' SqlBoolean values are tried first. A plain Boolean or DBNull fails that cast
                    ' and is handled in the Catch, so both kinds of input map to "1" or "0", and
                    ' null maps to "0".
                    Try
                        If WithLike Then
                            If (CType(Data, SqlTypes.SqlBoolean)).IsNull Then
                                Answer = " = 0"
                            Else
                                Answer = IIf((CType(Data, SqlTypes.SqlBoolean)).Value, " = 1", " = 0")
                            End If
                        Else
                            If (CType(Data, SqlTypes.SqlBoolean)).IsNull Then
                                Answer = "0"
                            Else
                                Answer = IIf(Data.value = True, "1", "0")
                            End If
                        End If
                    Catch ex As Exception
                        If WithLike Then
                            If IsDBNull(Data) Then
                                Answer = " = 0"
                            ElseIf Data Is Nothing Then
                                Answer = " = 0"
                            ElseIf CType(Data, Boolean) Then
                                Answer = " = 1"
                            Else
                                Answer = " = 0"
                            End If
                        Else
                            If IsDBNull(Data) Then
                                Answer = "0"
                            ElseIf Data Is Nothing Then
                                Answer = "0"
                            ElseIf CType(Data, Boolean) Then
                                Answer = "1"
                            Else
                                Answer = "0"
                            End If
                        End If
                    End Try
                Case "System.Byte", "System.SByte", "System.Int16", "System.Int32", "System.Int64", "System.Single", "System.Double", "System.Uint16", "System.Uint32", "System.Uint64", "System.Decimal"
                    If WithLike Then
                        ' InvariantCulture keeps the decimal point, so 3.5 becomes "3.5" even when
                        ' the current culture writes "3,5".
                        Answer = "=" & Convert.ToString(Data, Globalization.CultureInfo.InvariantCulture)
                    Else
                        Answer = Convert.ToString(Data, Globalization.CultureInfo.InvariantCulture)
                    End If
                Case "System.Byte[]"
                    ' Byte arrays come back as the array itself, not as text.
                    Answer = Data
                Case Else
                    ' Every other type, dates included, goes through ToString under the current
                    ' culture. Single quotes are doubled, so O'Brien becomes 'O''Brien'.
                    If WithLike Then
                        Answer = "LIKE '" & Data.ToString.Replace("'", "''") & "%'"
                    Else
                        ' A null, DBNull or empty string gives the empty literal ''.
                        If IsNull(Data, Nothing) = Nothing Then Answer = "''" Else Answer = "'" & Data.ToString.Replace("'", "''") & "'"
                    End If
            End Select
        End If
        Return Answer
    End Function
    ''' <summary>
    ''' Builds "col=value AND ..." from the primary key of the table stored in the row table's
    ''' "TableMain" extended property, using the row's current values. The row's table must have
    ''' columns with the same names. Any failure, or a deleted or detached row, gives Nothing.
    ''' </summary>
    Public Function GetSQLPrimary(ByVal Dr As DataRow, ByVal WithoutAlias As Boolean, ByVal WithPrimaryKey As Boolean) As String
        Try
            If Dr Is Nothing Then Return Nothing
            If Dr.RowState = DataRowState.Deleted Or Dr.RowState = DataRowState.Detached Then Return Nothing
            If Dr.Table Is Nothing Then Return Nothing
            If Dr.Table.ExtendedProperties("TableMain") Is Nothing Then Return Nothing
            If Not Dr.Table.ExtendedProperties.ContainsKey("TableMain") Then Return Nothing

            Dim Dt As DataTable = Dr.Table.ExtendedProperties("TableMain")
            Dim DcCollec() As DataColumn = Dt.PrimaryKey
            Dim i As Integer
            Dim SQL As String = ""
            For i = 0 To DcCollec.Length - 1
                ' The alias prefix is added only when an "Alias" is recorded and it differs from
                ' the base table name. Example: alias F over table FACTURE with key ID=5 gives
                ' "F.ID=5". WithPrimaryKey prepends "PrimaryKey_" to every term.
                If Not WithoutAlias And (Dr.Table.ExtendedProperties.ContainsKey("Alias")) Then
                    If Not Dr.Table.ExtendedProperties.Item("Alias") = Dt.TableName Then
                        SQL += IIf(WithPrimaryKey, "PrimaryKey_", "") & Dr.Table.ExtendedProperties.Item("Alias") & "." & DcCollec(i).ColumnName & "=" + PrototypeData(Dr, DcCollec(i).ColumnName, Dr.Item(DcCollec(i).ColumnName), False).ToString + " AND "
                    Else
                        SQL += IIf(WithPrimaryKey, "PrimaryKey_", "") & DcCollec(i).ColumnName & "=" + PrototypeData(Dr, DcCollec(i).ColumnName, Dr.Item(DcCollec(i).ColumnName), False).ToString + " AND "
                    End If
                Else
                    SQL += IIf(WithPrimaryKey, "PrimaryKey_", "") & DcCollec(i).ColumnName & "=" + PrototypeData(Dr, DcCollec(i).ColumnName, Dr.Item(DcCollec(i).ColumnName), False).ToString + " AND "
                End If
            Next
            If SQL = Nothing Then Return Nothing
            If SQL.Length > 4 Then SQL = SQL.Remove(SQL.Length - 4, 4) 'pour enlever le and surnuméraire
            Return SQL
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds " WHERE [k1] = v1 AND [k2] = v2" from the main table's key. Rows other than Added use
    ''' their Original values, so a row whose key was edited still targets the stored record. Added
    ''' rows have no Original version, so they use Current.
    ''' </summary>
    Public Function GetPrimaryWhere(ByVal Dr As DataRow) As String
        Try
            Dim SQLWhere As String = " WHERE "
            For Each Dc As DataColumn In Dr.Table.ExtendedProperties.Item("TableMain").PrimaryKey
                SQLWhere &= "[" & Dc.ColumnName & "] = " & PrototypeData(Dc, Dr.Item(Dc.ColumnName, If(Dr.RowState = DataRowState.Added, _
                             DataRowVersion.Current, _
                             DataRowVersion.Original)), False).ToString & " AND "
            Next
            ' Cuts off the trailing " AND ", which is five characters.
            Return SQLWhere.Substring(0, SQLWhere.Length - 5)
        Catch ex As Exception
            PolyMessage(ex.Message & vbNewLine & "Pensez à mettre la colonne de clé primaire dans votre requête", "Polymorphe 2.0", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxDefaultButton.Button1)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Runs a stored procedure. Without Dt the result is not read. With Dt the rows are appended to
    ''' it. A TimeOut of 0 means no time limit. Only SqlException is caught around execution, so a
    ''' failure to open the connection reaches the caller after the Finally block has run.
    ''' </summary>
    Public Sub ExecuteProcedure(ByVal ProcedureName As String, ByVal Parameters() As SqlParameter, Optional ByVal Dt As DataTable = Nothing, Optional ByVal Avertissement As Boolean = False, Optional ByVal TimeOut As Integer = 0)
        Cursor.Current = Cursors.WaitCursor
        Dim Sc As New SqlConnection(ConnnectionString)
        Dim SqlCde As New SqlCommand(ProcedureName, Sc)
        SqlCde.CommandTimeout = TimeOut
        SqlCde.CommandType = CommandType.StoredProcedure
        If Parameters IsNot Nothing Then
            For i As Integer = 0 To Parameters.Length - 1
                Try
                    ' Adding an SqlParameter that still belongs to another command throws. The
                    ' error is either shown or raised, and the loop goes on with the remaining
                    ' parameters.
                    SqlCde.Parameters.Add(Parameters(i))
                Catch ex As Exception
                    If Avertissement Then
                        MsgBox(ex.Message)
                    Else
                        RaiseEvent SQLError(ex.Message)
                    End If
                End Try
            Next
        End If
        Try
            Sc.Open()
            If Dt Is Nothing Then
                Try
                    Dim sdr As SqlDataReader = SqlCde.ExecuteReader
                Catch ex As SqlException
                    If Avertissement Then
                        MsgBox(ex.Message)
                    Else
                        RaiseEvent SQLError(ex.Message)
                    End If
                End Try
            Else
                Dim Da As New SqlDataAdapter(SqlCde)
                Try
                    SqlCde.CommandTimeout = TimeOut
                    Da.Fill(Dt)
                Catch ex As SqlException
                    If Avertissement Then
                        MsgBox(ex.Message)
                    Else
                        RaiseEvent SQLError(ex.Message)
                    End If
                End Try
            End If
        Finally
            ' Runs on every path, so the cursor is restored and the parameters are detached even
            ' after an error.
            Sc.Close()
            SqlCde.Parameters.Clear() 'les paramètres peuvent resservir à un autre appel
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Returns the server's clock, not the local machine's.
    ''' </summary>
    Public Function GetDate() As Date
        Return GetDataScalar("SELECT Getdate()", False, False)
    End Function
    ''' <summary>
    ''' Reads one SYS_PARAMETRE row. With no row and a non-Nothing default, it creates and saves a
    ''' row and returns the default. With one row it returns VALEUR, or the default when VALEUR is
    ''' NULL. In every other case, such as several rows or no row and no default, it returns
    ''' Nothing.
    ''' </summary>
    Public Function GetParameter(ByVal Parametre As String, ByVal Defaut As Object) As Object
        Dim Dt As DataTable = GetDataQuery("SELECT * FROM SYS_PARAMETRE WHERE SYS_PARAMETRE='" & Parametre.Replace("'", "''") & "'", "SYS_PARAMETRE")
        If Dt Is Nothing Then Return Nothing
        If Dt.Rows.Count = 0 And (Defaut IsNot Nothing) Then
            Dim Dr As DataRow = Dt.NewRow
            Dr.Item("SYS_PARAMETRE") = Parametre
            Try
                ' The value is stored as text in VALEUR. If that assignment fails, the object
                ' itself is tried in OBJET. If that fails too, the row is saved without a value.
                Dr.Item("VALEUR") = Defaut.ToString
            Catch ex As Exception
                Try
                    Dr.Item("OBJET") = Defaut
                Catch
                End Try
            End Try
            Dt.Rows.Add(Dr)
            SaveDatarow(Dr, True)
            Return Defaut
        ElseIf Dt.Rows.Count = 1 Then
            Return IsNull(Dt.Rows(0).Item("VALEUR"), Defaut)
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Writes a trace row only while Shift and Alt are both held at the moment of the call. The
    ''' dates are sent as dd/MM/yy text with hundredths of a second.
    ''' </summary>
    Public Sub InsertTrace(ByVal SQL As String, ByVal [DateStart] As DateTime, ByVal DateEnd As DateTime)
        If My.Computer.Keyboard.ShiftKeyDown And My.Computer.Keyboard.AltKeyDown Then 'Le test de key est fait dans lafocntion appelante
            ExecuteQuery("INSERT SYS_TRACE(SQL, DEBUT, FIN) SELECT '" & SQL.Replace("'", "''") & "','" & [DateStart].ToString("dd/MM/yy HH:mm:ss.ff") & "','" & DateEnd.ToString("dd/MM/yy HH:mm:ss.ff") & "'", False, 0)
        End If
    End Sub

    ''' <summary>
    ''' Thin wrapper over SaveDatarow2. The row is passed ByRef, so that call can replace the
    ''' caller's reference.
    ''' </summary>
    Public Function SaveDatarow(ByRef Dr As DataRow, Optional ByVal Avertir As Boolean = False, Optional ByVal Timeout As Integer = 0, Optional ByVal FieldUpdate As String = "") As SaveResponse
        Return SaveDatarow2(Dr, Avertir, Timeout, FieldUpdate)
    End Function
    ''' <summary>
    ''' Appends a Query element holding the given text to DisconnectData.xml in the program folder,
    ''' creating the file with a DisconnectData root if needed. Each call loads and rewrites the
    ''' whole file. InnerText escapes XML special characters.
    ''' </summary>
    Private Sub InsertDisconnectData(ByVal Data As String)
        Dim Path As String = Application.StartupPath & "\DisconnectData.xml"
        Dim XmlDoc As New Xml.XmlDocument
        ' With no resolver, external resources referenced by the file are not fetched when it is
        ' loaded.
        XmlDoc.XmlResolver = Nothing
        Dim RootNode As Xml.XmlNode
        If System.IO.File.Exists(Path) Then
            XmlDoc.Load(Path)
            RootNode = XmlDoc.DocumentElement
        Else
            RootNode = XmlDoc.CreateNode(Xml.XmlNodeType.Element, "DisconnectData", "")
            XmlDoc.AppendChild(RootNode)
        End If
        Dim Query As Xml.XmlNode = XmlDoc.CreateNode(Xml.XmlNodeType.Element, "Query", "")
        Query.InnerText = Data
        RootNode.AppendChild(Query)
        XmlDoc.Save(Path)
    End Sub
    ''' <summary>
    ''' Converts a cell to the matching System.Data.SqlTypes value. A DBNull cell, an unreadable
    ''' version, or an unmapped column type all return a new SqlNullValueException object as a
    ''' marker. It is returned, not thrown, so callers must test for that type.
    ''' </summary>
    Private Function GetSQLType(ByVal Dr As DataRow, ByVal Dc As DataColumn, ByVal Type_Valeur As DataRowVersion) As Object
        Dim Valeur As Object
        Try
            Valeur = IIf((IsDBNull((Dr.Item(Dc.ColumnName, Type_Valeur)))), Nothing, Dr.Item(Dc.ColumnName, Type_Valeur))
        Catch
            Valeur = Nothing
        End Try

        '/* Construction du nom des colonnes a la valeur a remplacer */
        If Valeur Is Nothing Then
            GetSQLType = New System.Data.SqlTypes.SqlNullValueException
        Else
            Select Case Dc.DataType.ToString
                Case "System.String"
                    GetSQLType = New System.Data.SqlTypes.SqlString(CStr(Valeur))
                Case "System.Boolean"
                    GetSQLType = New System.Data.SqlTypes.SqlBoolean(CBool(Valeur))
                Case "System.Byte", "System.SByte"
                    GetSQLType = New System.Data.SqlTypes.SqlByte(CByte(Valeur))
                Case "System.Byte[]"
                    GetSQLType = New System.Data.SqlTypes.SqlBinary(CType(Valeur, Byte()))
                ' Unsigned values are narrowed to the signed type of the same width. A value above
                ' the signed maximum makes the conversion throw OverflowException out of this
                ' function.
                Case "System.Int16", "System.UInt16"
                    GetSQLType = New System.Data.SqlTypes.SqlInt16(CShort(Valeur))
                Case "System.Int32", "System.UInt32"
                    GetSQLType = New System.Data.SqlTypes.SqlInt32(CInt(Valeur))
                Case "System.Int64", "System.UInt64"
                    GetSQLType = New System.Data.SqlTypes.SqlInt64(CLng(Valeur))
                Case "System.Single"
                    GetSQLType = New System.Data.SqlTypes.SqlSingle(CSng(Valeur))
                Case "System.Double"
                    GetSQLType = New System.Data.SqlTypes.SqlDouble(CDbl(Valeur))
                Case "System.Decimal"
                    GetSQLType = New System.Data.SqlTypes.SqlDecimal(CDec(Valeur))
                Case "System.DateTime"
                    GetSQLType = New System.Data.SqlTypes.SqlDateTime(CDate(Valeur))
                Case "System.Guid"
                    Try
                        GetSQLType = New System.Data.SqlTypes.SqlGuid(CType(Valeur, Guid))
                    Catch ex As Exception
                        ' Handles a Guid held as text: the direct cast fails, and SqlGuid parses
                        ' the string instead.
                        GetSQLType = New System.Data.SqlTypes.SqlGuid(Valeur.ToString)
                    End Try
                Case Else
                    GetSQLType = New SqlNullValueException()
            End Select
        End If

    End Function

    ''' <summary>
    ''' Writes the table and its schema to XML so that it can be read back with its column types.
    ''' The default file is Datastore.xml in the program folder.
    ''' </summary>
    Public Sub SaveXml(ByVal Dt As DataTable, Optional ByVal FileName As String = Nothing)
        If FileName = Nothing Then FileName = Application.StartupPath & "\Datastore.xml"
        Dim DsDatastore As New DataSet("Sequoia")
        ' A DataTable can belong to only one DataSet, so a copy is added and the caller's table
        ' keeps its own DataSet.
        DsDatastore.Tables.Add(Dt.Copy)
        Try
            DsDatastore.WriteXml(FileName, XmlWriteMode.WriteSchema)
        Catch ex As Exception
            MsgBox("Erreur dans la création du fichier " & vbCr & ex.Message, MsgBoxStyle.Exclamation, "PolyData")
        End Try
    End Sub


#End Region
#Region "Properties"
    Public ReadOnly Property User As String
        Get
            Return _User
        End Get
    End Property
    ''' <summary>
    ''' Scans the connection string for a "password=" entry, ignoring case, and returns the text
    ''' after it. It returns "" when there is no such entry, as with integrated security.
    ''' </summary>
    Public ReadOnly Property PassWord As String
        Get
            Dim elem As String() = ConnnectionString.Split(";")
            For Each item As String In elem
                If item.ToLower.StartsWith("password=") Then
                    Return item.Substring(9)
                End If
            Next
            Return ""
        End Get
    End Property
    Public ReadOnly Property WinCnx As Boolean
        Get
            Return _Win_Connection
        End Get
    End Property
    Public ReadOnly Property Domain As String
        Get
            Return _Domain
        End Get
    End Property
    Public ReadOnly Property ConnnectionString As String
        Get
            Return _ConnectionString
        End Get
    End Property
    Public ReadOnly Property Server As String
        Get
            Return _Server
        End Get
    End Property
    Public ReadOnly Property DataBase As String
        Get
            Return _DataBase
        End Get
    End Property
    Public Property DtConfig As DataTable
        Get
            Return _DtConfig
        End Get
        Set(ByVal value As DataTable)
            _DtConfig = value
        End Set
    End Property
    Public ReadOnly Property ExportDataForbidden As Boolean
        Get
            Return _ExportDataForbidden
        End Get
    End Property
    Public Property Disconnected As Boolean
        Get
            Return _Disconnected
        End Get
        Set(ByVal value As Boolean)
            _Disconnected = value
        End Set
    End Property
    Public Property LowDebit As Boolean
        Get
            Return _LowDebit
        End Get
        Set(ByVal value As Boolean)
            _LowDebit = value
        End Set
    End Property
    Public Property Tactile As Boolean
        Get
            Return _Tactile
        End Get
        Set(ByVal value As Boolean)
            _Tactile = value
        End Set
    End Property
    Public ReadOnly Property DsMain As DataSet
        Get
            Return _DsMain
        End Get
    End Property
    Public Property Demo As Boolean
        Get
            Return _Demo
        End Get
        Set(ByVal value As Boolean)
            _Demo = value
        End Set
    End Property
    ''' <summary>
    ''' Replacing the key after construction has no effect on the dialog, which already read from
    ''' the original key in the constructor.
    ''' </summary>
    Public Property SubKey As RegistryKey
        Get
            Return _SubKey
        End Get
        Set(ByVal value As RegistryKey)
            _SubKey = value
        End Set
    End Property
    ''' <summary>
    ''' Maps SQL Server error numbers to messages. 2627 is a unique or primary key violation and 547
    ''' is a constraint conflict, such as a referenced row. For any other number the user can copy
    ''' the SQL to the clipboard, with No as the default button. SQLError is raised in every case, 1
    ''' included.
    ''' </summary>
    Public Sub DataQueryErrorMessage(ByVal SQLString As String, ByVal Ex As SqlException, Optional ByVal Complement As String = Nothing)
        Select Case Ex.Number
            Case 1 'pas d'erreur
                MsgBox("Opération réalisée !" & vbNewLine & Complement, MsgBoxStyle.Information, "OK")
            Case 2627
                MsgBox("Ajout impossible !" & vbNewLine & "Entrée déjà existante !" & vbNewLine & Complement, MsgBoxStyle.Exclamation, "Tentative doublon détecté")
            Case 547
                MsgBox("Suppression impossible !" & vbNewLine & "Cet élément est encore lié à d'autres !" & vbNewLine & Complement, MsgBoxStyle.Exclamation, "Tentative orphelin détecté")
            Case Else
                If PolyMessage(Ex.Message & vbLf & "voulez-vous mettre le texte de votre requête dans le presse papier", "PolyData", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Error, System.Windows.Forms.MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then Clipboard.SetDataObject(SQLString)
        End Select
        RaiseEvent SQLError(Ex.Message)
    End Sub
    ''' <summary>
    ''' Maps both DBNull and Nothing to the replacement value. Any other value, including an empty
    ''' string, is returned unchanged.
    ''' </summary>
    Public Function IsNull(ByVal Source As Object, ByVal ReplaceBy As Object) As Object
        If Source Is System.DBNull.Value Then Return ReplaceBy
        If Source Is Nothing Then Return ReplaceBy
        Return Source
    End Function

#End Region


#Region "SQLColumn"
    ''' <summary>
    ''' Parses a SELECT statement to link each result column of Dt to its base-table column through
    ''' the "ColumnName" extended property. It records the main table's alias as "Alias" and, if Dt
    ''' has no key yet, builds Dt's primary key from the base table's key.
    ''' Dt.ExtendedProperties("TableMain") must already hold the schema table, and Dt.TableName must
    ''' name that base table.
    ''' </summary>
    Private Sub GetColumnName(ByVal SQLstring As String, ByVal Dt As DataTable)
        If SQLstring = Nothing Then Exit Sub
        ' Line breaks become spaces and the text is upper-cased, so the keyword searches below
        ' match regardless of layout or case.
        SQLstring = SQLstring.Replace(vbLf, " ").Replace(vbCr, " ").ToUpper
        If SQLstring.IndexOf("FROM") = -1 Then Exit Sub
        If SQLstring.Substring(0, 7) <> "SELECT " Then Exit Sub
        SQLstring = SQLstring.Substring(7).Trim
        Dim Depth As Integer = -1
        Dim iStartParenthesis As Integer
        Dim i, j As Integer
        Dim ColSelect, ColFrom As String
        Dim TableAlias As String
        Dim SQLWithoutSubQueries As String = SQLstring 'Ensuite supprimer tout ce qui se trouvera entre les parenthèses qui produisent des tables virtuelles.
        Dim iStartFrom As Integer, iEndFrom As Integer
        Dim StrTable As String
        Dim SplitColSelect() As String
        Dim ColName, NameSelect As String
        Dim DtMain As DataTable
        ' Depth is -1 outside any parentheses. The first "(" records its position and raises Depth
        ' to 1. When Depth falls back to 0, the whole top-level group is replaced by "(*)" in the
        ' copy. Example: "A, (SELECT MAX(X) FROM T) M FROM F" becomes "A, (*) M FROM F", so a
        ' subquery's FROM is not mistaken for the main one.
        For i = 0 To SQLstring.Length - 1
            If SQLstring(i) = "(" Then
                If Depth = -1 Then
                    iStartParenthesis = i
                    Depth = Depth + 1
                End If
                Depth = Depth + 1
            End If
            If SQLstring(i) = ")" Then Depth = Depth - 1
            If Depth = 0 Then
                Try
                    SQLWithoutSubQueries = SQLWithoutSubQueries.Replace(SQLstring.Substring(iStartParenthesis, i - iStartParenthesis + 1), "(*)")

                Catch
                End Try
                Depth = -1
            End If
        Next
        If SQLWithoutSubQueries.IndexOf(" FROM ") < 0 Then Exit Sub 'Il n'y a pas de "FROM"
        ColSelect = SQLWithoutSubQueries.Substring(0, SQLWithoutSubQueries.IndexOf(" FROM ")).Trim
        ColFrom = SQLWithoutSubQueries.Substring(SQLWithoutSubQueries.IndexOf(" FROM ") + 6).Trim
        'Supprimer from...where...
        ColFrom = ColFrom.Replace("INNER JOIN", ",")
        ColFrom = ColFrom.Replace("LEFT OUTER JOIN", ",")
        ColFrom = ColFrom.Replace("RIGHT OUTER JOIN", ",")
        ColFrom = ColFrom.Replace(" ON ", ",")
        If ColFrom.IndexOf(" WHERE ") > 0 Then
            ColFrom = ColFrom.Substring(0, ColFrom.IndexOf(" WHERE ")).Trim
        End If
        If ColFrom.IndexOf(" ORDER BY ") > 0 Then
            ColFrom = ColFrom.Substring(0, ColFrom.IndexOf(" ORDER BY ")).Trim
        End If
        'Pour ColSelect :On doit d'abord enlever les sous requetes !
        iStartFrom = ColFrom.IndexOf(Dt.TableName.ToUpper)
        If iStartFrom = -1 Then
            RaiseEvent Message("Table Principale introuvable dans votre requete")
        Else
            iEndFrom = ColFrom.IndexOf(",", iStartFrom)
            If iEndFrom = -1 Then iEndFrom = ColFrom.Length
            StrTable = ColFrom.Substring(iStartFrom, iEndFrom - iStartFrom).Trim
            ' "VIEW_FACTURE UNE_FACTURE" splits into table VIEW_FACTURE and alias UNE_FACTURE.
            ' Without a second word, the alias equals the table name. An Alias already recorded on
            ' Dt is kept.
            If StrTable.IndexOf(" ") > 0 Then
                TableAlias = StrTable.Substring(StrTable.IndexOf(" ")).Trim
                StrTable = StrTable.Substring(0, StrTable.IndexOf(" ")).Trim
            Else
                TableAlias = StrTable
            End If 'Vu ALIAS
            If Not Dt.ExtendedProperties.Contains("Alias") Then Dt.ExtendedProperties.Add("Alias", TableAlias)
            ' Rewrites alias-qualified and bare * references to the table name, so that the column
            ' loop needs to look for only one prefix.
            ColSelect = ColSelect.Replace(TableAlias & ".", StrTable & ".")
            ColSelect = ColSelect.Replace(" *", " " & StrTable & ".*")
            'Exemple : SELECT * FROM VIEW_FACTURE_CHIFFRAGE UNE_FACTURE ,....
            If ColSelect = "*" Then ColSelect = StrTable & ".*"
            SplitColSelect = ColSelect.Split(",")
            ''			'On parcours toutes les colonnes
            DtMain = CType(Dt.ExtendedProperties.Item("TableMain"), DataTable)
            For i = 0 To SplitColSelect.Length - 1
                ' Items starting with "(" are subquery placeholders and are skipped.
                If SplitColSelect(i).Trim.Substring(0, 1) <> "(" Then
                    If SplitColSelect(i).IndexOf(StrTable & ".") >= 0 Then
                        iStartFrom = SplitColSelect(i).IndexOf(StrTable & ".") + Len(StrTable) + 1
                        iEndFrom = SplitColSelect(i).IndexOf(" ", iStartFrom)
                        If iEndFrom = -1 Then iEndFrom = SplitColSelect(i).Length
                        ColName = SplitColSelect(i).Substring(iStartFrom, iEndFrom - iStartFrom)
                        ColName = ColName.Replace("[", "").Replace("]", "")
                        ' TABLE.* maps every base column that has a same-named column in Dt.
                        If ColName = "*" Then 'Dans ce cas on l'a extend pour toutes les colonnes identiquement nommées...
                            For j = 0 To DtMain.Columns.Count - 1
                                If Dt.Columns.Contains(DtMain.Columns(j).ColumnName) Then
                                    Dt.Columns(DtMain.Columns(j).ColumnName).ExtendedProperties("ColumnName") = DtMain.Columns(j).ColumnName
                                End If
                            Next
                        Else
                            ''						'On recupere le nom
                            NameSelect = SplitColSelect(i).Substring(iEndFrom).Replace(" AS ", " ").Replace("[", "").Replace("]", "").Trim
                            If NameSelect = "" Then NameSelect = ColName
                            ''						'On vérifie si la colonne existe
                            If Dt.Columns.Contains(NameSelect) Then
                                Dt.Columns(NameSelect).ExtendedProperties("ColumnName") = ColName
                            End If
                        End If
                    Else
                        ' Unqualified names are linked only when the base table has a column of
                        ' exactly that name.
                        If SplitColSelect(i) <> "" Then
                            ColName = SplitColSelect(i).Replace("[", "").Replace("]", "").Trim(" ")
                            If DtMain.Columns.Contains(ColName) Then Dt.Columns(ColName).ExtendedProperties("ColumnName") = ColName
                        End If
                    End If
                End If
            Next
            'Affecter la primarykey valable avec 
            If Dt.PrimaryKey.Length = 0 Then
                Dim DcPrimBase As DataColumn() = DtMain.PrimaryKey
                Dim DcPrimSel(DcPrimBase.Length - 1) As DataColumn 'elle a la meme longueur mais les valeurs sont des colonnes
                ' Each base key column is matched to the result column tagged with its name. An
                ' identity key is given a negative seed and step, so new rows get -1, -2 and so
                ' on.
                For i = 0 To DcPrimBase.Length - 1
                    For j = 0 To Dt.Columns.Count - 1
                        If Dt.Columns(j).ExtendedProperties.Contains("ColumnName") Then
                            If Dt.Columns(j).ExtendedProperties.Item("ColumnName") = DcPrimBase(i).ColumnName Then
                                DcPrimSel(i) = Dt.Columns(j)
                                If DcPrimBase(i).AutoIncrement Then 'identité : une nouvelle ligne prend une valeur provisoire négative
                                    DcPrimSel(i).AutoIncrementSeed = -1
                                    DcPrimSel(i).AutoIncrementStep = -1
                                    DcPrimSel(i).AutoIncrement = True
                                End If
                                Exit For
                            End If
                        End If
                    Next
                Next
                Try
                    Dt.PrimaryKey = DcPrimSel
                Catch ex As ArgumentException 'la clé se répète (jointure) : la table reste sans clé
                End Try

            End If
        End If

    End Sub

#End Region
    ''' <summary>
    ''' Passes both the text and the caption through Translate before showing the message box.
    ''' </summary>
    Public Function PolyMessage(ByVal Text As String, Optional ByVal Caption As String = "Polymorphe 2.0", Optional ByVal Buttons As System.Windows.Forms.MessageBoxButtons = System.Windows.Forms.MessageBoxButtons.OK, Optional ByVal Icon As System.Windows.Forms.MessageBoxIcon = System.Windows.Forms.MessageBoxIcon.Information, Optional ByVal DefaultButton As System.Windows.Forms.MessageBoxDefaultButton = System.Windows.Forms.MessageBoxDefaultButton.Button1) As System.Windows.Forms.DialogResult
        Return MessageBox.Show(Translate(Text), Translate(Caption), Buttons, Icon, DefaultButton)
    End Function
    ''' <summary>
    ''' Returns the second column of the single DtTranslate row whose MOT equals the word. With no
    ''' match, or with several matches, the word is returned unchanged. Any error returns "". Quotes
    ''' are doubled to keep the filter expression valid.
    ''' </summary>
    Public Function Translate(ByVal Word As String) As String
        Dim Drs() As DataRow
        Try
            If DtTranslate Is Nothing Then Return Word
            Drs = DtTranslate.Select("MOT = '" & Word.Replace("'", "''") & "'")
            If Drs.Length = 1 Then
                Return Drs(0)(1)
            Else
                Return Word
            End If
        Catch ex As Exception
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Keeps one row per parameter for the current database user by deleting before inserting. A
    ''' Nothing value only deletes.
    ''' </summary>
    Public Sub SaveConfig(ByVal Parameter As String, ByVal Value As String)
        ExecuteQuery("DELETE SYS_CONFIG2 WHERE PARAMETRE = '" & Parameter.Replace("'", "''") & "' AND UTILISATEUR = USER_NAME()", False, 0)
        If Not Value Is Nothing Then ExecuteQuery("INSERT SYS_CONFIG2(PARAMETRE, VALEUR, UTILISATEUR) SELECT '" & Parameter.Replace("'", "''") & "','" & Value.Replace("'", "''") & "', USER_NAME()", False, 0)
    End Sub
    ''' <summary>
    ''' Reads the current user's value for a parameter, as stored by SaveConfig.
    ''' </summary>
    Public Function GetConfig(ByVal Parameter As String) As String
        Return GetDataScalar("SELECT VALEUR FROM SYS_CONFIG2 WHERE UTILISATEUR = USER_NAME() AND PARAMETRE = '" & Parameter.Replace("'", "''") & "'", False, False)
    End Function

End Class

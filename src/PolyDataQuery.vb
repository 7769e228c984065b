Option Compare Text

Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Partial Public Class PolyData
    Public Function GetDataScalar(ByVal SQLString As String, ByVal Avertir As Boolean, ByVal NothingIfZero As Boolean) As Object
        Dim Dt As DataTable = GetDataQuery(SQLString, Nothing, Avertir, False, NothingIfZero)
        If Dt Is Nothing OrElse Dt.Rows.Count = 0 Then Return Nothing
        Return Dt.Rows(0).Item(0)
    End Function

    ''' <summary>
    ''' In disconnected mode the statement is only handed to InsertDisconnectData and nothing goes
    ''' to the server, so Avertir and TimeOut are ignored.
    ''' </summary>
    Public Sub ExecuteQuery(ByVal SQLString As String, ByVal Avertir As Boolean, ByVal TimeOut As Integer)
        If _Disconnected Then
            InsertDisconnectData(SQLString)
            Exit Sub
        End If
        Dim Sc As New SqlConnection(ConnnectionString)
        Dim SqlCde As New SqlCommand(SQLString, Sc)
        ' A TimeOut of 0 makes SqlCommand wait without limit, which is how the example runs its
        ' schema statements.
        SqlCde.CommandTimeout = TimeOut
        Try
            Sc.Open()
            SqlCde.ExecuteNonQuery()
        Catch ex As SqlException
            ' Only SqlException is caught. Avertir chooses between DataQueryErrorMessage and the
            ' SQLError event, and any other exception escapes after Finally has closed the
            ' connection.
            If Avertir Then DataQueryErrorMessage(SQLString, ex) Else RaiseEvent SQLError(ex.Message)
        Finally
            Sc.Close()
        End Try
    End Sub

    Private Function GetDataQuery2(ByVal SQLString As String, ByVal TableMain As String, ByVal Avertir As Boolean, ByVal StructureOnly As Boolean, ByVal NothingIfZero As Boolean, ByVal _Dt As DataTable, ByVal TimeOut As Integer) As DataTable
        Dim Sc As New SqlConnection(ConnnectionString)
        Dim SqlCde As New SqlCommand(SQLString, Sc)
        SqlCde.CommandTimeout = TimeOut
        Dim Da As New SqlDataAdapter(SqlCde)
        ' When a table is passed in, Fill adds rows to it and FillSchema merges into its columns,
        ' so a caller can refill an existing table.
        Dim Dt As DataTable = If(_Dt, New DataTable)
        Try
            If StructureOnly Then Da.FillSchema(Dt, SchemaType.Source) Else Da.Fill(Dt)
        Catch ex As SqlException
            If Avertir Then DataQueryErrorMessage(SQLString, ex) Else RaiseEvent SQLError(ex.Message)
            Return Nothing
        End Try
        ' Nothing is returned on an SQL error and, with NothingIfZero, for an empty result.
        ' Because FillSchema loads no rows, StructureOnly together with NothingIfZero always gives
        ' Nothing.
        If NothingIfZero And Dt.Rows.Count = 0 Then Return Nothing
        If TableMain <> Nothing Then
            Dt.TableName = TableMain
            ' SaveDatarow2 reads this stored table to find the target table name, primary key and
            ' identity column, so only tables loaded with a TableMain can be saved.
            Dt.ExtendedProperties("TableMain") = GetTableMain(TableMain, Avertir)
            GetColumnName(SQLString, Dt)
        End If
        FillPolyDataCumul(Dt)
        Return Dt
    End Function

    Private Function SaveDatarow2(ByRef Dr As DataRow, ByVal Avertir As Boolean, ByVal Timeout As Integer, ByVal FieldUpdate As String) As SaveResponse
        ' Each check returns its own SaveResponse before any connection is made, in this order: no
        ' row, detached, unchanged, no TableMain, then a main table without primary key.
        If Dr Is Nothing Then Return SaveResponse.DrNothing
        If Dr.RowState = DataRowState.Detached Then Return SaveResponse.Detached
        If Dr.RowState = DataRowState.Unchanged Then Return SaveResponse.UnChanged
        Dim DtMain As DataTable = Dr.Table.ExtendedProperties("TableMain")
        If DtMain Is Nothing Then Return SaveResponse.NoTableMain
        If DtMain.PrimaryKey.Length = 0 Then Return SaveResponse.NoPrimaryKey
        Dim Sc As New SqlConnection(ConnnectionString)
        Dim SqlCde As New SqlCommand("", Sc)
        SqlCde.CommandTimeout = Timeout
        Dim Fields As String = "", Values As String = ""
        Dim Identity As DataColumn = Nothing
        If Dr.RowState <> DataRowState.Deleted Then
            For Each Dc As DataColumn In Dr.Table.Columns
                Dim Name As String = IsNull(Dc.ExtendedProperties("ColumnName"), Dc.ColumnName)
                If Not DtMain.Columns.Contains(Name) Then Continue For
                If DtMain.Columns(Name).AutoIncrement Then
                    ' The identity column is never written. On insert it is remembered so the new
                    ' key can be read back.
                    If Dr.RowState = DataRowState.Added Then Identity = Dc
                ElseIf Dr.RowState = DataRowState.Added _
                    OrElse (FieldUpdate = "" AndAlso Not Dr.Item(Dc, DataRowVersion.Original).Equals(Dr.Item(Dc))) _
                    OrElse (FieldUpdate <> "" AndAlso InStr("," & FieldUpdate.Replace(" ", "") & ",", "," & Dc.ColumnName & ",") > 0) Then
                    ' A column is written if the row is new, or (with no FieldUpdate) if its value
                    ' changed. With a FieldUpdate list it is written if its ColumnName is in that
                    ' list. Option Compare Text makes InStr ignore case, so "valeur, b" becomes
                    ' ",valeur,b," and matches ",VALEUR,".
                    Dim Value As Object = GetSQLType(Dr, Dc, DataRowVersion.Current)
                    ' Parameters are numbered @p0, @p1 and so on in column order. Fields and
                    ' Values each start with a comma that Substring(1) strips.
                    Dim Param As String = "@p" & SqlCde.Parameters.Count
                    SqlCde.Parameters.AddWithValue(Param, If(TypeOf Value Is SqlNullValueException, DBNull.Value, Value))
                    Fields &= ",[" & Name & "]" & If(Dr.RowState = DataRowState.Added, "", " = " & Param)
                    Values &= "," & Param
                End If
            Next
        End If
        Select Case Dr.RowState
            Case DataRowState.Added
                ' For a new row with an identity and one column VALEUR, this gives INSERT INTO T
                ' ([VALEUR]) VALUES (@p0); SELECT SCOPE_IDENTITY(), whose result ExecuteScalar
                ' returns.
                SqlCde.CommandText = "INSERT INTO " & DtMain.TableName & " (" & Fields.Substring(1) & ") VALUES (" & Values.Substring(1) & ")" & If(Identity Is Nothing, "", "; SELECT SCOPE_IDENTITY()")
            Case DataRowState.Modified
                ' A modified row whose columns all equal their originals sends nothing and keeps
                ' its Modified state.
                If Fields = "" Then Return SaveResponse.UnChanged
                SqlCde.CommandText = "UPDATE " & DtMain.TableName & " SET " & Fields.Substring(1) & GetPrimaryWhere(Dr)
            Case DataRowState.Deleted
                SqlCde.CommandText = "DELETE FROM " & DtMain.TableName & GetPrimaryWhere(Dr)
        End Select
        Try
            Sc.Open()
            Dim Id As Object = SqlCde.ExecuteScalar()
            If Identity IsNot Nothing Then
                ' The identity column may be read-only in the filled table, so it is made writable
                ' before the server's key is stored in it.
                Identity.ReadOnly = False
                Dr.Item(Identity) = Id
            End If
            ' AcceptChanges makes the row Unchanged, so a second save returns UnChanged; a deleted
            ' row leaves its table. On an SQL error this is skipped and the change stays pending.
            Dr.AcceptChanges()
            Return SaveResponse.Ok
        Catch ex As SqlException
            If Avertir Then DataQueryErrorMessage(SqlCde.CommandText, ex) Else RaiseEvent SQLError(ex.Message)
            Return SaveResponse.SQLError
        Finally
            Sc.Close()
        End Try
    End Function
End Class

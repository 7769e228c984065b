' Stand-in for SQL Server: this is not SQL Server. It listens on 127.0.0.1, speaks the part of TDS
' that System.Data.SqlClient uses, and hands each statement, translated from T-SQL, to SQLite
' (Mono.Data.Sqlite): one SQLite file per database in the folder given, plus master.db for Sys.DataBases.
' Sign-in is not rebuilt: any login is taken, its password is not checked.
' Start: mono SqlServer.exe PORT FOLDER
Imports System.Net
Imports System.Net.Sockets
Imports Mono.Data.Sqlite

Module SqlServer
    Friend Folder As String

    Sub Main(ByVal Args() As String)
        Folder = Path.GetFullPath(Args(1))
        Directory.CreateDirectory(Folder)
        Using Master As New SqliteConnection("Data Source=" & Path.Combine(Folder, "master.db"))
            Master.Open()
            Call New SqliteCommand("CREATE TABLE IF NOT EXISTS databases(name NVARCHAR(128) COLLATE NOCASE PRIMARY KEY, create_date DATETIME)", Master).ExecuteNonQuery()
        End Using
        Dim Listener As New TcpListener(IPAddress.Loopback, CInt(Args(0)))
        Listener.Start()
        Console.WriteLine("Stand-in SQL Server on 127.0.0.1," & Args(0) & ", data in " & Folder)
        Do
            Dim Client As TcpClient = Listener.AcceptTcpClient()
            Dim S As New Session(Client)
            Dim T As New Threading.Thread(AddressOf S.Run)
            T.IsBackground = True
            T.Start()
        Loop
    End Sub
End Module

Friend Class Session
    Private Const IgnoreCase As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
    Private Client As TcpClient
    Private Net As Stream
    Private Out As New MemoryStream
    Private W As New BinaryWriter(Out)
    Private PacketSize As Integer = 4096
    Private Db As SqliteConnection
    Private User As String
    Private FmtOnly, Browse As Boolean

    Friend Sub New(ByVal Client As TcpClient)
        Me.Client = Client
        Net = Client.GetStream()
    End Sub

    Friend Sub Run()
        Try
            Do
                Dim Type As Byte
                Dim P() As Byte = Receive(Type)
                If P Is Nothing Then Exit Do
                Select Case Type
                    Case &H12 : PreLogin()
                    Case &H10 : Login(P)
                    Case &H1 : RunBatch(Encoding.Unicode.GetString(P, BitConverter.ToInt32(P, 0), P.Length - BitConverter.ToInt32(P, 0)), New Dictionary(Of String, Object), &HFD)
                    Case &H3 : Rpc(P)
                    Case Else : Done(&HFD, &H20, 0) ' attention and others: acknowledged
                End Select
                Send()
            Loop
        Catch ex As IOException
        End Try
        If Db IsNot Nothing Then Db.Close()
        Client.Close()
    End Sub

#Region "Packets"
    Private Function Receive(ByRef Type As Byte) As Byte()
        Dim Message As New MemoryStream, H(7) As Byte
        Do
            If Not ReadFull(H) Then Return Nothing
            Type = H(0)
            Dim B(H(2) * 256 + H(3) - 9) As Byte
            If Not ReadFull(B) Then Return Nothing
            Message.Write(B, 0, B.Length)
        Loop Until (H(1) And 1) = 1
        Return Message.ToArray()
    End Function

    Private Function ReadFull(ByVal B() As Byte) As Boolean
        Dim Pos As Integer = 0
        While Pos < B.Length
            Dim N As Integer = Net.Read(B, Pos, B.Length - Pos)
            If N = 0 Then Return False
            Pos += N
        End While
        Return True
    End Function

    Private Sub Send()
        W.Flush()
        Dim Data() As Byte = Out.ToArray()
        Out.SetLength(0)
        Dim Pos As Integer = 0, Id As Integer = 1, Last As Boolean
        Do
            Dim Length As Integer = Math.Min(PacketSize - 8, Data.Length - Pos)
            Last = Pos + Length >= Data.Length
            Dim H() As Byte = {4, If(Last, 1, 0), (Length + 8) >> 8, (Length + 8) And 255, 0, 0, Id And 255, 0}
            Net.Write(H, 0, 8)
            Net.Write(Data, Pos, Length)
            Pos += Length
            Id += 1
        Loop Until Last
    End Sub
#End Region

#Region "Tokens"
    Private Sub Token(ByVal Type As Byte, ByVal Fill As Action(Of BinaryWriter))
        Dim Ms As New MemoryStream, B As New BinaryWriter(Ms)
        Fill(B)
        B.Flush()
        W.Write(Type)
        W.Write(CUShort(Ms.Length))
        W.Write(Ms.ToArray())
    End Sub

    Private Shared Sub BVarChar(ByVal B As BinaryWriter, ByVal S As String)
        B.Write(CByte(S.Length))
        B.Write(Encoding.Unicode.GetBytes(S))
    End Sub

    Private Sub Done(ByVal Type As Byte, ByVal Status As Integer, ByVal Count As Long)
        W.Write(Type)
        W.Write(CUShort(Status))
        W.Write(CUShort(0))
        W.Write(Count)
    End Sub

    Private Sub ErrorToken(ByVal Number As Integer, ByVal Message As String)
        Token(&HAA, Sub(B)
                        B.Write(Number)
                        B.Write(CByte(1))
                        B.Write(CByte(16))
                        B.Write(CUShort(Message.Length))
                        B.Write(Encoding.Unicode.GetBytes(Message))
                        BVarChar(B, "STANDIN")
                        BVarChar(B, "")
                        B.Write(1)
                    End Sub)
    End Sub
#End Region

#Region "Login"
    Private Sub PreLogin()
        ' VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS
        W.Write(New Byte() {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 0, 4, 0, 34, 0, 1, &HFF,
                            15, 0, 0, 0, 0, 0, 2, 0, 0})
    End Sub

    Private Sub Login(ByVal P() As Byte)
        PacketSize = BitConverter.ToInt32(P, 4)
        Dim LoginName As String = Encoding.Unicode.GetString(P, BitConverter.ToUInt16(P, 40), 2 * BitConverter.ToUInt16(P, 42))
        Dim Base As String = Encoding.Unicode.GetString(P, BitConverter.ToUInt16(P, 68), 2 * BitConverter.ToUInt16(P, 70))
        If Base = "" Then Base = "master"
        ' USER_NAME() gives dbo for the login sa and the login name itself for any other login.
        User = If(LoginName.ToLower = "sa", "dbo", LoginName)
        Dim File As String = Path.Combine(SqlServer.Folder, Base & ".db")
        Dim IsNew As Boolean = Not IO.File.Exists(File)
        Db = New SqliteConnection("Data Source=" & File)
        Db.Open()
        Exec("ATTACH DATABASE @f AS sys; PRAGMA foreign_keys = ON", Path.Combine(SqlServer.Folder, "master.db"))
        If IsNew Then
            ' A new database gets only these three tables, unlike SQL Server's full catalog. Roles
            ' and memberships exist only as rows added by CREATE ROLE and ALTER ROLE ADD MEMBER.
            Exec("CREATE TABLE sysusers(name NVARCHAR(128) COLLATE NOCASE PRIMARY KEY, issqlrole BIT);" _
                 & "CREATE TABLE sysmembers(role NVARCHAR(128) COLLATE NOCASE, member NVARCHAR(128) COLLATE NOCASE);" _
                 & "CREATE TABLE sysprocs(name NVARCHAR(128) COLLATE NOCASE PRIMARY KEY, body NVARCHAR);" _
                 & "INSERT OR REPLACE INTO sys.databases VALUES(@f, datetime('now', 'localtime'))", Base)
        End If
        Token(&HAD, Sub(B)
                        B.Write(CByte(1))
                        B.Write(New Byte() {&H74, 0, 0, 4})
                        BVarChar(B, "Stand-in")
                        B.Write(New Byte() {1, 0, 0, 0})
                    End Sub)
        Token(&HE3, Sub(B)
                        B.Write(CByte(1))
                        BVarChar(B, Base)
                        BVarChar(B, "master")
                    End Sub)
        Token(&HE3, Sub(B) B.Write(New Byte() {7, 5, 9, 4, &HD0, 0, 52, 0})) ' collation
        Done(&HFD, 0, 0)
    End Sub

    Private Function Exec(ByVal Sql As String, ByVal F As Object) As Object
        Using Cmd As New SqliteCommand(Sql, Db)
            Cmd.Parameters.AddWithValue("@f", F)
            Return Cmd.ExecuteScalar()
        End Using
    End Function
#End Region

#Region "SQL"
    Private Sub Rpc(ByVal P() As Byte)
        Dim R As New BinaryReader(New MemoryStream(P))
        R.BaseStream.Position = BitConverter.ToInt32(P, 0)
        Dim Name As String, NameLength As Integer = R.ReadUInt16()
        If NameLength = &HFFFF Then Name = If(R.ReadUInt16() = 10, "sp_executesql", "") Else Name = Encoding.Unicode.GetString(R.ReadBytes(NameLength * 2))
        R.ReadUInt16()
        Dim Values As New List(Of KeyValuePair(Of String, Object))
        While R.BaseStream.Position < P.Length
            Dim ParamName As String = Encoding.Unicode.GetString(R.ReadBytes(R.ReadByte() * 2))
            R.ReadByte()
            Values.Add(New KeyValuePair(Of String, Object)(ParamName, ReadValue(R)))
        End While
        Dim Params As New Dictionary(Of String, Object)
        If Name.ToLower = "sp_executesql" Then
            For i As Integer = 2 To Values.Count - 1
                Params(Values(i).Key) = Values(i).Value
            Next
            RunBatch(Values(0).Value, Params, &HFE)
        Else
            For Each V As KeyValuePair(Of String, Object) In Values
                Params(V.Key) = V.Value
            Next
            ' Parameters are bound only by the names the client sends. A name with no stored body
            ' runs as EXEC, which SQLite does not know, unlike SQL Server, which would find the
            ' procedure.
            RunBatch(IsNull(Exec("SELECT body FROM sysprocs WHERE name = @f", ProcName(Name)), "EXEC " & Name), Params, &HFE)
        End If
    End Sub

    Private Shared Function ProcName(ByVal Name As String) As String
        Return Regex.Replace(Name, "^\[?dbo\]?\.|[\[\]]", "", IgnoreCase).Trim()
    End Function

    Private Shared Function IsNull(ByVal Value As Object, ByVal ReplaceBy As Object) As Object
        Return If(Value Is Nothing OrElse Value Is DBNull.Value, ReplaceBy, Value)
    End Function

    Private Shared Function ReadValue(ByVal R As BinaryReader) As Object
        Dim Type As Byte = R.ReadByte()
        Select Case Type
            Case &H26, &H68, &H6D, &H6F, &H24 ' INTN, BITN, FLTN, DATETIMN, GUID
                R.ReadByte()
                Dim B() As Byte = R.ReadBytes(R.ReadByte())
                If B.Length = 0 Then Return DBNull.Value
                Select Case Type
                    Case &H26 : Return If(B.Length = 1, B(0), If(B.Length = 2, BitConverter.ToInt16(B, 0), If(B.Length = 4, BitConverter.ToInt32(B, 0), BitConverter.ToInt64(B, 0))))
                    Case &H68 : Return B(0) <> 0
                    Case &H6D : Return If(B.Length = 4, BitConverter.ToSingle(B, 0), BitConverter.ToDouble(B, 0))
                    Case &H6F : Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(B, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(B, 4) * 10 / 3))
                    Case Else : Return New Guid(B)
                End Select
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                R.ReadBytes(2)
                Dim Scale As Byte = R.ReadByte()
                Dim Length As Integer = R.ReadByte()
                If Length = 0 Then Return DBNull.Value
                Dim Positive As Boolean = R.ReadByte() = 1
                Dim B() As Byte = R.ReadBytes(Length - 1)
                ReDim Preserve B(15)
                Return New Decimal(BitConverter.ToInt32(B, 0), BitConverter.ToInt32(B, 4), BitConverter.ToInt32(B, 8), Not Positive, Scale)
            Case &HE7, &HA5 ' NVARCHAR, BIGVARBINARY
                Dim Max As Integer = R.ReadUInt16()
                If Type = &HE7 Then R.ReadBytes(5)
                Dim B() As Byte = Nothing
                If Max = &HFFFF Then
                    If R.ReadInt64() <> -1 Then
                        Dim Ms As New MemoryStream, Length As Integer = R.ReadInt32()
                        While Length > 0
                            Ms.Write(R.ReadBytes(Length), 0, Length)
                            Length = R.ReadInt32()
                        End While
                        B = Ms.ToArray()
                    End If
                Else
                    Dim Length As Integer = R.ReadUInt16()
                    If Length <> &HFFFF Then B = R.ReadBytes(Length)
                End If
                If B Is Nothing Then Return DBNull.Value
                Return If(Type = &HA5, B, Encoding.Unicode.GetString(B))
        End Select
        Throw New NotSupportedException("Type de paramètre TDS non pris en charge : " & Type)
    End Function

    Private Sub RunBatch(ByVal Text As String, ByVal Params As Dictionary(Of String, Object), ByVal Final As Byte)
        Dim InProc As Byte = If(Final = &HFD, &HFD, &HFF)
        Dim Status As Integer = 0
        Try
            Dim Proc As Match = Regex.Match(Text, "^\s*CREATE\s+PROC(EDURE)?\s+(\S+)(.*?)\bAS\b(.*)$", IgnoreCase)
            If Proc.Success Then
                Using Cmd As New SqliteCommand("INSERT OR REPLACE INTO sysprocs(name, body) VALUES(@n, @b)", Db)
                    Cmd.Parameters.AddWithValue("@n", ProcName(Proc.Groups(2).Value))
                    ' Only the text after AS is kept, so the declared parameters and their
                    ' defaults are lost. The body is not checked until it runs, unlike SQL Server,
                    ' which parses it at creation.
                    Cmd.Parameters.AddWithValue("@b", Proc.Groups(4).Value)
                    Cmd.ExecuteNonQuery()
                End Using
                Done(InProc, &H1, 0)
            Else
                For Each Statement As String In Split(Text)
                    Run(Statement, Params, InProc)
                Next
            End If
        Catch ex As Exception
            ' Every failure is reported with severity 16 and number 50000, except SQLite messages
            ' naming a foreign key (547) or a unique or primary key (2627). SQL Server gives each
            ' error its own number.
            Dim Number As Integer = 50000
            If ex.Message.Contains("FOREIGN KEY") Then Number = 547
            If ex.Message.Contains("UNIQUE") Or ex.Message.Contains("PRIMARY KEY") Then Number = 2627
            ErrorToken(Number, ex.Message.Replace(vbCr, "").Replace(vbLf, " "))
            Status = 2
        End Try
        If Final = &HFE Then
            W.Write(CByte(&H79))
            W.Write(0)
        End If
        Done(Final, Status, 0)
    End Sub

    ' Statements end at a ";" outside quotes; a SET option is a statement of its own.
    Private Shared Function Split(ByVal Text As String) As List(Of String)
        Text = Regex.Replace(Text, "\bSET\s+\w+\s+(ON|OFF)\b", ";$0;", IgnoreCase)
        Dim Parts As New List(Of String), Start As Integer = 0, Quoted As Boolean = False
        For i As Integer = 0 To Text.Length
            If i = Text.Length OrElse (Text(i) = ";"c And Not Quoted) Then
                If Text.Substring(Start, i - Start).Trim() <> "" Then Parts.Add(Text.Substring(Start, i - Start).Trim())
                Start = i + 1
            ElseIf Text(i) = "'"c Then
                Quoted = Not Quoted
            End If
        Next
        Return Parts
    End Function

    ' What SQL Server has and SQLite lacks, as the library writes it.
    Private Function Translate(ByVal Sql As String) As String
        Dim Top As Match = Regex.Match(Sql, "^SELECT\s+TOP\s*\(?\s*(\d+)\s*\)?", IgnoreCase)
        If Top.Success Then Sql = "SELECT " & Sql.Substring(Top.Length) & " LIMIT " & Top.Groups(1).Value
        Sql = Regex.Replace(Sql, "^DELETE\s+(?!FROM\b)", "DELETE FROM ", IgnoreCase)
        Sql = Regex.Replace(Sql, "^INSERT\s+(?!INTO\b)", "INSERT INTO ", IgnoreCase)
        Sql = Regex.Replace(Sql, "^CREATE\s+ROLE\s+(\w+)", "INSERT INTO sysusers(name, issqlrole) VALUES('$1', 1)", IgnoreCase)
        Sql = Regex.Replace(Sql, "^ALTER\s+ROLE\s+(\w+)\s+ADD\s+MEMBER\s+(\w+)", "INSERT INTO sysmembers(role, member) VALUES('$1', '$2')", IgnoreCase)
        ' GETDATE() becomes a quoted local-time text, so the value is stored as text, unlike SQL
        ' Server's datetime.
        Sql = Regex.Replace(Sql, "\bGETDATE\s*\(\s*\)", Now.ToString("\'yyyy-MM-dd HH:mm:ss.fff\'", Globalization.CultureInfo.InvariantCulture), IgnoreCase)
        Sql = Regex.Replace(Sql, "\bUSER_NAME\s*\(\s*\)", "'" & User.Replace("'", "''") & "'", IgnoreCase)
        ' The count covers only memberships added by ALTER ROLE, so a role that does not exist
        ' gives 0, where SQL Server's IS_MEMBER gives NULL.
        Sql = Regex.Replace(Sql, "\bIS_MEMBER\s*\(([^)]*)\)", "(SELECT COUNT(*) FROM sysmembers WHERE member = '" & User.Replace("'", "''") & "' AND role = $1)", IgnoreCase)
        Sql = Regex.Replace(Sql, "\bSCOPE_IDENTITY\s*\(\s*\)", "last_insert_rowid()", IgnoreCase)
        If Regex.IsMatch(Sql, "^CREATE\s+TABLE", IgnoreCase) Then
            Sql = Regex.Replace(Sql, "\bINT\s+IDENTITY\s*(\(\s*\d+\s*,\s*\d+\s*\))?(\s+NOT\s+NULL)?\s+PRIMARY\s+KEY", "INTEGER PRIMARY KEY AUTOINCREMENT", IgnoreCase)
            Sql = Regex.Replace(Sql, "\(\s*MAX\s*\)", "", IgnoreCase)
            Sql = Regex.Replace(Sql, "\b(N?VARCHAR|N?CHAR|N?TEXT)\b(\s*\(\s*\d+\s*\))?", "$0 COLLATE NOCASE", IgnoreCase)
        End If
        Return Sql
    End Function

    Private Sub Run(ByVal Statement As String, ByVal Params As Dictionary(Of String, Object), ByVal InProc As Byte)
        Dim SetOption As Match = Regex.Match(Statement, "^SET\s+(\w+)\s+(ON|OFF)$", IgnoreCase)
        If SetOption.Success Then
            ' Only FMTONLY and NO_BROWSETABLE change anything here; SQL Server would apply any
            ' other SET option, but this code accepts and ignores it.
            If SetOption.Groups(1).Value.ToUpper = "FMTONLY" Then FmtOnly = SetOption.Groups(2).Value.ToUpper = "ON"
            If SetOption.Groups(1).Value.ToUpper = "NO_BROWSETABLE" Then Browse = SetOption.Groups(2).Value.ToUpper = "ON"
            Exit Sub
        End If
        Using Cmd As New SqliteCommand(Translate(Statement), Db)
            For Each P As KeyValuePair(Of String, Object) In Params
                ' Decimal parameters reach SQLite as Double, so digits beyond double precision are
                ' lost, unlike a SQL Server decimal.
                Cmd.Parameters.AddWithValue(P.Key, If(TypeOf P.Value Is Decimal, CDbl(P.Value), P.Value))
            Next
            Using R As SqliteDataReader = Cmd.ExecuteReader(If(Browse, CommandBehavior.KeyInfo, CommandBehavior.Default))
                If R.FieldCount = 0 Then
                    Done(InProc, &H11, Math.Max(R.RecordsAffected, 0))
                Else
                    Result(R, InProc)
                End If
            End Using
        End Using
    End Sub

    Private Sub Result(ByVal R As SqliteDataReader, ByVal InProc As Byte)
        Dim Count As Integer = R.VisibleFieldCount
        Dim Schema As DataTable = R.GetSchemaTable()
        Dim Types(Count - 1) As Type
        For i As Integer = 0 To Count - 1
            Types(i) = R.GetFieldType(i)
        Next
        Dim Rows As New List(Of Object())
        While Not FmtOnly AndAlso R.Read()
            Dim Values(Count - 1) As Object
            For i As Integer = 0 To Count - 1
                Values(i) = R.GetValue(i)
            Next
            Rows.Add(Values)
        End While
        ' An expression takes its type from its values; a text that is a date is a date (GETDATE()).
        For i As Integer = 0 To Count - 1
            Dim Column As Integer = i
            Dim Found As Object() = Rows.Find(Function(V) V(Column) IsNot DBNull.Value)
            If Found IsNot Nothing AndAlso IsNull(Schema.Rows(i)("BaseColumnName"), "") = "" Then
                Types(i) = Found(i).GetType()
                If Rows.TrueForAll(Function(V) V(Column) Is DBNull.Value OrElse Regex.IsMatch(V(Column).ToString, "^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d")) Then Types(i) = GetType(Date)
            End If
        Next
        W.Write(CByte(&H81))
        W.Write(CUShort(Count))
        For i As Integer = 0 To Count - 1
            W.Write(0)
            W.Write(CUShort(If(IsNull(Schema.Rows(i)("IsAutoIncrement"), False), &H10, &H8) Or If(IsNull(Schema.Rows(i)("IsKey"), False), 0, 1)))
            Select Case Type.GetTypeCode(Types(i))
                Case TypeCode.Boolean : W.Write(New Byte() {&H68, 1})
                Case TypeCode.Byte : W.Write(New Byte() {&H26, 1})
                Case TypeCode.Int16 : W.Write(New Byte() {&H26, 2})
                Case TypeCode.Int32 : W.Write(New Byte() {&H26, 4})
                Case TypeCode.Int64 : W.Write(New Byte() {&H26, 8})
                Case TypeCode.Single, TypeCode.Double : W.Write(New Byte() {&H6D, 8})
                Case TypeCode.Decimal : W.Write(New Byte() {&H6A, 17, 38, 6})
                Case TypeCode.DateTime : W.Write(New Byte() {&H6F, 8})
                Case Else
                    If Types(i) Is GetType(Guid) Then
                        W.Write(New Byte() {&H24, 16})
                    ElseIf Types(i) Is GetType(Byte()) Then
                        W.Write(New Byte() {&HA5, &HFF, &HFF})
                    Else
                        W.Write(New Byte() {&HE7, &HFF, &HFF, 9, 4, &HD0, 0, 52})
                    End If
            End Select
            W.Write(CByte(R.GetName(i).Length))
            W.Write(Encoding.Unicode.GetBytes(R.GetName(i)))
        Next
        If Browse Then Browsing(Schema, Count, R)
        For Each Values As Object() In Rows
            W.Write(CByte(&HD1))
            For i As Integer = 0 To Count - 1
                WriteValue(Types(i), Values(i), Not IsNull(Schema.Rows(i)("IsKey"), False))
            Next
        Next
        Done(InProc, &H11, Rows.Count)
    End Sub

    ' TABNAME and COLINFO: the base table and key of each column, for FillSchema.
    Private Sub Browsing(ByVal Schema As DataTable, ByVal Count As Integer, ByVal R As SqliteDataReader)
        Dim Tables As New List(Of String)
        For i As Integer = 0 To Count - 1
            Dim Table As String = IsNull(Schema.Rows(i)("BaseTableName"), "")
            If Table <> "" And Not Tables.Contains(Table) Then Tables.Add(Table)
        Next
        Token(&HA4, Sub(B)
                        For Each Table As String In Tables
                            B.Write(CByte(1))
                            B.Write(CUShort(Table.Length))
                            B.Write(Encoding.Unicode.GetBytes(Table))
                        Next
                    End Sub)
        Token(&HA5, Sub(B)
                        For i As Integer = 0 To Count - 1
                            Dim Table As String = IsNull(Schema.Rows(i)("BaseTableName"), "")
                            Dim BaseName As String = IsNull(Schema.Rows(i)("BaseColumnName"), "")
                            Dim Status As Integer = If(Table = "", 4, 0) Or If(IsNull(Schema.Rows(i)("IsKey"), False), 8, 0) Or If(BaseName <> "" And BaseName <> R.GetName(i), &H20, 0)
                            B.Write(New Byte() {i + 1, Tables.IndexOf(Table) + 1, Status})
                            If (Status And &H20) <> 0 Then BVarChar(B, BaseName)
                        Next
                    End Sub)
    End Sub

    ' A key column is sent NOT NULL: its fixed-size values go without their length.
    Private Sub WriteValue(ByVal Type As Type, ByVal Value As Object, ByVal Nullable As Boolean)
        Dim B() As Byte
        If Value Is DBNull.Value Then
            If Type Is GetType(Byte()) OrElse System.Type.GetTypeCode(Type) = TypeCode.String OrElse System.Type.GetTypeCode(Type) = TypeCode.Object Then
                W.Write(-1L)
            Else
                W.Write(CByte(0))
            End If
            Exit Sub
        End If
        Select Case System.Type.GetTypeCode(Type)
            Case TypeCode.Boolean : B = {If(CBool(Value), 1, 0)}
            Case TypeCode.Byte : B = {CByte(Value)}
            Case TypeCode.Int16 : B = BitConverter.GetBytes(CShort(Value))
            Case TypeCode.Int32 : B = BitConverter.GetBytes(CInt(Value))
            Case TypeCode.Int64 : B = BitConverter.GetBytes(CLng(Value))
            Case TypeCode.Single, TypeCode.Double : B = BitConverter.GetBytes(CDbl(Value))
            Case TypeCode.Decimal
                B = New Byte(16) {}
                B(0) = If(CDec(Value) < 0, 0, 1)
                ' Every decimal is sent with six decimal places and rounded to them, unlike SQL
                ' Server, which keeps each column's declared scale. For example, 1.2345678 is sent
                ' as 1234568, which reads back as 1.234568.
                BitConverter.GetBytes(CLng(Math.Abs(CDec(Value)) * 1000000D)).CopyTo(B, 1)
            Case TypeCode.DateTime
                Dim D As Date = CDate(Value)
                B = BitConverter.GetBytes(CInt((D.Date - New Date(1900, 1, 1)).TotalDays)).Concat(BitConverter.GetBytes(CUInt(D.TimeOfDay.Ticks * 3 \ 100000))).ToArray()
            Case Else
                If Type Is GetType(Guid) Then
                    B = CType(Value, Guid).ToByteArray()
                Else
                    B = If(TypeOf Value Is Byte(), Value, Encoding.Unicode.GetBytes(Value.ToString))
                    W.Write(CLng(B.Length))
                    If B.Length > 0 Then
                        W.Write(B.Length)
                        W.Write(B)
                    End If
                    W.Write(0)
                    Exit Sub
                End If
        End Select
        If Nullable Or Type Is GetType(Decimal) Then W.Write(CByte(B.Length))
        W.Write(B)
    End Sub
#End Region
End Class

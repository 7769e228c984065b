Imports System.Net
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Starts the SQL Server stand-in on a free port with a fresh folder, and connects as sa through the licence dialog.
Public Class StandIn
    Implements IDisposable
    ''' <summary>
    ''' The port is found by binding a listener to port 0 so the system picks a free one, then
    ''' releasing it for the server to take.
    ''' </summary>
    Public ReadOnly Port As Integer
    ''' <summary>
    ''' A unique folder per fixture keeps each run's database apart; Dispose removes it.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "polydata-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Server As Process
    Public ReadOnly Pd As PolyData.PolyData

    Public Sub New()
        Dim L As New Sockets.TcpListener(IPAddress.Loopback, 0)
        L.Start()
        Port = CType(L.LocalEndpoint, IPEndPoint).Port
        L.Stop()
        Dim Exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServer.exe")
        ' The server gets the port and folder as arguments, and its output is redirected so the
        ' constructor can wait on it.
        Server = Process.Start(New ProcessStartInfo("mono", """" & Exe & """ " & Port & " """ & Folder & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' This blocks until the server writes its first line, taken as the sign that it accepts
        ' connections.
        Server.StandardOutput.ReadLine()
        Pd = Connect("sa")
        ' The schema file runs before the test tables, and both go in as sa.
        Pd.ExecuteQuery(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Schema.sql")), True, 0)
        ' Identity gives Dupont, Martin and Durand ids 1 to 3 with QTE 1 to 3. Order 1 points at
        ' Dupont, so deleting him fails, and NOM's UNIQUE rule makes a second Dupont fail.
        Pd.ExecuteQuery("CREATE TABLE CLIENT (ID INT IDENTITY(1,1) PRIMARY KEY, NOM NVARCHAR(50) NOT NULL UNIQUE, QTE INT NULL, MONTANT DECIMAL(18,2) NULL, NE_LE DATETIME NULL);" _
            & "CREATE TABLE COMMANDE (NUMERO INT NOT NULL PRIMARY KEY, CLIENT INT NOT NULL REFERENCES CLIENT(ID));" _
            & "CREATE TABLE SANS_CLE (NOM NVARCHAR(50) NULL);" _
            & "INSERT CLIENT(NOM, QTE, MONTANT) VALUES ('Dupont', 1, 10.5), ('Martin', 2, 20), ('Durand', 3, 30.25);" _
            & "INSERT COMMANDE(NUMERO, CLIENT) VALUES (1, 1)", True, 0)
    End Sub

    Public Function ConnectionString(ByVal User As String) As String
        ' Every login uses the password secret, which the tests also expect back from PassWord.
        Return "data source=127.0.0.1," & Port & ";initial catalog=TEST;user id=" & User & ";password=secret"
    End Function

    ' A new connection: the licence dialog shows, and "Version Démo" is pressed as a user would.
    Public Function Connect(ByVal User As String) As PolyData.PolyData
        Return Connect(Function() New PolyData.PolyData(ConnectionString(User)))
    End Function

    Public Function Connect(ByVal Make As Func(Of PolyData.PolyData)) As PolyData.PolyData
        ' The answer is queued before Make runs, because the constructor shows the licence dialog
        ' and waits on it. The one-second wait after construction fails the test if the dialog
        ' never appeared.
        Dim Demo = Dialogs.Answer("GetSecurity", Sub(F) Dialogs.Click(F, "BtnDemo"))
        Dim Pd As PolyData.PolyData = Make()
        Assert.True(Demo.Wait(1000), "the licence dialog did not show")
        Return Pd
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server is stopped before its folder is deleted.
        Server.Kill()
        Directory.Delete(Folder, True)
    End Sub
End Class

Public Module Dialogs
    ' Waits on another thread for the form of this name (or type) and answers it on its own thread.
    Public Function Answer(ByVal Name As String, ByVal Act As Action(Of Form)) As Tasks.Task
        ' This polls every 50 ms for up to 20 seconds, matching by form name or type name. Only a
        ' visible form with a handle can take Invoke, which runs Act on the form's own thread.
        Return Tasks.Task.Run(Sub()
                                  Dim Deadline As Date = Now.AddSeconds(20)
                                  Do
                                      Try
                                          ' ToArray snapshots OpenForms, and an
                                          ' InvalidOperationException raised while forms open or
                                          ' close is ignored, so the next poll retries.
                                          For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                              If (F.Name = Name Or F.GetType.Name = Name) AndAlso F.Visible AndAlso F.IsHandleCreated Then
                                                  F.Invoke(Sub() Act(F))
                                                  Exit Sub
                                              End If
                                          Next
                                      Catch ex As InvalidOperationException
                                      End Try
                                      Thread.Sleep(50)
                                  Loop While Now < Deadline
                                  Throw New TimeoutException(Name & " did not show")
                              End Sub)
    End Function

    Public Function Find(Of T As Control)(ByVal F As Form, ByVal Name As String) As T
        ' The search covers nested controls too; the first match is taken, and a missing name
        ' throws.
        Return CType(F.Controls.Find(Name, True)(0), T)
    End Function

    ' Answers the next message box with this button, and gives its caption.
    Public Function AnswerMessage(ByVal Result As DialogResult) As Tasks.Task(Of String)
        ' The box's type name is MessageBoxForm. Setting DialogResult closes it, and the
        ' continuation hands back the caption read just before.
        Dim Caption As String = Nothing
        Return Answer("MessageBoxForm", Sub(F)
                                            Caption = F.Text
                                            F.DialogResult = Result
                                        End Sub).ContinueWith(Function(T) Caption)
    End Function

    Public Sub Click(ByVal F As Form, ByVal Button As String)
        ' PerformClick raises the button's Click as a user click would.
        Find(Of Button)(F, Button).PerformClick()
    End Sub
End Module

Option Compare Text

Friend Module GlobalFunction

    ''' <summary>
    ''' Builds the install Id from three five-digit GetId codes joined by dashes: the upper-cased
    ''' server, the upper-cased database name, and the database creation date as text. The Id
    ''' changes if any of the three changes.
    ''' </summary>
    Private Function GetBase(ByVal Pold As PolyData) As String
        Dim ret As String
        ret = GetId(Pold.Server.ToUpper) & "-"
        ret = ret & GetId(Pold.DataBase.ToUpper) & "-"

        Dim d As Date
        d = CDate(Pold.GetDataScalar("SELECT create_date FROM Sys.DataBases WHERE name ='" & Pold.DataBase.Replace("'", "''") & "'", False, False))
        ret = ret & GetId(d.ToString)
        Return ret
    End Function

    ''' <summary>
    ''' Weights each character code by its zero-based position, then multiplies by the length. For
    ''' "AB", 66*1*2 = 132, which is raised to 10132. An empty string yields 10000.
    ''' </summary>
    Private Function GetId(ByVal S As String) As String
        Dim i As Integer, j As Int32
        For i = 0 To S.Length - 1
            j += Asc(S.Chars(i)) * i
        Next
        j = j * S.Length
        If j < 10000 Then j += 10000I
        ' Results longer than five digits are cut to their leading five.
        Return Format(j, "00000").Substring(0, 5)
    End Function

    Private Function GetKey(ByVal Id As String) As Long
        Dim i As Long, ai As Long, r As Long
        For i = 0 To Id.Length - 1
            ' The Double quotient is rounded into the Long on assignment.
            ai += (Asc(Id.Chars(i).ToString) / (i + 1))
            r = r + (Asc(Id.Chars(i)) * i * ai)
        Next
        ' The total is scaled by the middle character's code, and its first eight digits become
        ' the key. The String result converts back to Long.
        r = r * Asc(Id.Chars(Id.Length \ 2))
        If CStr(r).Length < 8 Then
            Return CStr(r)
        Else
            Return CStr(r).Substring(0, 8)
        End If
    End Function

    Private Function GetNewKey(ByVal Id As String) As Long
        Dim i As Long, ai As Long, r As Long
        ' Uses the same scheme as GetKey but walks backwards and adds 5 per character. It then
        ' scales by the character at a third of the length and by 1642.
        For i = Id.Length - 1 To 0 Step -1
            ai += (Asc(Id.Chars(i).ToString) / (i + 1))
            r = r + Asc(Id.Chars(i)) * i * ai + 5
        Next
        r = r * Asc(Id.Chars(Id.Length \ 3))
        r = r * 1642
        If CStr(r).Length < 8 Then
            Return CStr(r)
        Else
            Return CStr(r).Substring(0, 8)
        End If
    End Function

    Friend Sub TestKey(ByVal Pold As PolyData)
        If Pold.Server = "POSTE1.example\SQLEXPRESS" _
            Or Pold.Server = "POSTE2.example\SQLEXPRESS" _
            Or Pold.Server = "POSTE3.example\SQLEXPRESS" Then
            Exit Sub
        End If
        Dim Id As String, Key As Long, TrueKey As Long, DateInstalle As Date
        Id = GetBase(Pold)
        TrueKey = CLng(Pold.GetDataScalar("SELECT VALEUR FROM SYS_CONFIG2 WHERE UTILISATEUR = '" & Id.ToString & "' AND PARAMETRE = 'KeyCode'", False, False))
        DateInstalle = CDate(Pold.GetDataScalar("SELECT create_date FROM Sys.DataBases WHERE name ='" & Pold.DataBase.Replace("'", "''") & "'", False, False))

        ' The cutoff literal is parsed with the current culture's date format, and databases
        ' created before it keep the GetKey algorithm.
        If DateInstalle < CDate("23/04/08") Then
            Key = GetKey(Id)
        Else
            Key = GetNewKey(Id)
        End If


        If Not TrueKey = Key Then
            Dim S As New GetSecurity(Id, Key)
            Select Case S.ShowDialog()
                Case Windows.Forms.DialogResult.OK
                    ' Deleting before inserting keeps a single KeyCode row for this Id.
                    Pold.ExecuteQuery("DELETE SYS_CONFIG2 WHERE UTILISATEUR = '" & Id.ToString & "' AND PARAMETRE = 'KeyCode'", False, 0)
                    Pold.ExecuteQuery("INSERT SYS_CONFIG2(UTILISATEUR, PARAMETRE, VALEUR) " _
                        & "SELECT '" & Id.ToString & "','KeyCode','" & Key.ToString & "'", False, 0)
                    Exit Sub
                Case Windows.Forms.DialogResult.Retry
                    ' Retry only ends the program once the server date is more than 60 days past
                    ' the database creation date; otherwise execution continues.
                    If Pold.GetDate > DateInstalle.AddDays(60) Then
                        MessageBox.Show("Vous ne pouvez plus utiliser Polymorphe 2.0 (la période de démo de 60 jours est dépassée)" & vbCrLf & "A Bientôt", "Polymorphe 2.0", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Process.GetCurrentProcess.Kill()
                    End If
                Case Windows.Forms.DialogResult.Cancel
                    Process.GetCurrentProcess.Kill()
            End Select
            S.Dispose()
            S = Nothing
        End If
    End Sub
End Module

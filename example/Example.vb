' How a program uses PolyData. Start: Example.exe "connection string", or with none for the connection dialog.
Module Example
    Sub Main(ByVal Args() As String)
        Dim Pd As New PolyData.PolyData(If(Args.Length > 0, Args(0), ""))
        ' The tables of Schema.sql where they are missing (one already there raises the SQLError event only).
        For Each Statement As String In IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Schema.sql")).Split(";"c)
            If Statement.Trim() <> "" Then Pd.ExecuteQuery(Statement, False, 0)
        Next
        Console.WriteLine("Serveur " & Pd.Server & ", base " & Pd.DataBase & ", utilisateur " & Pd.User & " (" & Pd.Domain & ")")
        Console.WriteLine("GetParameter(DELAI, 30) : " & Pd.GetParameter("DELAI", 30).ToString())
        Pd.SaveConfig("COULEUR", "Bleu")
        Console.WriteLine("GetConfig(COULEUR) : " & Pd.GetConfig("COULEUR"))
        Dim Dt As DataTable = Pd.GetData("SYS_PARAMETRE", "SYS_PARAMETRE = 'DELAI'")
        Dt.Rows(0)("VALEUR") = CInt(Dt.Rows(0)("VALEUR")) + 1
        Console.WriteLine("SaveDatarow : " & Pd.SaveDatarow(Dt.Rows(0)).ToString())
        For Each Dr As DataRow In Pd.GetData("SYS_PARAMETRE").Rows
            Console.WriteLine("GetData(SYS_PARAMETRE) : " & Dr("SYS_PARAMETRE").ToString() & " = " & Dr("VALEUR").ToString())
        Next
    End Sub
End Module

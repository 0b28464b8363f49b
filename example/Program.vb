' 使い方の例：dotnet run --project example -- 12 Sizes S M L
' 保守画面と同じく MAIN の一覧を読み、見出し(SUB 0)と明細 1..n を一括で新規登録して、もう一度一覧する。
Module Program

    Function Main(ByVal args() As String) As Integer
        Dim objSNAME As New clsSNAME.mclsSNAME
        Dim intCount As Integer

        ' args(0) is MAIN, and each later argument becomes one entry, so at least MAIN and a
        ' header name are needed.
        If args.Length < 2 Then
            Console.WriteLine("usage: dotnet run --project example -- MAIN header-name entry-name ...")
            Return 2
        End If

        ' The SNAME_CONNECTION environment variable overrides the built-in connection string. The
        ' connection stays open for all later calls and is closed before each Return that follows.
        objSNAME.mcnnMate.ConnectionString = If(Environment.GetEnvironmentVariable("SNAME_CONNECTION"), "Data Source=localhost;Database=sname;User Id=sname;Password=sname")
        objSNAME.mcnnMate.Open()
        objSNAME.mintKaisya = 1
        objSNAME.mintMain = CInt(args(0))
        subPrint(objSNAME)

        '見出しと明細
        objSNAME.mintMax = args.Length - 1
        ' mintMax entries use indexes 0 to mintMax-1. For example, "12 Sizes S M L" gives mintMax
        ' 4 and SUB 0 to 3 named Sizes, S, M and L.
        ReDim objSNAME.mudtSNAME(objSNAME.mintMax - 1)
        For intCount = 0 To objSNAME.mintMax - 1
            With objSNAME.mudtSNAME(intCount)
                .mintKAISYA = objSNAME.mintKaisya
                .mintMAIN = objSNAME.mintMain
                .mlngSUB = intCount
                .mstrNM = args(intCount + 1)
                .mstrNM2 = ""
                .mstrKANA = ""
            End With
        Next

        '監査値は要素0に
        objSNAME.mobjcommDB.pfcGetSysdate()
        ' All audit values come from one pfcGetSysdate call, so SETDATE and KOSDATE match.
        objSNAME.mlngTANTO = 1
        With objSNAME.mudtSNAME(0)
            .mintSETDATE = objSNAME.mobjcommDB.mintSYSDATE
            .mintKOSDATE = objSNAME.mobjcommDB.mintSYSDATE
            .mintKOSTIME = objSNAME.mobjcommDB.mintSYSDATE_Time
            .mintTNMTNO = 1
            .mstrPGMID = "example"
        End With

        ' Mode 1 is the insert batch; BatchTests uses 1, 2 and 3 for insert, change and delete.
        ' The tests expect a failed batch to be rolled back completely and to leave an ERROR line
        ' in the log.
        If Not objSNAME.fncCreateTransa(1, "") Then
            Console.WriteLine("The save failed; see clsCommDB.log in " & AppContext.BaseDirectory)
            objSNAME.mcnnMate.Close()
            Return 1
        End If

        Console.WriteLine("Saved.")
        subPrint(objSNAME)
        objSNAME.mcnnMate.Close()
        Return 0
    End Function

    Private Sub subPrint(ByVal objSNAME As clsSNAME.mclsSNAME)
        Dim dtb As New DataTable

        ' As ListTests expects of this call, the rows include SUB 0, are ordered by SUB, cover
        ' only mintMain, and have the columns CD and NM.
        objSNAME.fncSNAME_DataTable_Get_2(dtb)
        Console.WriteLine("MAIN " & objSNAME.mintMain & ": " & dtb.Rows.Count & " rows")
        For Each drw As DataRow In dtb.Rows
            Console.WriteLine("  " & drw("CD").ToString & "  " & drw("NM").ToString)
        Next
    End Sub

End Module

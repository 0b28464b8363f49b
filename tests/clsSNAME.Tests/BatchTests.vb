''' <summary>一括保存(SSNAME へのミラー)、呼び出し側トランザクション、エラー時のログとロールバック</summary>
Public Class BatchTests
    Inherits TestDB

    ''' <summary>
    ''' Keeps mintMax equal to the number of entries in the array.
    ''' </summary>
    Private Sub SetEntries(ByVal ParamArray udt() As clsSNAME.mclsSNAME.Data)
        mobj.mudtSNAME = udt
        mobj.mintMax = udt.Length
    End Sub

    <Fact>
    Public Sub 一括新規_SNAMEとSSNAMEに書き既存のSSNAMEはDELFLAGだけ戻す()
        ' SUB 2 already has an SSNAME row flagged deleted. The assertions expect the insert batch
        ' to clear that DELFLAG but keep its NM 'old' instead of overwriting it.
        Exec("INSERT INTO SSNAME (KAISYA, MAIN, SUB, NM, DELFLAG) VALUES (@p0, @p1, @p2, @p3, @p4)", KAISYA, 12, 2, "old", 1)
        SetEntries(Entry(0, "Sizes"), Entry(1, "S"), Entry(2, "M"))
        Assert.True(mobj.fncCreateTransa(1, ""))

        Assert.Equal("0:Sizes,1:S,2:M", Group("SNAME"))
        Assert.Equal("0:Sizes,1:S,2:old", Group("SSNAME"))
        Assert.Equal("0:0,1:0,2:0", Group("SSNAME", "DELFLAG"))
        ' SETDATE comes from the fixed mintSETDATE that Entry put in element 0, not from the
        ' clock.
        Assert.Equal("0:20261215,1:20261215,2:20261215", Group("SNAME", "SETDATE"))
        ' The batch log shows the keys unpadded and 担当者:0 because mlngTANTO is never set here.
        ' SingleEntryTests expects the zero-padded form.
        Assert.Contains("メインキー:12   サブキー:0 をその他名マスターに新規登録しました。 担当者:0", LogSince())
    End Sub

    <Fact>
    Public Sub 一括変更_削除優先_旧SUBから付け替え_フラグ無しは新規_スキップは触らない()
        For Each intSub In {0, 1, 3, 4}
            AddSNAME(12, intSub, "N" & intSub)
            Exec("INSERT INTO SSNAME (KAISYA, MAIN, SUB, NM, DELFLAG) VALUES (@p0, @p1, @p2, @p3, @p4)", KAISYA, 12, intSub, "N" & intSub, 0)
        Next
        Dim udtHead = Entry(0, "head")
        udtHead.mblnSkipFlag = True
        Dim udtMove = Entry(5, "moved")
        udtMove.mlngSUB_old = 3
        udtMove.mblnUpdFlag = True
        Dim udtDel = Entry(4, "N4")
        udtDel.mblnUpdFlag = True
        udtDel.mblnDelFlag = True
        Dim udtSkip = Entry(1, "skipped")
        udtSkip.mblnUpdFlag = True
        udtSkip.mblnSkipFlag = True
        ' Expected outcome: the skipped header keeps N0, udtMove moves SUB 3 to 5, udtDel removes
        ' SUB 4 (delete wins over update), Entry(6) has no update flag and is inserted, and
        ' udtSkip leaves SUB 1 as N1.
        SetEntries(udtHead, udtMove, udtDel, Entry(6, "new"), udtSkip)
        mobj.mbln有効(4) = True
        Assert.True(mobj.fncCreateTransa(2, ""))

        Assert.Equal("0:N0,1:N1,5:moved,6:new", Group("SNAME"))
        ' SUB 3, moved away, and SUB 4, deleted, stay in SSNAME with DELFLAG 1. SUB 5 and 6 are
        ' added there with DELFLAG 0.
        Assert.Equal("0:0,1:0,3:1,4:1,5:0,6:0", Group("SSNAME", "DELFLAG"))
        Assert.Contains("をその他名マスターに変更登録しました。", LogSince())
    End Sub

    <Fact>
    Public Sub 一括削除_SNAMEから消しSSNAMEはDELFLAG1()
        AddSNAME(12, 0, "Sizes")
        AddSNAME(12, 1, "S")
        AddSNAME(12, 2, "M")
        SetEntries(Entry(1, "S"), Entry(2, "M"))
        ' Mode 3 removes only the listed SUBs, so header SUB 0 survives.
        Assert.True(mobj.fncCreateTransa(3, ""))

        Assert.Equal("0:Sizes", Group("SNAME"))
        Assert.Equal("1:1,2:1", Group("SSNAME", "DELFLAG"))
        Assert.Contains("をその他名マスターから削除しました。", LogSince())
    End Sub

    <Fact>
    Public Sub 一括保存の失敗_全件ロールバックしてFalseとエラーログ()
        ' The second SUB 1 makes the third insert fail, and the expectation is that the first two
        ' inserts are undone with it.
        SetEntries(Entry(0, "Sizes"), Entry(1, "S"), Entry(1, "dup"))
        Assert.False(mobj.fncCreateTransa(1, ""))

        Assert.Equal("", Group("SNAME"))
        Assert.Equal("", Group("SSNAME"))
        Dim strLog As String = LogSince()
        ' The logged SQL contains doubled spaces, and the expected text has to match them exactly.
        Assert.Contains("ERROR clsSNAME SQL: INSERT  INTO  SNAME", strLog)
        ' A failed batch must log no success line.
        Assert.DoesNotContain("新規登録", strLog)
    End Sub

    <Fact>
    Public Sub 呼び出し側トランザクション_コミットまで見えない()
        AddSNAME(12, 0, "Sizes")
        AddSNAME(12, 1, "S")
        mobj.subその他名_Clear_All()
        mobj.mudtSNAME(0) = Entry(0, "XL")
        ' Handing the transaction to the class keeps the following writes uncommitted. Group reads
        ' through its own connection, so it still sees the old rows.
        mobj.mtrnOracle = mobj.mcnnMate.BeginTransaction
        ' Removes every row of MAIN 12 (SUB 0 and 1). The insert then adds element 0 under mlngSub
        ' 4.
        Assert.True(mobj.FncSName_Delete_Main())
        mobj.mlngSub = 4
        Assert.True(mobj.FncSName_Insert_Sub())
        Assert.Equal("0:Sizes,1:S", Group("SNAME"))

        mobj.mtrnOracle.Commit()
        Assert.Equal("4:XL", Group("SNAME"))
        ' Element 0 carries Entry's fixed SETDATE, yet this insert is expected to store today's
        ' date.
        Assert.Equal(Today(), CInt(Query("SELECT SETDATE FROM SNAME").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub 呼び出し側トランザクション_失敗した文で全体をロールバックしてFalse()
        AddSNAME(12, 0, "Sizes")
        AddSNAME(12, 1, "S")
        mobj.subその他名_Clear_All()
        mobj.mudtSNAME(0) = Entry(0, "XL")
        mobj.mtrnOracle = mobj.mcnnMate.BeginTransaction
        Assert.True(mobj.FncSQL_Write_Exec_No(mobj.fncALL_削除()))
        mobj.mlngSub = 4
        Assert.True(mobj.FncSName_Insert_Sub())
        ' Inserting SUB 4 a second time fails. The class is expected to roll back the whole caller
        ' transaction with it, including the earlier delete, so the original rows remain.
        Assert.False(mobj.FncSName_Insert_Sub())

        Assert.Equal("0:Sizes,1:S", Group("SNAME"))
        Assert.Contains("ERROR clsSNAME SQL: INSERT  INTO  SNAME", LogSince())
    End Sub

    <Fact>
    Public Sub 失敗した文_ログに残しFalse_１件登録はロールバック()
        Dim dtb As New DataTable
        dtb.Columns.Add("CD")
        dtb.Rows.Add(1)
        Assert.False(mobj.FncSQL_DataTable_Get(dtb, "SELECT NOCOLUMN FROM SNAME"))
        ' A failed SELECT returns False and leaves the table empty, even though it held a row
        ' before the call.
        Assert.Empty(dtb.Rows)
        Assert.Contains("ERROR clsSNAME SQL:SELECT NOCOLUMN FROM SNAME", LogSince())

        AddSNAME(12, 1, "S")
        mobj.mudtSNAME(0) = Entry(1, "dup")
        ' A single insert onto an existing key returns False, keeps the old row and logs no
        ' success line.
        Assert.False(mobj.fncその他名_新規())
        Assert.Equal("1:S", Group("SNAME"))
        Assert.DoesNotContain("新規登録", LogSince())
    End Sub

End Class

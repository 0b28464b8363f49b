''' <summary>１件の登録・変更・削除・取得と存在チェック</summary>
Public Class SingleEntryTests
    Inherits TestDB

    ''' <summary>
    ''' Resets the array to one element whose key is MAIN 12 of company KAISYA, taken from Entry,
    ''' plus the given SUB.
    ''' </summary>
    Private Sub SetKey(ByVal lngSub As Long)
        mobj.subその他名_Clear_All()
        mobj.mudtSNAME(0) = Entry(lngSub, "")
    End Sub

    <Fact>
    Public Sub 新規_登録した行を読み戻せる_日付はclsCommDBからログはコミット後()
        SetKey(1)
        With mobj.mudtSNAME(0)
            .mstrNM = "S"
            .mstrNM2 = "Small"
            .mdecVALUE1 = 10
            .mdecVALUE2 = 2.5D
            .mstrKANA = "ｴｽ"
        End With
        mobj.mlngTANTO = 7
        ' Although Entry set fixed dates, SETDATE and KOSDATE are expected to be today's date and
        ' HENDATE 0 for a new row. PGMID still comes from the entry.
        Assert.True(mobj.fncその他名_新規())

        SetKey(1)
        Assert.True(mobj.fncその他名_get())
        With mobj.mudtSNAME(0)
            Assert.Equal({"S", "Small", "ｴｽ"}, {.mstrNM, .mstrNM2, .mstrKANA})
            Assert.Equal({10D, 2.5D}, {.mdecVALUE1, .mdecVALUE2})
        End With
        Dim drw As DataRow = Query("SELECT SETDATE, HENDATE, KOSDATE, PGMID FROM SNAME").Rows(0)
        Assert.Equal({Today(), 0, Today()}, {CInt(drw("SETDATE")), CInt(drw("HENDATE")), CInt(drw("KOSDATE"))})
        Assert.Equal("TEST", CStr(drw("PGMID")))
        ' The single-entry log pads MAIN to 3 digits, SUB to 10 and the person to 5, from 12, 1
        ' and 7.
        Assert.Contains("メインキー:012   サブキー:0000000001 をその他名マスターに新規登録しました。 担当者:00007", LogSince())
    End Sub

    <Fact>
    Public Sub 変更_有効な列だけを書き引用符はそのまま()
        AddSNAME(12, 1, "S", "Small", 3, 4)
        Exec("UPDATE SNAME SET KANA = @p0", "ｴｽ")
        SetKey(1)
        With mobj.mudtSNAME(0)
            .mstrNM = "it's"
            .mstrNM2 = "x"
            .mdecVALUE1 = 9
            .mdecVALUE2 = 8
            .mstrKANA = "ｶ"
        End With
        mobj.mbln有効(4) = True
        mobj.mbln有効(7) = True
        ' Only flags 4 and 7 are set, so the expected row writes NM and VALUE2 and keeps NM2
        ' 'Small', VALUE1 3 and the old KANA. The quote in "it's" is stored as typed, and HENDATE
        ' becomes today.
        Assert.True(mobj.fncその他名_変更())

        Dim drw As DataRow = Query("SELECT NM, NM2, VALUE1, VALUE2, KANA, HENDATE FROM SNAME").Rows(0)
        Assert.Equal("it's|Small|3|8|ｴｽ|" & Today(), String.Join("|", drw.ItemArray))
        Assert.Contains("サブキー:0000000001 をその他名マスターに変更登録しました。", LogSince())
    End Sub

    <Fact>
    Public Sub 削除_１件だけ消える()
        AddSNAME(12, 1, "S")
        AddSNAME(12, 2, "M")
        SetKey(1)
        ' Removes only element 0's key, which leaves SUB 2.
        Assert.True(mobj.fncその他名_削除())
        Assert.Equal("2:M", Group("SNAME"))
        Assert.Contains("をその他名マスターから削除しました。", LogSince())
    End Sub

    <Fact>
    Public Sub 取得_空欄はスペース_無い行はFalse_クリアで配列は１件に戻る()
        AddSNAME(12, 1, "S", Nothing, 3)
        SetKey(1)
        Assert.True(mobj.fncその他名_get())
        With mobj.mudtSNAME(0)
            ' Null NM2 and KANA read back as a space, and a null VALUE2 reads back as 0.
            Assert.Equal({"S", " ", " "}, {.mstrNM, .mstrNM2, .mstrKANA})
            Assert.Equal({3D, 0D}, {.mdecVALUE1, .mdecVALUE2})
        End With

        SetKey(2)
        mobj.mudtSNAME(0).mstrNM = "keep"
        ' A missing row returns False and leaves element 0 as it was.
        Assert.False(mobj.fncその他名_get())
        Assert.Equal("keep", mobj.mudtSNAME(0).mstrNM)

        ReDim Preserve mobj.mudtSNAME(3)
        mobj.subその他名_Clear_All()
        Assert.Single(mobj.mudtSNAME)
        ' Clear_All shrinks the array back to one element with SUB_old 0 and an empty NM.
        Assert.Equal("0|", mobj.mudtSNAME(0).mlngSUB_old & "|" & mobj.mudtSNAME(0).mstrNM)
    End Sub

    <Fact>
    Public Sub 複数取得_MAINとSUBの範囲で並べて読む()
        AddSNAME(12, 0, "Sizes")
        AddSNAME(12, 1, "S")
        AddSNAME(12, 2, "M")
        AddSNAME(12, 3, "L")
        AddSNAME(13, 1, "A")
        AddSNAME(14, 1, "B")
        mobj.mintFromMain = 12
        mobj.mintToMain = 13
        mobj.mlngFromSub = 1
        mobj.mlngToSub = 2
        ' MAIN 12 to 13 and SUB 1 to 2, ordered by MAIN then SUB. SUB 0 and 3 of MAIN 12 and all
        ' of MAIN 14 fall outside.
        Assert.True(mobj.fncその他名複数_get())
        Assert.Equal({"12/1/S", "12/2/M", "13/1/A"}, mobj.mudtSNAME.Select(Function(d) d.mintMAIN & "/" & d.mlngSUB & "/" & d.mstrNM))

        mobj.mintFromMain = 20
        mobj.mintToMain = 20
        ' When nothing matches, the call returns False and keeps the three entries from the
        ' previous read.
        Assert.False(mobj.fncその他名複数_get())
        Assert.Equal(3, mobj.mudtSNAME.Length)
    End Sub

    <Fact>
    Public Sub 存在チェック_名称を返す()
        AddSNAME(12, 0, "Sizes")
        AddSNAME(12, 1, Nothing)
        mobj.mlngSub = 1
        Assert.True(mobj.fncSname_Check())
        ' A null NM comes back as ' ', and a miss sets the name to empty.
        Assert.Equal(" ", mobj.mstrSname_Name)
        mobj.mlngSub = 9
        Assert.False(mobj.fncSname_Check())
        Assert.Equal("", mobj.mstrSname_Name)

        Assert.True(mobj.fncSNAME_MainCheck())
        Assert.Equal("Sizes", mobj.mstrSname_Name)
        mobj.mstrSname_Name = ""
        ' The SSNAME check is expected to succeed and give 'Sizes' even though this test put no
        ' row in SSNAME.
        Assert.True(mobj.fncSSNAME_MainCheck())
        Assert.Equal("Sizes", mobj.mstrSname_Name)
        Assert.True(mobj.fncSNAME_SubCheck())
        Assert.True(mobj.fncSSNAME_SubCheck())

        mobj.mintMain = 13
        ' MAIN 13 has no rows, so all four checks fail.
        Assert.False(mobj.fncSNAME_MainCheck())
        Assert.False(mobj.fncSSNAME_MainCheck())
        Assert.False(mobj.fncSNAME_SubCheck())
        Assert.False(mobj.fncSSNAME_SubCheck())
    End Sub

End Class

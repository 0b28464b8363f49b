''' <summary>一覧の取得</summary>
Public Class ListTests
    Inherits TestDB

    ''' <summary>
    ''' The table last made by Fresh, so Rows() can read it without an argument.
    ''' </summary>
    Private mdtb As DataTable

    ' 呼び出しごとに新しい表（同じ表に別の列の結果を読むと列が足される）
    Private Function Fresh() As DataTable
        mdtb = New DataTable
        Return mdtb
    End Function

    Private Function Rows(Optional ByVal dtb As DataTable = Nothing) As String
        ' Joins fields with '/' and rows with ','. DBNull prints as empty, so a ' ' in the
        ' expected strings is a real space written by the class for a blank column.
        Return String.Join(",", If(dtb, mdtb).Rows.Cast(Of DataRow).Select(Function(r) String.Join("/", r.ItemArray)))
    End Function

    Private Sub AddSizes()
        AddSNAME(12, 0, "Sizes")
        ' SUB 1 has VALUE1 3, SUB 2 has VALUE2 5, and SUB 3 has a null NM. MAIN 13 is another
        ' group that the MAIN 12 lists must leave out.
        AddSNAME(12, 1, "S", Nothing, 3)
        AddSNAME(12, 2, "M", Nothing, Nothing, 5)
        AddSNAME(12, 3, Nothing)
        AddSNAME(13, 1, "A")
    End Sub

    <Fact>
    Public Sub 呼び出し側のSELECT_表とmDBTableに読む()
        AddSizes()
        mobj.mudtSNAME(0) = Entry(1, "")
        Assert.True(mobj.FncSQL_DataTable_Get(Fresh(), mobj.fncSNAME_Select()))
        ' fncSNAME_Select is expected to list every MAIN 12 SUB except element 0's SUB 1. The
        ' columns are SUB, NM, NM2, VALUE1 and VALUE2, with a null name shown as a space and a
        ' null value as 0.
        Assert.Equal("0/Sizes/ /0/0,2/M/ /0/5,3/ / /0/0", Rows())

        ' fncSQL_DataTable_EXEC runs any statement into mDBTable instead of a passed table.
        Assert.True(mobj.fncSQL_DataTable_EXEC("SELECT MAIN, NM FROM SNAME WHERE SUB = 1 ORDER BY MAIN"))
        Assert.Equal("12/S,13/A", Rows(mobj.mDBTable))
    End Sub

    <Fact>
    Public Sub MAINのコード一覧_見出しの有無とSUB範囲と値()
        AddSizes()
        Assert.True(mobj.fncSNAME_DataTable_Get_2(Fresh()))
        Assert.Equal("0/Sizes,1/S,2/M,3/ ", Rows())
        Assert.True(mobj.fncSNAME_DataTable_Get_NM(Fresh()))
        ' Get_2 includes SUB 0 and Get_NM starts at SUB 1.
        Assert.Equal("1/S,2/M,3/ ", Rows())
        Assert.True(mobj.fncMainDBTable(Fresh(), 12, 1, 0))
        ' With a To of 0 the list runs to the last SUB, 3. With 0 and 2 below, it stops at SUB 2.
        Assert.Equal("1/S,2/M,3/ ", Rows())
        Assert.True(mobj.fncMainDBTable(Fresh(), 12, 0, 2))
        Assert.Equal("0/Sizes,1/S,2/M", Rows())
        Assert.True(mobj.FncSubValue1_Get(Fresh(), 12))
        ' The value lists skip SUB 0 and show null values as 0.
        Assert.Equal("1/3,2/0,3/0", Rows())
        Assert.True(mobj.FncSubValue1Value2_Get(Fresh(), 12))
        Assert.Equal("1/3/0,2/0/5,3/0/0", Rows())
    End Sub

    <Fact>
    Public Sub DMとラベル_NMとNM2をハイフンでつなぎ空欄はスペース()
        AddSNAME(72, 0, "DM")
        AddSNAME(72, 1, "A")
        AddSNAME(72, 2, Nothing, "B")
        AddSNAME(71, 1, "L", "X")
        Assert.True(mobj.fncSNAME_DataTable_Get_DM(Fresh()))
        ' NM and NM2 are joined by '-', with each null side shown as a space, so SUB 2 with only
        ' NM2 'B' gives ' -B'. The DM list reads MAIN 72 including SUB 0, and the LABEL list reads
        ' MAIN 71.
        Assert.Equal("0/DM- ,1/A- ,2/ -B", Rows())
        Assert.True(mobj.fncSNAME_DataTable_Get_LABEL(Fresh()))
        Assert.Equal("1/L-X", Rows())
    End Sub

    <Fact>
    Public Sub 全社索引とグループごとの１行()
        AddSNAME(5, 0, Nothing, "n2", 9)
        AddSNAME(5, 1, "A", Nothing, 10)
        AddSNAME(12, 0, "Sizes")
        Assert.True(mobj.fncSQL_DataTable_Index_Get(Fresh()))
        ' The index covers every MAIN of the company, ordered by MAIN then SUB, whatever mintMain
        ' is.
        Assert.Equal("5/0/ / /0/0,5/1/A/ /10/0,12/0/ / /0/0", Rows())

        mobj.mlngSub = 3
        Assert.True(mobj.fncSQL_DataTable_DataGridIndex_Get(Fresh()))
        ' Each MAIN gives one row from its SUB 0: CD, NM and 'CD:NM'. A null NM is ' ' in the
        ' second column but nothing after the colon. The call also resets mlngSub to 0.
        Assert.Equal("5/ /5:,12/Sizes/12:Sizes", Rows())
        Assert.Equal(0L, mobj.mlngSub)
    End Sub

    <Fact>
    Public Sub 店舗とコードの組_店舗範囲と99999()
        For Each intTenpo In {1, 2, 3}
            Exec("INSERT INTO TENPO (KAISYA, CD) VALUES (@p0, @p1)", KAISYA, intTenpo)
        Next
        AddSNAME(5, 0, "Zones")
        AddSNAME(5, 1, "Z1", Nothing, 10)
        AddSNAME(5, 2, "Z2", Nothing, 20, 30)
        AddSNAME(20, 1, "K1")
        AddSNAME(20, 2, "K2")
        AddSNAME(20, 3, "K3")

        ' 新しいインスタンスの最初の呼び出しが失敗しても False を返す
        Assert.False(mobj.FncSNAME_DataTable_Get_KYKSO(Fresh(), False, False, 1, 1, 2, 3))
        ' The logged SQL shows that with both flags False the statement is only an ORDER BY
        ' clause.
        Assert.Contains("ERROR clsSNAME SQL: ORDER BY 1,2", LogSince())
        Assert.True(mobj.FncSNAME_DataTable_Get_KYKSO(Fresh(), True, True, 1, 1, 2, 3))
        ' Both flags are set, so shop 1 (range 1 to 1) and the 99999 row are each paired with
        ' codes 2 and 3.
        Assert.Equal("1/2,1/3,99999/2,99999/3", Rows())
        Assert.True(mobj.FncSNAME_DataTable_Get(Fresh(), True, True, 1, 2))
        Assert.Equal("1/1,1/2,2/1,2/2,99999/1,99999/2", Rows())
        Assert.True(mobj.FncSNAME_DataTable_Get_3(Fresh(), True, False, 3, 3, 20))
        ' Get_3's last argument selects the MAIN. The first flag adds the shop rows (3 to 3), the
        ' second the 99999 row, and SUB 0 never appears.
        Assert.Equal("3/1,3/2,3/3", Rows())
        Assert.True(mobj.FncSNAME_DataTable_Get_3(Fresh(), False, True, 0, 0, 5))
        Assert.Equal("99999/1,99999/2", Rows())
        Assert.True(mobj.FncSNAME_DataTable_Get_1(Fresh()))
        ' The rows are sorted by TZONE before they are compared, so the order the class returns
        ' does not matter. A null VALUE2 prints as 0 in '10-0'.
        Assert.Equal("1/10-0,2/20-30", String.Join(",", mdtb.Select("", "TZONE").Select(Function(r) String.Join("/", r.ItemArray))))
    End Sub

    <Fact>
    Public Sub サイズ名称_MAIN6()
        AddSNAME(6, 0, "Size")
        AddSNAME(6, 3, "M")
        AddSNAME(6, 4, Nothing)
        Assert.True(mobj.fncSQLSizeout_cobDataSource(Fresh()))
        ' MAIN 6 with SUB 0 included and 'SUB:NM' in the third column. A null NM gives ' ' and
        ' then an empty label.
        Assert.Equal("0/Size/0:Size,3/M/3:M,4/ /4:", Rows())
    End Sub

    <Fact>
    Public Sub サイズ名称はmDBTableを消さない()
        AddSNAME(6, 3, "M")
        Assert.True(mobj.fncSQL_DataTable_EXEC("SELECT SUB FROM SNAME"))
        Assert.True(mobj.fncSQLSizeout_cobDataSource(Fresh()))
        ' mDBTable still holds the earlier SUB result after the size list goes into the passed
        ' table.
        Assert.Equal("3", Rows(mobj.mDBTable))
    End Sub

End Class

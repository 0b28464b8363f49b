''' <summary>サイズパターンの展開と使用チェック</summary>
Public Class SizePatternTests
    Inherits TestDB

    ''' <summary>
    ''' MAIN 6 names sizes by SUB. Each pattern slot keeps a size SUB in VALUE1: 701 has slot 1 on
    ''' size 3, slot 2 on size 4 and slot 12 on size 3; 702 has slot 1 on size 9, which MAIN 6
    ''' lacks.
    ''' </summary>
    Private Sub AddPatterns()
        AddSNAME(6, 0, "サイズ")
        AddSNAME(6, 3, "M")
        AddSNAME(6, 4, "L")
        AddSNAME(701, 0, "PatA", Nothing, 0)
        AddSNAME(701, 1, "x", Nothing, 3)
        AddSNAME(701, 2, "y", Nothing, 4)
        AddSNAME(701, 12, "q", Nothing, 3)
        AddSNAME(702, 0, "PatB", Nothing, 0)
        AddSNAME(702, 1, "z", Nothing, 9)
        mobj.mintFromMain = 701
        mobj.mintToMain = 702
    End Sub

    Private Shared Function Slots(ByVal dtb As DataTable, ByVal ParamArray strColumns() As String) As String
        ' One field per requested column, with DBNull shown as empty.
        Return String.Join(",", dtb.Rows.Cast(Of DataRow).Select(Function(r) String.Join("/", strColumns.Select(Function(c) r(c).ToString))))
    End Function

    <Fact>
    Public Sub パターン展開_MAIN6の名称または自分の名称_無ければマイナス1()
        AddPatterns()
        Dim dtb As DataTable = Nothing
        ' The return value is the pattern count. SUB holds the pattern's SUBs each followed by
        ' '/', so 701 reads as SUB "0/1/2/", NM PatA, then M/3 and L/4. Slot 1 of 702, whose size
        ' 9 has no MAIN 6 name, drops out and leaves an empty name with 0.
        Assert.Equal(2, mobj.fncGetPaternSize(dtb))
        Assert.Equal("701/0/1/2//PatA/M/3/L/4,702/0//PatB//0//0", Slots(dtb, "CD", "SUB", "NM", "NM_1", "VALUE1_1", "NM_2", "VALUE1_2"))

        dtb = Nothing
        Assert.Equal(2, mobj.fncGetPaternSize_New(dtb, 0))
        ' The _New variants take the slot's own NM, so 702 keeps slot 1 as z/9.
        Assert.Equal("701/0/1/2//x/3/y,702/0/1//z/9/", Slots(dtb, "CD", "SUB", "NM_1", "VALUE1_1", "NM_2"))

        dtb = Nothing
        Assert.Equal(2, mobj.fncGetPaternSize15(dtb))
        ' Only the 15-slot variants list slot 12, giving SUB "0/1/2/12/" for 701.
        Assert.Equal("701/0/1/2/12//M/3,702/0///0", Slots(dtb, "CD", "SUB", "NM_12", "VALUE1_12"))

        dtb = Nothing
        Assert.Equal(2, mobj.fncGetPaternSize_New15(dtb, 0))
        Assert.Equal("0/1/2/12//q,0/1//", Slots(dtb, "SUB", "NM_12"))

        mobj.mintFromMain = 800
        mobj.mintToMain = 800
        Assert.Equal(-1, mobj.fncGetPaternSize(dtb))
        ' No pattern MAIN in range returns -1 and an empty table.
        Assert.Empty(dtb.Rows)
    End Sub

    <Fact>
    Public Sub パターン使用チェック_DELDATE0のSITZMかHACYUがあればFalse()
        ' A SITZM row with a nonzero DELDATE does not count. Pattern 6 is in use through SITZM and
        ' pattern 7 through HACYU, and both check variants give the same answers.
        Exec("INSERT INTO SITZM (KAISYA, DELDATE, SIZEPAT) VALUES (@p0, @p1, @p2)", KAISYA, 20260101, 5)
        Exec("INSERT INTO SITZM (KAISYA, DELDATE, SIZEPAT) VALUES (@p0, @p1, @p2)", KAISYA, 0, 6)
        Exec("INSERT INTO HACYU (KAISYA, DELDATE, SIZEPAT) VALUES (@p0, @p1, @p2)", KAISYA, 0, 7)
        Assert.True(mobj.FncSIZEPATTERN_ITEM_Check(5))
        Assert.False(mobj.FncSIZEPATTERN_ITEM_Check(6))
        Assert.False(mobj.FncSIZEPATTERN_ITEM_Check(7))
        Assert.True(mobj.FncSIZEPATTERN_ITEM_Check15(5))
        Assert.False(mobj.FncSIZEPATTERN_ITEM_Check15(6))
        Assert.False(mobj.FncSIZEPATTERN_ITEM_Check15(7))

        ' 件数が読めなければ使用中とみなす
        mobj.mcnnMate.Close()
        Assert.False(mobj.FncSIZEPATTERN_ITEM_Check(5))
        Assert.False(mobj.FncSIZEPATTERN_ITEM_Check15(5))
    End Sub

    <Fact>
    Public Sub 呼び出し側のパターン_CDマイナス700で行にまとめVALUE1を括弧で付ける()
        ' Pattern MAIN 712 becomes CD 12. SUB 0 fills NM, and slot n fills NMn as 'NM(VALUE1)',
        ' with VALUE1 0 shown bare as 'F'.
        AddSNAME(712, 0, "PatA", Nothing, 0)
        AddSNAME(712, 1, "M", Nothing, 3)
        AddSNAME(712, 2, "F", Nothing, 0)
        AddSNAME(712, 11, "X", Nothing, 2)
        Dim strSQL As String = "SELECT MAIN AS CD, SUB, NM, VALUE1 FROM SNAME ORDER BY MAIN, SUB"
        For Each intSlots In {10, 15}
            Dim dtb As New DataTable
            ' The caller builds the table: CD as the primary key, NM, and then NM1 to NM10 or NM1
            ' to NM15.
            dtb.PrimaryKey = {dtb.Columns.Add("CD", GetType(Integer))}
            dtb.Columns.Add("NM")
            For i As Integer = 1 To intSlots
                dtb.Columns.Add("NM" & i)
            Next
            If intSlots = 10 Then
                Assert.True(mobj.fncSQL_DataTable_EXEC_SizePattern(dtb, strSQL))
                ' The ten-slot table has no column for slot 11, so X(2) shows up only in the
                ' 15-slot case.
                Assert.Equal("12/PatA/M(3)/F/", Slots(dtb, "CD", "NM", "NM1", "NM2", "NM10"))
            Else
                Assert.True(mobj.fncSQL_DataTable_EXEC_SizePattern15(dtb, strSQL))
                Assert.Equal("12/PatA/M(3)/F/X(2)", Slots(dtb, "CD", "NM", "NM1", "NM2", "NM11"))
            End If
        Next
    End Sub

End Class

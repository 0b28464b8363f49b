' Reads and writes rows of the SNAME table, keyed by KAISYA, MAIN and SUB, and keeps the SSNAME
' table in step with it. Every method shares one connection, one command object and one data
' reader, and each call overwrites the command's text, so calls on one instance must run one at a
' time. Read helpers do one of three things: load a caller's DataTable, fill the mudtSNAME array,
' or leave drdMate open for the caller to read and close. Write helpers either run a single
' statement in a transaction of their own and log it, or build SQL text that fncCreateTransa runs
' element by element inside one transaction, together with matching SSNAME statements. The
' size-pattern loaders pivot the SUB rows of a MAIN range into one DataTable row per MAIN.
Option Explicit On

Imports System.Data.OracleClient
Imports clsCommDB

Public Class mclsSNAME

    ''' <summary>
    ''' Shared connection used by every query and write in the class. No method here opens or closes
    ''' it, so it must already be open before any of them is called.
    ''' </summary>
    Public mcnnMate As New OracleClient.OracleConnection
    ''' <summary>
    ''' Transaction used by the write paths. fncsql_write_Exec_1 and fncCreateTransa begin a new one
    ''' here on each call. FncSQL_Write_Exec_No, fncSQL_Write_Exec and fncSQL_SendWrite_Exec only
    ''' attach whatever it holds, so for them the transaction must already have been begun and must
    ''' be committed elsewhere.
    ''' </summary>
    Public mtrnOracle As OracleTransaction
    ''' <summary>
    ''' Helper for error and audit logging and for the system date. The insert and update builders
    ''' call pfcGetSysdate before they read its mintSYSDATE and mintSYSDATE_Time fields.
    ''' </summary>
    Public mobjcommDB As New clsCommDB.mclsCommDB()

    ''' <summary>
    ''' One command object reused by every method. Each call overwrites CommandText and Connection,
    ''' but once a write method assigns Transaction it stays on the command for the queries that
    ''' follow.
    ''' </summary>
    Private mcmdMate As New OracleCommand
    ''' <summary>
    ''' Shared reader. fncSQL_Read_Exec leaves it open so the calling method can read rows from it,
    ''' and that method then closes it. Every new ExecuteReader replaces the reference.
    ''' </summary>
    Private drdMate As OracleDataReader
    ''' <summary>
    ''' Program id written with every error log entry.
    ''' </summary>
    Private Const mstrPGMID As String = "clsSNAME"

    ''' <summary>
    ''' Operation codes passed to fncsql_write_Exec_1 and fncCreateTransa. In fncsql_write_Exec_1
    ''' they choose the log message; in fncCreateTransa they choose both which statements are built
    ''' for each element and which log message is written.
    ''' </summary>
    Private Const 新規 As Integer = 1
    Private Const 変更 As Integer = 2
    Private Const 削除 As Integer = 3

    ''' <summary>
    ''' Company key used in the WHERE clause of almost every query. mintMain and mlngSub below are
    ''' the MAIN and SUB keys read by the check methods and by the mintMain-based builders.
    ''' </summary>
    Public mintKaisya As Integer
    Public mintMain As Integer
    Public mlngSub As Long
    'SN3020-----------------------------------------------------------------
    ''' <summary>
    ''' MAIN range, both ends inclusive, for fncその他名複数_get and the size pattern loaders.
    ''' </summary>
    Public mintFromMain As Integer
    Public mintToMain As Integer

    ''' <summary>
    ''' Inclusive SUB range used only by fncその他名複数_get. The size-pattern loaders use fixed SUB
    ''' ranges instead.
    ''' </summary>
    Public mlngFromSub As Long
    Public mlngToSub As Long
    '-----------------------------------------------------------------------
    Public mstrSname_Name As String

    ''' <summary>
    ''' Target table of fncSQL_DataTable_EXEC only; the other loaders fill a table passed in by the
    ''' caller.
    ''' </summary>
    Public mDBTable As New DataTable

    ''' <summary>
    ''' Working rows. Single-row methods read and write index 0, and fncCreateTransa walks indexes 0
    ''' to mintMax - 1. Element 0 also supplies the audit fields used by every batch builder.
    ''' </summary>
    Public mudtSNAME() As Data = New Data(0) {}

    ''' <summary>
    ''' Row array read by the SSNAME builders. subDataSet makes it the very same array as mudtSNAME.
    ''' </summary>
    Public mudtSSNAME() As Data = New Data(0) {}

    '４．ＳＱＬ処理

    '（１）データセット取得処理

    'データセット取得処理(SELECT)
    Public Function FncSQL_DataTable_Get(ByRef DBTable As DataTable, _
                                             ByVal strSQL As String) As Boolean
        ' Runs any SELECT built by the caller and replaces DBTable's rows with the result,
        ' returning True on success. On an exception the SQL is logged and False is returned.
        ' DBTable must not be Nothing: Clear runs before the Try, so a null table throws to the
        ' caller instead of returning False.
        Dim objException As Exception

        FncSQL_DataTable_Get = False

        'データセットクリア（Delete)
        DBTable.Clear()

        Try
            ' Only CommandText and Connection are set. CommandType and Transaction keep whatever
            ' an earlier write method left on the shared command.
            With mcmdMate
                .CommandText = strSQL       '１）ＳＱＬ作成 
                .Connection = mcnnMate      '２）発行済み接続オブジェクトに関連付き
            End With
            drdMate = mcmdMate.ExecuteReader    ' ３）レコードセットオブジェクト生成                            
            DBTable.Clear()
            ' Load creates columns from the reader's schema when the table has none, so an empty
            ' new DataTable needs no setup. With OverwriteChanges, incoming rows replace existing
            ' rows that have the same primary key, if the table has one.
            DBTable.Load(drdMate, LoadOption.OverwriteChanges)     ' ４）データセットへ取込み（データー取込中、削除）

            FncSQL_DataTable_Get = True
        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            FncSQL_DataTable_Get = False
        End Try
        ' The reader is closed here, after the Try, on both the success and the error path. If
        ' ExecuteReader threw, drdMate may still point at an earlier call's reader; the IsClosed
        ' test skips it when it is already closed.
        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then drdMate.Close()        'DataReaderオブジェクトクローズ

    End Function
    'SNAME DATATABLE GET
    Public Function fncSNAME_DataTable_Get_DM(ByRef DBTable As DataTable) As Boolean

        'DM専用
        '************************************************************************************
        '*機能
        '*  SNAMEＤＢの一覧を取得する
        '*引数
        '*　I/O   NAME            TYPE        内容
        '*  Ret   fncSNAME_DataTable_Get_DM Boolean     True:正常終了 False:異常終了
        '*  O     DBTable         DataTable   データセット
        '************************************************************************************
        Dim strSQL As String
        ' Loads SUB as CD, and NM and NM2 joined by a hyphen as NM, for MAIN 72 of the current
        ' company, sorted by CD. The SUB 0 row is included when it exists. A null NM or NM2
        ' becomes one space, so a row with NM 'A' and no NM2 yields 'A- '.
        Dim objException As Exception

        fncSNAME_DataTable_Get_DM = False

        strSQL = Nothing
        strSQL = "SELECT NVL(SUB,  0)  AS CD," & vbCrLf
        strSQL = strSQL & "       NVL(NM, ' ') || '-' || NVL(NM2, ' ') AS NM " & vbCrLf
        strSQL = strSQL & "FROM SNAME" & vbCrLf
        strSQL = strSQL & "WHERE KAISYA=" & mintKaisya & vbCrLf
        ' The MAIN value is a literal here, so this query ignores mintMain.
        strSQL = strSQL & "  AND MAIN  =　" & 72 & " " & vbCrLf
        strSQL = strSQL & "ORDER BY CD"

        'データセットクリア（Delete)
        DBTable.Clear()
          
        Try

            With mcmdMate
                .CommandText = strSQL       '１）ＳＱＬ作成
                .Connection = mcnnMate      '２）発行済み接続オブジェクトに関連付き
            End With
            drdMate = mcmdMate.ExecuteReader    '３）レコードセットオブジェクト生成
            DBTable.Clear()
            DBTable.Load(drdMate, LoadOption.OverwriteChanges)    '４）データセットへ取込み（データー取込中、削除）

            fncSNAME_DataTable_Get_DM = True
        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            fncSNAME_DataTable_Get_DM = False
        End Try
        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then drdMate.Close()        'DataReaderオブジェクトクローズ

    End Function
    'SNAME DATATABLE GET
    Public Function FncSNAME_DataTable_Get_KYKSO(ByRef DBTable As DataTable, ByVal blnItem As Boolean, ByVal blnAll As Boolean, ByVal intTenpo_S As Integer, ByVal intTenpo_E As Integer, ByVal intSUB_S As Integer, ByVal intSUB_E As Integer) As Boolean

        '呼び出し先 FRMSH3020
        '************************************************************************************
        '*機能
        '*  SNAMＥを取得する
        '*引数
        '*　I/O   NAME          TYPE        内容
        '*  Ret   fncSNAME_DataTable_Get Boolean     True:正常終了 False:異常終了
        '*  O     DBTable       DataTable   データセット
        '*  I     blnItem       Boolean     項目式選択フラッグ
        '*  I     blnAll        Boolean     一律選択フラッグ
        '*  I     intTenpo      Integer     開始課店コード
        '*  I     intTenpo      Integer     終了課店コード
        '*  I     intSUB        Integer     開始拠点枝番コード]
        '*  I     intSUB        Integer     終了拠点枝番コード
        '************************************************************************************
        Dim strSQL As String = ""
        ' Returns TENPO and KYKSO pairs from up to two branches chosen by the flags. With blnItem,
        ' every TENPO row whose CD is in intTenpo_S..intTenpo_E is paired with every MAIN 20 row
        ' whose SUB is in intSUB_S..intSUB_E and above 0. Only KAISYA links the two tables, so 3
        ' stores and 2 SUBs give 6 rows. With blnAll, each matching SUB appears once with TENPO
        ' fixed at 99999.
        Dim objException As Exception
        FncSNAME_DataTable_Get_KYKSO = False

        If blnItem = True Then
            strSQL = " SELECT  NVL(A.CD,  0) AS TENPO "                            '店舗コード
            strSQL = strSQL & "       ,NVL(B.SUB, 0) AS KYKSO "                    '　拠点コード
            strSQL = strSQL & "  FROM  TENPO A ,SNAME B "                             '店舗マスター、その他名マスター
            strSQL = strSQL & " WHERE A.KAISYA = " & mintKaisya                    'グループ会社
            strSQL = strSQL & " And B.KAISYA = " & mintKaisya                    'グループ会社
            strSQL = strSQL & "   AND A.CD BETWEEN " & intTenpo_S                'FROM
            strSQL = strSQL & " AND " & intTenpo_E                               'TO
            strSQL = strSQL & "   AND B.MAIN   = 20 "
            strSQL = strSQL & "   AND B.SUB BETWEEN " & intSUB_S                'FROM
            strSQL = strSQL & " AND " & intSUB_E                                               'TO
            strSQL = strSQL & "   AND B.SUB > 0"                          '拠点コード


        End If

        ' When both flags are set, UNION ALL joins the branches and keeps duplicates. When both
        ' are False, the statement is just the ORDER BY clause, which the database rejects, so the
        ' method logs it and returns False.
        If blnItem = True And blnAll = True Then '
            strSQL = strSQL & " UNION ALL "
        End If

        If blnAll = True Then                                                  '一律で選択された場合
            strSQL = strSQL & " SELECT  99999         AS TENPO "                '店舗コード
            strSQL = strSQL & "       ,NVL(B.SUB, 0) AS KYKSO "                       '　拠点コード
            strSQL = strSQL & "  FROM  SNAME B "                                 'その他名マスター
            strSQL = strSQL & " WHERE B.KAISYA = " & mintKaisya                             'グループ会社
            strSQL = strSQL & "   AND B.MAIN   = 20 "
            strSQL = strSQL & "   AND B.SUB BETWEEN " & intSUB_S                'FROM
            strSQL = strSQL & " AND " & intSUB_E                               'TO
            strSQL = strSQL & "   AND B.SUB > 0"                          '拠点コード
        End If
        ' The ORDER BY sorts the combined result by TENPO and then KYKSO, so the 99999 rows of the
        ' blanket branch follow every store code below 99999.
        strSQL = strSQL & " ORDER BY 1,2 "

        'データセットクリア（Delete)
        DBTable.Clear()

        Try
            With mcmdMate
                .CommandText = strSQL       '１）ＳＱＬ作成
                .Connection = mcnnMate      '２）発行済み接続オブジェクトに関連付き
            End With
            drdMate = mcmdMate.ExecuteReader    '３）レコードセットオブジェクト生成
            DBTable.Clear()
            DBTable.Load(drdMate, LoadOption.OverwriteChanges)    '４）データセットへ取込み（データー取込中、削除）

            FncSNAME_DataTable_Get_KYKSO = True
        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            FncSNAME_DataTable_Get_KYKSO = False
        End Try
        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then drdMate.Close()        'DataReaderオブジェクトクローズ
    End Function

    ''' <summary>
    ''' Same shape as fncSNAME_DataTable_Get_DM but for MAIN 71. CD is SUB and NM is 'NM-NM2', with
    ''' nulls turned into single spaces; rows are ordered by CD and the SUB 0 row is included.
    ''' </summary>
    Public Function fncSNAME_DataTable_Get_LABEL(ByRef DBTable As DataTable) As Boolean

        Dim strSQL As String
        Dim objException As Exception

        fncSNAME_DataTable_Get_LABEL = False

        strSQL = Nothing
        strSQL = "SELECT NVL(SUB,  0)  AS CD," & vbCrLf
        strSQL = strSQL & "       NVL(NM, ' ') || '-' || NVL(NM2, ' ') AS NM " & vbCrLf
        strSQL = strSQL & "FROM SNAME" & vbCrLf
        strSQL = strSQL & "WHERE KAISYA=" & mintKaisya & vbCrLf
        strSQL = strSQL & "  AND MAIN  =　" & 71 & " " & vbCrLf
        strSQL = strSQL & "ORDER BY CD"

        'データセットクリア（Delete)
        DBTable.Clear()

        Try

            With mcmdMate
                .CommandText = strSQL       '１）ＳＱＬ作成
                .Connection = mcnnMate      '２）発行済み接続オブジェクトに関連付き
            End With
            drdMate = mcmdMate.ExecuteReader    '３）レコードセットオブジェクト生成
            DBTable.Clear()
            DBTable.Load(drdMate, LoadOption.OverwriteChanges)    '４）データセットへ取込み（データー取込中、削除）

            fncSNAME_DataTable_Get_LABEL = True
        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            fncSNAME_DataTable_Get_LABEL = False
        End Try
        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then drdMate.Close()        'DataReaderオブジェクトクローズ

    End Function
    ' SUB値、VALUE1、VALUE2を取得する
    Public Function FncSubValue1Value2_Get(ByRef dtbMain As DataTable, ByVal intMainKey As Integer) As Boolean
        '------------------------------------------------------------------------------------
        '   機能：SNAME(その他名マスタ)      データセットアダプタ設定　
        '------------------------------------------------------------------------------------
        Dim strSQL As String
        ' Loads SUB, VALUE1 and VALUE2 for the MAIN passed in intMainKey (not mintMain) and the
        ' current company. SUB 0 is skipped, rows are sorted by SUB, and null values come back as
        ' 0. Unlike the loaders above, dtbMain is cleared only once, before the Try.
        Dim objException As Exception
        FncSubValue1Value2_Get = False

        strSQL = ""
        strSQL = strSQL & " SELECT NVL(SUB    , 0 ) AS SUB "
        strSQL = strSQL & "       ,NVL(VALUE1 , 0 ) AS VALUE1 "
        strSQL = strSQL & "       ,NVL(VALUE2 , 0 ) AS VALUE2 "
        strSQL = strSQL & " FROM SNAME WHERE KAISYA = " & mintKaisya
        strSQL = strSQL & "            AND MAIN = " & intMainKey
        strSQL = strSQL & "            AND SUB  > 0 "
        strSQL = strSQL & " ORDER BY SUB "

        'データセットクリア（Delete)
        dtbMain.Clear()
        Try
            With mcmdMate
                .CommandText = strSQL    ' １）ＳＱＬ作成 
                .Connection = mcnnMate   ' ２）発行済み接続オブジェクトに関連付き
            End With

            drdMate = mcmdMate.ExecuteReader()    '３）レコードセットオブジェクト生成

            ' A table that already has a primary key on SUB gets matching rows overwritten rather
            ' than duplicated.
            dtbMain.Load(drdMate, LoadOption.OverwriteChanges)   ' ４）データセットへ取込み（データー取込中、削除）

            FncSubValue1Value2_Get = True
        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            FncSubValue1Value2_Get = False
        End Try
        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then drdMate.Close()        'DataReaderオブジェクトクローズ

    End Function
    ' SUB値、VALUE1を取得する
    Public Function FncSubValue1_Get(ByRef dtbMain As DataTable, ByVal intMainKey As Integer) As Boolean
        '------------------------------------------------------------------------------------
        '   機能：SNAME(その他名マスタ)      データセットアダプタ設定　
        '------------------------------------------------------------------------------------

        Dim strSQL As String
        ' Same as FncSubValue1Value2_Get without VALUE2: the SUB > 0 rows of MAIN intMainKey, with
        ' nulls as 0, sorted by SUB.
        Dim objException As Exception
        FncSubValue1_Get = False


        strSQL = ""
        strSQL = strSQL & " SELECT NVL(SUB    , 0 ) AS SUB "
        strSQL = strSQL & "       ,NVL(VALUE1 , 0 ) AS VALUE1 "
        strSQL = strSQL & " FROM SNAME WHERE KAISYA = " & mintKaisya
        strSQL = strSQL & "            AND MAIN = " & intMainKey
        strSQL = strSQL & "            AND SUB  > 0 "
        strSQL = strSQL & " ORDER BY SUB "

        'データセットクリア（Delete)
        dtbMain.Clear()
        Try
            With mcmdMate
                .CommandText = strSQL    ' １）ＳＱＬ作成 
                .Connection = mcnnMate   ' ２）発行済み接続オブジェクトに関連付き
            End With

            drdMate = mcmdMate.ExecuteReader()    '３）レコードセットオブジェクト生成

            dtbMain.Load(drdMate, LoadOption.OverwriteChanges)   ' ４）データセットへ取込み（データー取込中、削除）

            FncSubValue1_Get = True
        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            FncSubValue1_Get = False
        End Try
        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then drdMate.Close()        'DataReaderオブジェクトクローズ

    End Function
    ''' <summary>
    ''' Used only in the log text written after a write. fncsql_write_Exec_1 pads it to five digits,
    ''' so 42 prints as 00042; fncCreateTransa prints it unpadded.
    ''' </summary>
    Public mlngTANTO As Long
    ''' <summary>
    ''' Number of mudtSNAME elements that fncCreateTransa walks, indexes 0 to mintMax - 1. It must
    ''' not exceed the array length. With 0 no statement runs, but the empty transaction is still
    ''' committed and logged.
    ''' </summary>
    Public mintMax As Integer
    ''' <summary>
    ''' Indexes 4 to 8 choose which of NM, NM2, VALUE1, VALUE2 and KANA the UPDATE builders write; a
    ''' False entry leaves that column unchanged in the database. The array has 51 entries, 0 to 50,
    ''' and no other index is read here.
    ''' </summary>
    Public mbln有効(50) As Boolean

    'clクリア処理
    Public Sub subその他名_Clear_All()
        ' Shrinks mudtSNAME to one element and resets it, so later single-row methods see zero
        ' keys and empty strings instead of old data. ReDim without Preserve already gives zeroed
        ' numbers and False flags. The explicit string assignments matter because a new string
        ' field is Nothing, and the builders call Trim on mstrPGMID.
        Dim intCount As Integer = 0

        ReDim mudtSNAME(0)

        With mudtSNAME(intCount)
            .mintKAISYA = 0
            .mintMAIN = 0
            .mlngSUB = 0
            .mstrNM = ""
            .mstrNM2 = ""
            .mdecVALUE1 = 0
            .mdecVALUE2 = 0
            .mstrKANA = ""
            .mintSETDATE = 0
            .mintHENDATE = 0
            .mintKOSDATE = 0
            .mintKOSTIME = 0
            .mintTNMTNO = 0
            .mstrPGMID = ""
            .mlngSUB_old = 0

        End With

    End Sub
    '
    '存在チェック
    '
    Public Function fncSname_Check() As Boolean
        ' Looks up the row KAISYA = mintKaisya, MAIN = mintMain, SUB = mlngSub. It returns True
        ' when the row exists and puts its NM into mstrSname_Name, or one space when NM is null.
        ' It returns False when there is no row or the query fails.
        Dim strSQL As String = ""
        fncSname_Check = False

        strSQL = " SELECT "
        strSQL = strSQL & "  NVL(NM, ' ') "
        strSQL = strSQL & " FROM SNAME "
        strSQL = strSQL & " WHERE "
        strSQL = strSQL & "       KAISYA = " & mintKaisya
        strSQL = strSQL & "   AND MAIN   = " & mintMain
        strSQL = strSQL & "   AND SUB    = " & mlngSub
        ' Cleared before the query so that an empty or failed lookup does not leave the previous
        ' name behind.
        mstrSname_Name = ""
        '２）既存チェック
        fncSname_Check = fncSQL_Read_Exec(strSQL)
        If fncSname_Check = True Then
            With drdMate

                If .Read Then
                    mstrSname_Name = .Item(0).ToString
                End If
            End With
        End If

        ' fncSQL_Read_Exec leaves the reader open for the Read above, so it is closed here whether
        ' or not a row was found.
        If drdMate IsNot Nothing Then drdMate.Close()
    End Function
    ''' <summary>
    ''' Same lookup as fncSname_Check but for the SUB 0 row of mintMain. True means that MAIN has a
    ''' SUB 0 row, and its NM goes to mstrSname_Name.
    ''' </summary>
    Public Function fncSNAME_MainCheck() As Boolean
        Dim strSQL As String = ""
        fncSNAME_MainCheck = False

        strSQL = " SELECT "
        strSQL = strSQL & "  NVL(NM, ' ') "
        strSQL = strSQL & " FROM SNAME "
        strSQL = strSQL & " WHERE "
        strSQL = strSQL & "       KAISYA = " & mintKaisya
        strSQL = strSQL & "   AND MAIN   = " & mintMain
        strSQL = strSQL & "   AND SUB    = 0  "
        mstrSname_Name = ""
        '２）既存チェック
        fncSNAME_MainCheck = fncSQL_Read_Exec(strSQL)
        If fncSNAME_MainCheck = True Then
            With drdMate

                If .Read Then
                    mstrSname_Name = .Item(0).ToString
                End If
            End With
        End If

        If drdMate IsNot Nothing Then drdMate.Close()
    End Function

    ''' <summary>
    ''' Returns True when mintMain has at least one row with SUB above 0 for the company, and False
    ''' when it has none or the query fails. Only HasRows is tested and no column is read, so
    ''' mstrSname_Name is left untouched.
    ''' </summary>
    Public Function fncSNAME_SubCheck() As Boolean
        Dim strSQL As String = ""
        fncSNAME_SubCheck = False

        strSQL = " SELECT "
        strSQL = strSQL & "  NVL(NM, ' ') "
        strSQL = strSQL & " FROM SNAME "
        strSQL = strSQL & " WHERE "
        strSQL = strSQL & "       KAISYA = " & mintKaisya
        strSQL = strSQL & "   AND MAIN   = " & mintMain
        strSQL = strSQL & "   AND SUB    > 0  "

        '２）既存チェック
        fncSNAME_SubCheck = fncSQL_Read_Exec(strSQL)

        If drdMate IsNot Nothing Then drdMate.Close()
    End Function
    'SNAME SELECT
    Public Function fncSNAME_Select() As String
        ' Builds and returns, without running it, a SELECT for every row of mudtSNAME(0)'s company
        ' and MAIN except the one whose SUB equals mudtSNAME(0).mlngSUB, sorted by SUB then NM.
        ' Null text comes back as one space and null values as 0.
        Dim strSQL As String = ""
        fncSNAME_Select = False

        strSQL = " SELECT "
        strSQL = strSQL & "  NVL(SUB        , 0  ) AS SUB"
        strSQL = strSQL & " ,NVL(NM         ,' ' ) AS NM"
        strSQL = strSQL & " ,NVL(NM2        ,' ' ) AS NM2"
        strSQL = strSQL & " ,NVL(VALUE1     , 0  ) AS VALUE1"
        strSQL = strSQL & " ,NVL(VALUE2     , 0  ) AS VALUE2"
        strSQL = strSQL & " FROM SNAME "
        strSQL = strSQL & " WHERE "
        strSQL = strSQL & "       KAISYA  = " & mudtSNAME(0).mintKAISYA
        strSQL = strSQL & "    AND MAIN   = " & mudtSNAME(0).mintMAIN
        strSQL = strSQL & "    AND SUB    <> " & mudtSNAME(0).mlngSUB
        strSQL = strSQL & "  ORDER BY 1, 2 "

        Return strSQL
    End Function


    'SNAME GET
    Public Function fncその他名_get() As Boolean
        ' Reads NM, NM2, VALUE1, VALUE2 and KANA of the single row keyed by mudtSNAME(0)'s KAISYA,
        ' MAIN and SUB into that same element. It returns True only when the row is found. When
        ' there is no row or the query fails, the element keeps its earlier values.
        Dim strSQL As String = ""

        fncその他名_get = False

        strSQL = " SELECT "
        strSQL = strSQL & "  NVL(NM         ,' ' ) "
        strSQL = strSQL & " ,NVL(NM2        ,' ' ) "
        strSQL = strSQL & " ,NVL(VALUE1     ,0   ) "
        strSQL = strSQL & " ,NVL(VALUE2     ,0   ) "
        strSQL = strSQL & " ,NVL(KANA       ,' ' ) "
        strSQL = strSQL & " FROM SNAME "
        strSQL = strSQL & " WHERE "
        strSQL = strSQL & "       KAISYA  = " & mudtSNAME(0).mintKAISYA
        strSQL = strSQL & "    AND MAIN   = " & mudtSNAME(0).mintMAIN
        strSQL = strSQL & "    AND SUB    = " & mudtSNAME(0).mlngSUB


        fncその他名_get = fncSQL_Read_Exec(strSQL)
        If fncその他名_get = True Then
            With drdMate

                If .Read Then

                    ' NVL in the SELECT keeps every column non-null, and these direct assignments
                    ' rely on that: a DBNull cannot be converted to a String or Decimal field.
                    mudtSNAME(0).mstrNM = .Item(0)
                    mudtSNAME(0).mstrNM2 = .Item(1)
                    mudtSNAME(0).mdecVALUE1 = .Item(2)
                    mudtSNAME(0).mdecVALUE2 = .Item(3)
                    mudtSNAME(0).mstrKANA = .Item(4)

                    fncその他名_get = True
                Else
                    fncその他名_get = False
                End If
            End With
        End If

        If drdMate IsNot Nothing Then drdMate.Close()

    End Function

    'SNAME GET
    Public Function fncその他名複数_get() As Boolean
        ' Fills mudtSNAME with every row of the company whose MAIN is in mintFromMain..mintToMain
        ' and whose SUB is in mlngFromSub..mlngToSub, both ends inclusive. There is one element
        ' per row, ordered by MAIN then SUB. It returns True when at least one row was read; with
        ' no rows, or on error, the array is left as it was.
        Dim strSQL As String = ""
        fncその他名複数_get = False

        Dim lngCount As Integer = 0

        strSQL = " SELECT "
        strSQL = strSQL & "  NVL(MAIN       ,0   ) "
        strSQL = strSQL & " ,NVL(SUB        ,0   ) "
        strSQL = strSQL & " ,NVL(NM         ,' ' ) "
        strSQL = strSQL & " ,NVL(NM2        ,' ' ) "
        strSQL = strSQL & " ,NVL(VALUE1     ,0   ) "
        strSQL = strSQL & " ,NVL(VALUE2     ,0   ) "
        strSQL = strSQL & " ,NVL(KANA       ,' ' ) "
        strSQL = strSQL & " FROM SNAME "
        strSQL = strSQL & " WHERE "
        strSQL = strSQL & "       KAISYA  = " & mintKaisya
        strSQL = strSQL & "   AND MAIN    BETWEEN " & mintFromMain
        strSQL = strSQL & " AND " & mintToMain
        strSQL = strSQL & "   AND SUB     BETWEEN  " & mlngFromSub
        strSQL = strSQL & " AND " & mlngToSub
        strSQL = strSQL & " ORDER BY 1 , 2 "

        fncその他名複数_get = fncSQL_Read_Exec(strSQL)
        If fncその他名複数_get = True Then
            With drdMate

                While .Read

                    ' ReDim Preserve sizes the array to exactly the rows read so far. The first
                    ' row truncates any larger earlier array to one element, and 3 rows end with
                    ' indexes 0 to 2. Fields the SELECT does not return, such as KAISYA, the audit
                    ' fields and the flags, keep what element 0 held before, and new elements get
                    ' defaults.
                    ReDim Preserve mudtSNAME(lngCount)
                    mudtSNAME(lngCount).mintMAIN = .Item(0)
                    mudtSNAME(lngCount).mlngSUB = .Item(1)
                    mudtSNAME(lngCount).mstrNM = .Item(2)

                    mudtSNAME(lngCount).mstrNM2 = .Item(3)
                    mudtSNAME(lngCount).mdecVALUE1 = .Item(4)
                    mudtSNAME(lngCount).mdecVALUE2 = .Item(5)
                    mudtSNAME(lngCount).mstrKANA = .Item(6)
                    lngCount = lngCount + 1

                    fncその他名複数_get = True

                End While

            End With

        End If

        If drdMate IsNot Nothing Then drdMate.Close()

    End Function

    ''' <summary>
    ''' Runs a SELECT on the shared command and leaves the reader in drdMate open, before its first
    ''' row, for the calling method to read and close. It returns True only when there is at least
    ''' one row, so an empty result and a failed query both give False, and only the log tells them
    ''' apart.
    ''' </summary>
    Private Function fncSQL_Read_Exec(ByVal strSQL As String) As Boolean
        '************************************************************************************
        '説明：   連続？発行時コミット、ロールバック対応
        '         ref：RSCL　clsCSCD010 FncSQL_WRITE_EXC
        '         ADO.NETではonをかけないとエラー
        '         ex) dim test as orace.
        '
        '           ◎option strict を on にした場合はオブジェクト変数の暗黙的な
        '             キャストを許さない。
        '             キャストの変換がすることで避けられる
        '          (test as oracle.xxx)
        '************************************************************************************

        Dim objException As Exception   '①

        '１）ＳＱＬ作成

        Try

            With mcmdMate
                .CommandText = strSQL      
                '２）発行済み接続オブジェクトに関連付き
                .Connection = mcnnMate
            End With
            drdMate = mcmdMate.ExecuteReader    '３）レコードセットオブジェクト生成

            ' HasRows checks for rows without consuming one, so the caller's first Read still
            ' returns the first row.
            If drdMate.HasRows Then

                fncSQL_Read_Exec = True

            Else
                '２）を実行した結果が０件だった場合
                fncSQL_Read_Exec = False

            End If


        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            ' On error drdMate is not replaced and may still refer to the reader of an earlier
            ' call, which is why callers test for Nothing before closing it.
            fncSQL_Read_Exec = False

        End Try

    End Function

   
    '（２）データセット取得処理(SELECT)

    'データセット取得処理(SELECT)
    Public Function fncSQL_DataTable_EXEC(ByVal strSQL As String) As Boolean

        ' Runs a SELECT built by the caller into the class field mDBTable rather than into a
        ' parameter. It returns True on success, or False after logging an error. The reader here
        ' is a local variable, so drdMate is not touched.
        Dim objException As Exception   '①

        Dim objDtrReader As OracleDataReader            '②

        Dim intRecordsAffected As Integer

        intRecordsAffected = 0                        '①strSQL発行は失敗と考える

        Try

            With mcmdMate
                .CommandText = strSQL       '１）ＳＱＬ作成
                .Connection = mcnnMate      '２）発行済み接続オブジェクトに関連付き
            End With
            objDtrReader = mcmdMate.ExecuteReader    '３）レコードセットオブジェクト生成
            ' Cleared only after ExecuteReader has succeeded, so a failing query leaves mDBTable's
            ' previous contents in place.
            mDBTable.Clear()


            'SQL成功
            mDBTable.Load(objDtrReader, LoadOption.OverwriteChanges)     ' ４）データセットへ取込み

            fncSQL_DataTable_EXEC = True

        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            fncSQL_DataTable_EXEC = False

        End Try

    End Function

    'データセット取得処理(SELECT)
    Public Function fncSQL_DataTable_Index_Get(ByRef DBTable As DataTable) As Boolean
        '------------------------------------------------------------------------------------
        '   機能：その他名マスタ参照レコード抽   　
        '------------------------------------------------------------------------------------

        Dim strSQL As String                                '①
        ' Loads every SNAME row of the company, for all MAIN values, ordered by MAIN then SUB.
        ' Rows with SUB above 0 show their stored values, with nulls replaced. SUB 0 rows are
        ' blanked, as the DECODE below shows.
        Dim objException As Exception   '②

        fncSQL_DataTable_Index_Get = False

        strSQL = ""
        strSQL = " SELECT "
        strSQL = strSQL & " NVL(MAIN, 0)   AS MAIN,   "
        strSQL = strSQL & " NVL(SUB, 0)    AS SUB,    "
        ' DECODE picks the blank value when SUB is 0. A stored row with MAIN 3, SUB 0 and NM 'X'
        ' therefore comes back with NM ' ' and VALUE1 0, while the same row with SUB 1 comes back
        ' with NM 'X'.
        strSQL = strSQL & " DECODE(SUB,0,' ',NVL(NM     , ' '))   AS NM    , "
        strSQL = strSQL & " DECODE(SUB,0,' ',NVL(NM2    , ' '))   AS NM2   , "
        strSQL = strSQL & " DECODE(SUB,0,0  ,NVL(VALUE1 , 0  ))   AS VALUE1, "
        strSQL = strSQL & " DECODE(SUB,0,0  ,NVL(VALUE2 , 0  ))   AS VALUE2  "


        strSQL = strSQL & "  FROM SNAME "
        strSQL = strSQL & " WHERE KAISYA =  " & mintKaisya
        strSQL = strSQL & " ORDER BY 1,2 "

        'データセットクリア（Delete)
        DBTable.Clear()


        Try
            With mcmdMate
                .CommandText = strSQL    ' １）ＳＱＬ作成 
                .Connection = mcnnMate   ' ２）発行済み接続オブジェクトに関連付き
            End With

            drdMate = mcmdMate.ExecuteReader()    '３）レコードセットオブジェクト生成

            DBTable.Clear()
            DBTable.Load(drdMate, LoadOption.OverwriteChanges)     ' ４）データセットへ取込み（データー取込中、削除）

            fncSQL_DataTable_Index_Get = True

        Catch objException
            'ログ出力()

            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)


            fncSQL_DataTable_Index_Get = False

        End Try
        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then drdMate.Close()        'DataReaderオブジェクトクローズ

    End Function
    '
    'データセット取得処理(SELECT)
    'データグリッドの行数分得る
    Public Function fncSQL_DataTable_DataGridIndex_Get(ByRef DBTable As DataTable) As Boolean

        ' Loads one row per MAIN, made from the company's SUB 0 rows: MAIN, NM, and MAINNM as
        ' 'MAIN:NM', sorted by MAIN.
        Dim strSQL As String = ""
        Dim objException As Exception
        fncSQL_DataTable_DataGridIndex_Get = False

        ' This writes the instance field, not a local, so after this call the check methods that
        ' read mlngSub also see 0.
        mlngSub = 0


        strSQL = " SELECT NVL(MAIN, 0) AS MAIN"
        strSQL = strSQL & "      ,NVL(NM, ' ') AS NM "
        ' MAINNM has no NVL. Oracle's || treats a null as empty text, so MAIN 4 with a null NM
        ' gives '4:' while the NM column gives one space.
        strSQL = strSQL & "      ,MAIN || ':' || NM  AS MAINNM "
        strSQL = strSQL & " FROM SNAME WHERE KAISYA = " & mintKaisya
        strSQL = strSQL & "            AND   SUB    = " & mlngSub
        strSQL = strSQL & " ORDER BY 1 "

        'データセットクリア（Delete)
        DBTable.Clear()
        Try
            With mcmdMate
                .CommandText = strSQL    ' １）ＳＱＬ作成 
                .Connection = mcnnMate   ' ２）発行済み接続オブジェクトに関連付き
            End With

            drdMate = mcmdMate.ExecuteReader()    '３）レコードセットオブジェクト生成

            DBTable.Clear()
            DBTable.Load(drdMate, LoadOption.OverwriteChanges)     ' ４）データセットへ取込み（データー取込中、削除）

            fncSQL_DataTable_DataGridIndex_Get = True                          
        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            fncSQL_DataTable_DataGridIndex_Get = False
        End Try
        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then drdMate.Close()        'DataReaderオブジェクトクローズ

    End Function

    'SQL文字列リテラル用に単一引用符をエスケープする
    Private Function fncSQL_Quote(ByVal strValue As String) As String
        ' Doubles every single quote so that a value can sit between quotes in the SQL text: it's
        ' becomes it''s, which Oracle reads back as it's. Every text column the builders write
        ' goes through this, while numbers are concatenated as they are.
        Return Replace(strValue, "'", "''")
    End Function

    '***********************************************************************************
    '（３）ＩＮＳＥＲＴ／ＵＰＤＡＴＥ／ＤＥＬＥＴＥ処理
    'その他名新規コマンドオブジェクト設定処理
    Public Function fncその他名_新規() As Boolean
        ' Inserts one SNAME row built from mudtSNAME(0) and commits it in its own transaction
        ' through fncsql_write_Exec_1, which also writes the audit log. SETDATE and KOSDATE take
        ' mobjcommDB.mintSYSDATE and KOSTIME takes mintSYSDATE_Time, both read after pfcGetSysdate
        ' is called; HENDATE starts at 0. It returns False when the statement fails.
        Dim strSQL As String = ""
        Dim lngCount As Integer = 0
        mobjcommDB.pfcGetSysdate()

        lngCount = 0

        strSQL = ""
        strSQL = strSQL & " INSERT  INTO  SNAME  ( "
        strSQL = strSQL & "   KAISYA    "                 '会社コード
        strSQL = strSQL & "  ,MAIN      "        'メインキー
        strSQL = strSQL & "  ,SUB       "         'サブキー
        strSQL = strSQL & "  ,NM        "                      '名称
        strSQL = strSQL & "  ,NM2       "       '名称２
        strSQL = strSQL & "  ,VALUE1    "     '値１
        strSQL = strSQL & "  ,VALUE2    "            '値２
        strSQL = strSQL & "  ,KANA      "         'カナ
        strSQL = strSQL & "  ,SETDATE "                  '設定年月日
        strSQL = strSQL & "  ,HENDATE "                  '変更年月日
        strSQL = strSQL & "  ,KOSDATE "              '更新年月日
        strSQL = strSQL & "  ,KOSTIME "              '更新時刻
        strSQL = strSQL & "  ,TNMTNO  "               '担当者
        strSQL = strSQL & "  ,PGMID "                'プログラムＩＤ
        strSQL = strSQL & "  )  VALUES  ( "

        strSQL = strSQL & "    " & mudtSNAME(lngCount).mintKAISYA             '会社コード
        strSQL = strSQL & "  , " & mudtSNAME(lngCount).mintMAIN             'メインキー
        strSQL = strSQL & "  , " & mudtSNAME(lngCount).mlngSUB             'サブキー
        strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSNAME(lngCount).mstrNM) & "'"             '名称
        strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSNAME(lngCount).mstrNM2) & "'"             '名称2
        strSQL = strSQL & "  , " & mudtSNAME(lngCount).mdecVALUE1             '値１
        strSQL = strSQL & "  , " & mudtSNAME(lngCount).mdecVALUE2             '値２
        strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSNAME(lngCount).mstrKANA) & "'"             'カナ

        strSQL = strSQL & "  , " & mobjcommDB.mintSYSDATE            '設定年月日
        strSQL = strSQL & "  ,0 "                                                 '変更年月日
        strSQL = strSQL & "  , " & mobjcommDB.mintSYSDATE            '更新年月日
        strSQL = strSQL & "  , " & mobjcommDB.mintSYSDATE_Time             '更新（変更）時刻
        strSQL = strSQL & "  , " & mudtSNAME(lngCount).mintTNMTNO             '担当者
        ' mstrPGMID is trimmed, so it must not be Nothing or a NullReferenceException reaches the
        ' caller. subその他名_Clear_All sets it to an empty string.
        strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSNAME(lngCount).mstrPGMID.Trim) & "'" 'プログラムＩＤ
        strSQL = strSQL & "  ) "

        fncその他名_新規 = fncsql_write_Exec_1(新規, strSQL)

    End Function

    ''' <summary>
    ''' Updates the row keyed by mudtSNAME(0)'s KAISYA, MAIN and SUB and commits it in its own
    ''' transaction. HENDATE, KOSDATE, KOSTIME, TNMTNO and PGMID are always written; NM, NM2,
    ''' VALUE1, VALUE2 and KANA are written only where mbln有効(4) to (8) is True. The affected-row
    ''' count is not checked, so it returns True even when no row matches.
    ''' </summary>
    Public Function fncその他名_変更() As Boolean
        Dim strSQL As String = ""
        Dim lngCount As Integer = 0
        mobjcommDB.pfcGetSysdate()

        lngCount = 0


        strSQL = ""
        strSQL = strSQL & " UPDATE  SNAME  SET "
        ' HENDATE is always the first assignment, so every later column, whether optional or not,
        ' can begin with a comma.
        strSQL = strSQL & "  HENDATE = " & mobjcommDB.mintSYSDATE

        strSQL = strSQL & " ,KOSDATE = " & mobjcommDB.mintSYSDATE
        strSQL = strSQL & " ,KOSTIME = " & mobjcommDB.mintSYSDATE_Time
        If mbln有効(4) = True Then
            strSQL = strSQL & " ,NM     = '" & fncSQL_Quote(mudtSNAME(lngCount).mstrNM) & "'"
        End If
        If mbln有効(5) = True Then
            strSQL = strSQL & " ,NM2    = '" & fncSQL_Quote(mudtSNAME(lngCount).mstrNM2) & "'"
        End If
        If mbln有効(6) = True Then
            strSQL = strSQL & " ,VALUE1 = " & mudtSNAME(lngCount).mdecVALUE1
        End If
        If mbln有効(7) = True Then
            strSQL = strSQL & " ,VALUE2 = " & mudtSNAME(lngCount).mdecVALUE2
        End If
        If mbln有効(8) = True Then
            strSQL = strSQL & " ,KANA   = '" & fncSQL_Quote(mudtSNAME(lngCount).mstrKANA) & "'"
        End If

        strSQL = strSQL & " ,TNMTNO = " & mudtSNAME(lngCount).mintTNMTNO 
        strSQL = strSQL & " ,PGMID  = '" & fncSQL_Quote(mudtSNAME(lngCount).mstrPGMID.Trim) & "'" 

        strSQL = strSQL & "  WHERE "
        strSQL = strSQL & "        KAISYA = " & mudtSNAME(lngCount).mintKAISYA
        strSQL = strSQL & "    AND MAIN   = " & mudtSNAME(lngCount).mintMAIN
        strSQL = strSQL & "    AND SUB    = " & mudtSNAME(lngCount).mlngSUB

        fncその他名_変更 = fncsql_write_Exec_1(変更, strSQL)

    End Function
    'SNAME DELETE
    Public Function fncその他名_削除() As Boolean
        ' Deletes the single row keyed by mudtSNAME(0)'s KAISYA, MAIN and SUB, with the commit and
        ' log done by fncsql_write_Exec_1. A key with no row still returns True, because the row
        ' count is not checked.
        Dim strSQL As String = ""
        Dim lngCount As Integer = 0

        strSQL = ""
        strSQL = strSQL & "DELETE FROM SNAME "
        strSQL = strSQL & "  WHERE "
        strSQL = strSQL & "        KAISYA = " & mudtSNAME(lngCount).mintKAISYA             '会社コード
        strSQL = strSQL & "    AND MAIN   = " & mudtSNAME(lngCount).mintMAIN             'メインキー
        strSQL = strSQL & "    AND SUB    = " & mudtSNAME(lngCount).mlngSUB             'サブキー

        fncその他名_削除 = fncsql_write_Exec_1(削除, strSQL)

    End Function

    ''' <summary>
    ''' Runs one INSERT, UPDATE or DELETE in a new transaction on mcnnMate, commits it, and writes
    ''' an audit line chosen by 処理. MAIN is padded to 3 digits, SUB to 10 and mlngTANTO to 5, so
    ''' MAIN 7 and SUB 12 print as 007 and 0000000012. On an error before the commit it rolls back,
    ''' logs the SQL and returns False.
    ''' </summary>
    Private Function fncsql_write_Exec_1(ByVal 処理 As Integer, ByVal strSQL As String) As Boolean
        '************************************************************************************
        '説明：   連続？発行時コミット、ロールバック対応
        '
        '         ADO.NETではonをかけないとエラー
        '         ex) dim test as orace.
        '           ◎option strict を on にした場合はオブジェクト変数の暗黙的な
        '             キャストを許さない。
        '             キャストの変換がすることで避けられる
        '          (test as oracle.xxx)
        '************************************************************************************

        Dim intRecordsAffect As Integer

        Dim objException As Exception
        ' BeginTransaction is outside the Try, so a connection that cannot begin a transaction,
        ' for example a closed one, throws to the caller instead of returning False.
        mtrnOracle = mcnnMate.BeginTransaction
        Try
            '１）BEGIN処理
            '３）コマンドオブジェクト生成

            '条件:同一インスタンス内で２）の処理中は３）は実行不可
            '     Transaction 
            With mcmdMate
                .CommandType = CommandType.Text
                .CommandText = strSQL
                .Connection = mcnnMate

            End With
            ' Attaching the new transaction to the shared command puts the statement inside the
            ' work that the Commit or Rollback below ends. The command keeps this transaction
            ' after the method returns.
            mcmdMate.Transaction = mtrnOracle

            '４）SQL実施            

            intRecordsAffect = mcmdMate.ExecuteNonQuery 

            '５）コミット処理

            mtrnOracle.Commit()

            '処理の実績、警告を示す
            Select Case 処理
                ' The log line names mudtSNAME(0)'s keys. These match the statement because the
                ' three single-row write methods build it from index 0.
                Case 新規
                    mobjcommDB.psbログ出力("clsSNAME," & _
                                         "メインキー:" & Format(mudtSNAME(0).mintMAIN, "000") & _
                                         "   サブキー:" & Format(mudtSNAME(0).mlngSUB, "0000000000") & _
                                         " をその他名マスターに新規登録しました。 " & _
                                         "担当者:" & Format(mlngTANTO, "00000"))
                Case 変更
                    mobjcommDB.psbログ出力("clsSNAME," & _
                                         "メインキー:" & Format(mudtSNAME(0).mintMAIN, "000") & _
                                         "   サブキー:" & Format(mudtSNAME(0).mlngSUB, "0000000000") & _
                                         " をその他名マスターに変更登録しました。 " & _
                                         "担当者:" & Format(mlngTANTO, "00000"))
                Case 削除
                    mobjcommDB.psbログ出力("clsSNAME," & _
                                         "メインキー:" & Format(mudtSNAME(0).mintMAIN, "000") & _
                                         "   サブキー:" & Format(mudtSNAME(0).mlngSUB, "0000000000") & _
                                         " をその他名マスターから削除しました。  " & _
                                         " 担当者:" & Format(mlngTANTO, "00000"))
            End Select

            fncsql_write_Exec_1 = True                '正常に終了

        Catch objException
            'ログ出力()
            'ロールバック
            mtrnOracle.Rollback()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            fncsql_write_Exec_1 = False              '異常発生

        End Try

    End Function
    'SNAMEコマンドオブジェクト設定処理
    Public Function fncSNAME_新規(ByVal intIndex As Integer) As String

        ' Returns, without running it, an INSERT for element intIndex of mudtSNAME. KAISYA and
        ' MAIN come from mintKaisya and mintMain, not from the element. SETDATE, KOSDATE, KOSTIME,
        ' TNMTNO and PGMID always come from element 0, so they are filled once on index 0 for the
        ' whole batch; HENDATE is 0.
        Dim strSQL As String = ""
        Dim lngCount As Integer = intIndex

        strSQL = ""
        strSQL = strSQL & " INSERT  INTO  SNAME  ( "
        strSQL = strSQL & "   KAISYA    "                 '会社コード
        strSQL = strSQL & "  ,MAIN      "        'メインキー
        strSQL = strSQL & "  ,SUB       "         'サブキー
        strSQL = strSQL & "  ,NM        "                      '名称
        strSQL = strSQL & "  ,NM2       "       '名称２
        strSQL = strSQL & "  ,VALUE1    "     '値１
        strSQL = strSQL & "  ,VALUE2    "            '値２
        strSQL = strSQL & "  ,KANA      "         'カナ
        strSQL = strSQL & "  ,SETDATE "                  '設定年月日
        strSQL = strSQL & "  ,HENDATE "                  '変更年月日
        strSQL = strSQL & "  ,KOSDATE "              '更新年月日
        strSQL = strSQL & "  ,KOSTIME "              '更新時刻
        strSQL = strSQL & "  ,TNMTNO  "               '担当者
        strSQL = strSQL & "  ,PGMID "                'プログラムＩＤ
        strSQL = strSQL & "  )  VALUES  ( "

        strSQL = strSQL & "    " & mintKaisya           '会社コード
        strSQL = strSQL & "  , " & mintMain            'メインキー
        strSQL = strSQL & "  , " & mudtSNAME(lngCount).mlngSUB             'サブキー
        strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSNAME(lngCount).mstrNM) & "'"             '名称
        strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSNAME(lngCount).mstrNM2) & "'"             '名称2
        strSQL = strSQL & "  , " & mudtSNAME(lngCount).mdecVALUE1             '値１
        strSQL = strSQL & "  , " & mudtSNAME(lngCount).mdecVALUE2             '値２
        strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSNAME(lngCount).mstrKANA) & "'"             'カナ

        strSQL = strSQL & "  , " & mudtSNAME(0).mintSETDATE           '設定年月日
        strSQL = strSQL & "  ,0 "                                                 '変更年月日
        strSQL = strSQL & "  , " & mudtSNAME(0).mintKOSDATE          '更新年月日
        strSQL = strSQL & "  , " & mudtSNAME(0).mintKOSTIME              '更新（変更）時刻
        strSQL = strSQL & "  , " & mudtSNAME(0).mintTNMTNO              '担当者
        strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSNAME(0).mstrPGMID.Trim) & "'" 'プログラムＩＤ
        strSQL = strSQL & "  ) "
        fncSNAME_新規 = strSQL
    End Function


    'SNAMEコマンドオブジェクト設定処理
    Public Function fncSNAME_変更(ByVal intIndex As Integer) As String

        ' Returns an UPDATE for element intIndex that can also change the key: SUB is set to the
        ' element's mlngSUB while the WHERE finds the row by mlngSUB_old. With old SUB 3 and new
        ' SUB 5, the row stored under 3 becomes 5; when both are equal, the key stays. The audit
        ' columns come from element 0, and the optional columns follow mbln有効(4) to (8).
        Dim strSQL As String = ""
        Dim lngCount As Integer = intIndex

        strSQL = ""
        strSQL = strSQL & " UPDATE  SNAME  SET "
        ' HENDATE leads so that every later SET item, including the optional ones, can start with
        ' a comma.
        strSQL = strSQL & "  HENDATE = " & mudtSNAME(0).mintHENDATE
        strSQL = strSQL & " ,KOSDATE = " & mudtSNAME(0).mintKOSDATE
        strSQL = strSQL & " ,KOSTIME = " & mudtSNAME(0).mintKOSTIME
        strSQL = strSQL & " ,SUB = " & mudtSNAME(lngCount).mlngSUB

        If mbln有効(4) = True Then
            strSQL = strSQL & " ,NM     = '" & fncSQL_Quote(mudtSNAME(lngCount).mstrNM) & "'"
        End If
        If mbln有効(5) = True Then
            strSQL = strSQL & " ,NM2    = '" & fncSQL_Quote(mudtSNAME(lngCount).mstrNM2) & "'"
        End If
        If mbln有効(6) = True Then
            strSQL = strSQL & " ,VALUE1 = " & mudtSNAME(lngCount).mdecVALUE1
        End If
        If mbln有効(7) = True Then
            strSQL = strSQL & " ,VALUE2 = " & mudtSNAME(lngCount).mdecVALUE2
        End If
        If mbln有効(8) = True Then
            strSQL = strSQL & " ,KANA   = '" & fncSQL_Quote(mudtSNAME(lngCount).mstrKANA) & "'"
        End If

        strSQL = strSQL & " ,TNMTNO = " & mudtSNAME(0).mintTNMTNO 
        strSQL = strSQL & " ,PGMID  = '" & fncSQL_Quote(mudtSNAME(0).mstrPGMID.Trim) & "'" 

        strSQL = strSQL & "  WHERE "
        strSQL = strSQL & "        KAISYA = " & mintKaisya
        strSQL = strSQL & "    AND MAIN   = " & mintMain
        strSQL = strSQL & "    AND SUB    = " & mudtSNAME(lngCount).mlngSUB_old
        fncSNAME_変更 = strSQL
    End Function


    'SNAME DELETE
    Public Function fncSNAME_削除(ByVal intIndex As Integer) As String
        ' Returns a DELETE for mintKaisya, mintMain and element intIndex's current mlngSUB;
        ' mlngSUB_old is not read here.
        Dim strSQL As String = ""
        Dim lngCount As Integer = intIndex

        strSQL = ""
        strSQL = strSQL & "DELETE FROM SNAME "
        strSQL = strSQL & "  WHERE "
        strSQL = strSQL & "        KAISYA = " & mintKaisya 
        strSQL = strSQL & "    AND MAIN   = " & mintMain 
        strSQL = strSQL & "    AND SUB   = " & mudtSNAME(lngCount).mlngSUB
        fncSNAME_削除 = strSQL
    End Function

    Public Function fncALL_削除() As String
        ' Returns a DELETE for every SUB of mintMain in the company, the SUB 0 row included.
        ' FncSName_Delete_Main runs the same statement.
        Dim strSQL As String = ""

        strSQL = ""
        strSQL = strSQL & "DELETE FROM SNAME "
        strSQL = strSQL & "  WHERE "
        strSQL = strSQL & "        KAISYA = " & mintKaisya           
        strSQL = strSQL & "    AND MAIN   = " & mintMain            

        fncALL_削除 = strSQL
    End Function
    'その他名送信 END

    'データセットのセット

    Public Sub subDataSet()
        ' Array assignment copies the reference, not the elements. Afterwards mudtSSNAME and
        ' mudtSNAME are the same array, so a field written through either name is seen through the
        ' other, until one of them is reassigned by a ReDim.
        mudtSSNAME = mudtSNAME
    End Sub



    '処理
    Public Function fncCreateTransa(ByVal 処理 As Integer, ByVal strSQL As String) As Boolean
        '************************************************************************************
        '説明：   連続？発行時コミット、ロールバック対応
        '
        '         ADO.NETではonをかけないとエラー
        '         ex) dim test as orace.
        '           ◎option strict を on にした場合はオブジェクト変数の暗黙的な
        '             キャストを許さない。
        '             キャストの変換がすることで避けられる
        '          (test as oracle.xxx)
        '************************************************************************************

        Dim objException As Exception

        ' Runs a whole batch in one transaction. For each index 0 to mintMax - 1 it builds the
        ' SNAME statement for that element and the matching SSNAME statement, then runs both on
        ' the shared command. Any exception rolls back every statement of the batch and returns
        ' False; otherwise everything is committed together and one log line is written. The
        ' incoming strSQL value is overwritten before use.
        Dim int_SNAME As Integer             'その他名マスタ
        Dim int_SSNAME As Integer

        Dim int_COUNT As Integer

        ' Begun outside the Try, so a connection that cannot start a transaction throws to the
        ' caller rather than returning False.
        mtrnOracle = mcnnMate.BeginTransaction
        ' subDataSet runs first so that the SSNAME builders, which index mudtSSNAME, see the same
        ' elements this loop walks.
        Try
            'DatasetをCOPY
            subDataSet()

            '１）BEGIN処理
            '３）コマンドオブジェクト生成

            '条件:同一インスタンス内で２）の処理中は３）は実行不可
            '     Transaction 

            For int_COUNT = 0 To mintMax - 1

                strSQL = ""               'SQL文に初期化

                Select Case 処理
                    '--- 新規
                    Case 新規
                        'スキップ対応

                        If mudtSNAME(int_COUNT).mblnSkipFlag = True Then
                            ' Skipped elements produce no statement in 新規 and 変更 modes. 削除 mode
                            ' does not test the flag and processes every element.
                            Continue For
                        End If

                        'その他名（新規／更新／削除）
                        strSQL = ""               'SQL文に初期化
                        ' In 新規 mode each element becomes an SNAME insert plus an SSNAME
                        ' statement. fncSSNAME_SQLCreate looks SSNAME up first, so a SUB already
                        ' stored there gets DELFLAG 0 instead of a second insert.
                        strSQL = Me.fncSNAME_新規(int_COUNT)     'SQL文生成->strSQL
                        fncSQL_Write_Exec(strSQL, int_SNAME)
                        strSQL = ""               'SQL文に初期化
                        strSQL = Me.fncSSNAME_SQLCreate(int_COUNT)     'SQL文生成->strSQL
                        fncSQL_SendWrite_Exec(strSQL, int_SSNAME)


                        '--- 変更 (新規／削除／変更　明細単位)
                    Case 変更

                        'スキップ対応
                        If mudtSNAME(int_COUNT).mblnSkipFlag = True Then
                            Continue For
                        End If

                        'その他名（新規／更新／削除）
                        strSQL = ""               'SQL文に初期化
                        ' In 変更 mode each element's flags decide the work, and the delete flag
                        ' wins over the update flag. mblnDelFlag deletes the SNAME row and marks
                        ' SSNAME deleted. mblnUpdFlag rewrites the row, possibly under a new SUB.
                        ' An element with neither flag is inserted as new, and mblnNewFlag is
                        ' never read.
                        If mudtSNAME(int_COUNT).mblnDelFlag = True Then
                            strSQL = ""               'SQL文に初期化
                            strSQL = Me.fncSNAME_削除(int_COUNT)   'SQL文生成->strSQL
                            fncSQL_Write_Exec(strSQL, int_SNAME)
                            strSQL = ""               'SQL文に初期化
                            strSQL = Me.fncSSNAME_削除(int_COUNT)   'SQL文生成->strSQL
                            fncSQL_SendWrite_Exec(strSQL, int_SSNAME)

                        ElseIf mudtSNAME(int_COUNT).mblnUpdFlag = True Then
                            strSQL = ""               'SQL文に初期化
                            strSQL = Me.fncSNAME_変更(int_COUNT)   'SQL文生成->strSQL
                            fncSQL_Write_Exec(strSQL, int_SNAME)

                            strSQL = ""               'SQL文に初期化
                            ' The order matters. fncSSNAME_削除 swaps in mlngSUB_old to find the old
                            ' SSNAME row and puts mlngSUB back before returning, so
                            ' fncSSNAME_SQLCreate then works on the new SUB. With old SUB 3 and
                            ' new SUB 5, SSNAME row 3 gets DELFLAG 1 and row 5 is inserted or set
                            ' to DELFLAG 0.
                            strSQL = Me.fncSSNAME_削除(int_COUNT)   'SQL文生成->strSQL
                            fncSQL_SendWrite_Exec(strSQL, int_SSNAME)

                            strSQL = ""               'SQL文に初期化
                            strSQL = Me.fncSSNAME_SQLCreate(int_COUNT)     'SQL文生成->strSQL
                            fncSQL_SendWrite_Exec(strSQL, int_SSNAME)
                        Else
                            strSQL = ""               'SQL文に初期化
                            strSQL = Me.fncSNAME_新規(int_COUNT)     'SQL文生成->strSQL
                            fncSQL_Write_Exec(strSQL, int_SNAME)

                            strSQL = ""               'SQL文に初期化
                            strSQL = Me.fncSSNAME_SQLCreate(int_COUNT)     'SQL文生成->strSQL
                            fncSQL_SendWrite_Exec(strSQL, int_SSNAME)
                        End If



                        '--- 削除
                    Case 削除

                        'その他名（新規／更新／削除）
                        strSQL = ""               'SQL文に初期化
                        ' 削除 mode deletes each element's SNAME row by its current mlngSUB and
                        ' records the deletion in SSNAME through fncSSNAME_削除.
                        strSQL = Me.fncSNAME_削除(int_COUNT)     'SQL文生成->strSQL
                        fncSQL_Write_Exec(strSQL, int_SNAME)
                        'SSNAME
                        strSQL = ""               'SQL文に初期化
                        strSQL = Me.fncSSNAME_削除(int_COUNT)     'SQL文生成->strSQL
                        fncSQL_SendWrite_Exec(strSQL, int_SSNAME)

                End Select

            Next
           
            '５）ＣＯＭＭＩＴ処理           
            mtrnOracle.Commit()

            '処理の実績、警告を示す
            Select Case 処理
                ' The log always names element 0, however many elements the batch touched, and
                ' prints the numbers unpadded, unlike fncsql_write_Exec_1.
                Case 新規
                    mobjcommDB.psbログ出力("clsSNAME," & _
                                         "メインキー:" & mudtSNAME(0).mintMAIN & _
                                         "   サブキー:" & mudtSNAME(0).mlngSUB & _
                                         " をその他名マスターに新規登録しました。 " & _
                                         "担当者:" & mlngTANTO)
                Case 変更
                    mobjcommDB.psbログ出力("clsSNAME," & _
                                         "メインキー:" & mudtSNAME(0).mintMAIN & _
                                         "   サブキー:" & mudtSNAME(0).mlngSUB & _
                                         " をその他名マスターに変更登録しました。 " & _
                                         "担当者:" & mlngTANTO)
                Case 削除
                    mobjcommDB.psbログ出力("clsSNAME," & _
                                         "メインキー:" & mudtSNAME(0).mintMAIN & _
                                         "   サブキー:" & mudtSNAME(0).mlngSUB & _
                                         " をその他名マスターから削除しました。  " & _
                                         " 担当者:" & mlngTANTO)
            End Select


            fncCreateTransa = True                '正常に終了

        Catch objException
            'ログ出力()

            'ロールバック
            mtrnOracle.Rollback()

            ' strSQL holds the last statement assigned before the exception, which is usually the
            ' one that failed. If a builder itself threw, it is the empty string set just before
            ' that call.
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            fncCreateTransa = False              '異常発生

        End Try
    End Function

    'SQL文発行　電文管理にはなし.
    Public Function fncSQL_Write_Exec(ByVal strSQL As String, _
                                     ByVal intRetSNAME As Integer) As Boolean
        '************************************************************************************
        '*機能
        '*  Transactionログ出力に基づくOracleSQL文を発行する
        '*引数
        '*　I/O   NAME      TYPE            内容
        '*  I     strSQL    strString       実行すべきSQL文
        '*  -     cnnMATE   MATE DB接続
        '*
        '*備考
        '*　Oracle.DataAccess.Client -> OracleClient に変更
        '*  COMMITは明示的に行う必要がある
        '************************************************************************************

        With mcmdMate
            ' Runs one statement inside mtrnOracle, which must already have been begun. Nothing
            ' here commits or catches errors, so a failure propagates to fncCreateTransa's Catch
            ' and rolls back the whole batch.
            .CommandType = CommandType.Text
            .CommandText = strSQL
            .Connection = mcnnMate
        End With
        mcmdMate.Transaction = mtrnOracle
        intRetSNAME = intRetSNAME + mcmdMate.ExecuteNonQuery

    End Function

    'SQL文発行　電文管理にはなし.
    Public Function fncSQL_SendWrite_Exec(ByVal strSQL As String, _
                                      ByVal intRetSSNAME As Integer) As Boolean
        '************************************************************************************
        '*機能
        '*  Transactionログ出力に基づくOracleSQL文を発行する
        '*引数
        '*　I/O   NAME      TYPE            内容
        '*  I     strSQL    strString       実行すべきSQL文
        '*  -     cnnMATE   MATE DB接続
        '*
        '*備考
        '*　Oracle.DataAccess.Client -> OracleClient に変更
        '*  COMMITは明示的に行う必要がある
        '************************************************************************************

        With mcmdMate
            ' Same steps as fncSQL_Write_Exec; fncCreateTransa sends the SSNAME statements through
            ' it. An error here is not caught and ends the whole batch.
            .CommandType = CommandType.Text
            .CommandText = strSQL
            .Connection = mcnnMate

        End With
        mcmdMate.Transaction = mtrnOracle
        intRetSSNAME = intRetSSNAME + mcmdMate.ExecuteNonQuery 
    End Function

    ''' <summary>
    ''' Loads SUB as CD and NM for MAIN intMainKey, sorted by CD, keeping only SUB values of at
    ''' least lngSubKeyFrom. lngSubKeyTo caps the range only when it is above 0: bounds 1 and 0 give
    ''' every SUB from 1 up, while 1 and 5 give SUB 1 to 5.
    ''' </summary>
    Public Function fncMainDBTable(ByRef dtbMain As DataTable, ByVal intMainKey As Integer, ByVal lngSubKeyFrom As Long, ByVal lngSubKeyTo As Long) As Boolean
        '------------------------------------------------------------------------------------
        '   機能：SNAME(その他名マスタ)      データセットアダプタ設定　
        '------------------------------------------------------------------------------------
        Dim strSQL As String
        Dim objException As Exception

        fncMainDBTable = False

        strSQL = ""
        strSQL = strSQL & " SELECT NVL(SUB, 0) AS CD"
        strSQL = strSQL & "       ,NVL(NM, ' ') AS NM "
        strSQL = strSQL & " FROM SNAME WHERE KAISYA = " & mintKaisya
        strSQL = strSQL & "            AND MAIN    = " & intMainKey.ToString()
        strSQL = strSQL & "            AND SUB >= " & lngSubKeyFrom.ToString()
        If lngSubKeyTo > 0 Then
            strSQL = strSQL & "        AND SUB <= " & lngSubKeyTo.ToString()
        End If
        strSQL = strSQL & " ORDER BY CD "


        'データセットクリア（Delete)
        dtbMain.Clear()
        Try
            With mcmdMate
                .CommandText = strSQL    ' １）ＳＱＬ作成 
                .Connection = mcnnMate   ' ２）発行済み接続オブジェクトに関連付き
            End With

            drdMate = mcmdMate.ExecuteReader()    '３）レコードセットオブジェクト生成

            dtbMain.Load(drdMate, LoadOption.OverwriteChanges)   ' ４）データセットへ取込み（データー取込中、削除）

            fncMainDBTable = True
        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            fncMainDBTable = False
        End Try
        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then drdMate.Close()        'DataReaderオブジェクトクローズ

    End Function
    '''------------------------------------------------------------------------------

    'サイズコード用サイズ名称取得SQL
    Public Function fncSQLSizeout_cobDataSource(ByRef DBTable As DataTable) As Boolean

        ' Loads every SUB of MAIN 6, SUB 0 included, as SUB, NM and SUBNM ('SUB:NM'), sorted by
        ' SUB. fncGetPaternSize and fncGetPaternSize15 take size names from these same MAIN 6
        ' rows.
        Dim strSQL As String = ""
        Dim objException As Exception
        fncSQLSizeout_cobDataSource = False

        strSQL = "  "
        strSQL = " SELECT NVL(SUB,  0 ) AS SUB"
        strSQL = strSQL & "      ,NVL(NM , ' ') AS NM "
        strSQL = strSQL & "      ,SUB || ':' || NM   AS SUBNM "

        strSQL = strSQL & " FROM SNAME "
        strSQL = strSQL & " WHERE KAISYA = " & mintKaisya
        strSQL = strSQL & "  AND  MAIN   = 6 "

        strSQL = strSQL & " ORDER BY 1  "

        'データセットクリア（Delete)
        DBTable.Clear()
        Try
            With mcmdMate
                .CommandText = strSQL    ' １）ＳＱＬ作成 
                .Connection = mcnnMate   ' ２）発行済み接続オブジェクトに関連付き
            End With

            drdMate = mcmdMate.ExecuteReader()    '３）レコードセットオブジェクト生成

            DBTable.Clear()
            DBTable.Load(drdMate, LoadOption.OverwriteChanges)     ' ４）データセットへ取込み（データー取込中、削除）

            fncSQLSizeout_cobDataSource = True

        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            fncSQLSizeout_cobDataSource = False

        End Try

        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then drdMate.Close()        'DataReaderオブジェクトクローズ

    End Function


    '--- 
    '
    'データセット取得処理(SELECT)
    Public Function FncSNAME_DataTable_Get(ByRef DBTable As DataTable, ByVal blnItem As Boolean, ByVal blnAll As Boolean, ByVal intStart As Integer, ByVal intEnd As Integer) As Boolean

        '呼び出し先FRMSH3010
        '************************************************************************************
        '*機能
        '*  SNAMＥを取得する
        '*引数
        '*　I/O   NAME          TYPE        内容
        '*  Ret   fncSNAME_DataTable_Get Boolean     True:正常終了 False:異常終了
        '*  O     DBTable       DataTable   データセット
        '*  I     blnItem       Boolean     項目式選択フラッグ
        '*  I     blnAll        Boolean     一律選択フラッグ
        '*  I     intTenpo      Integer     開始拠点コード
        '*  I     intTenpo      Integer     終了拠点コード
        '************************************************************************************
        Dim strSQL As String = ""
        ' Same two-branch scheme as FncSNAME_DataTable_Get_KYKSO, but for MAIN 5 with the code
        ' column named TZONE and no SUB range. The store branch pairs every TENPO with CD in
        ' intStart..intEnd with every SUB above 0. The blanket branch lists each distinct SUB
        ' once, with TENPO 99999. With both flags False, only the ORDER BY is left, so the query
        ' fails and the method returns False.
        Dim objException As Exception
        FncSNAME_DataTable_Get = False

        If blnItem = True Then
            '項目式の場合
            strSQL = " SELECT  NVL(A.CD,  0) AS TENPO "                            '店舗コード
            strSQL = strSQL & "       ,NVL(B.SUB, 0) AS TZONE "                    '　コード
            strSQL = strSQL & "  FROM  TENPO A ,SNAME B "                             '店舗マスター、その他名マスター
            strSQL = strSQL & " WHERE A.KAISYA = " & mintKaisya & " And B.KAISYA = " & mintKaisya
            strSQL = strSQL & "   AND A.CD BETWEEN " & intStart                        'FROM
            strSQL = strSQL & " AND " & intEnd                                           'TO
            strSQL = strSQL & "   AND A.KAISYA = B.KAISYA"                                 '会社
            strSQL = strSQL & "   AND B.MAIN   = 5"                                 'メインキー
            strSQL = strSQL & "   AND B.SUB > 0"                          '売掛ﾀｰｹﾞｯﾄｸﾞﾙｰﾌﾟｺｰﾄﾞ


        End If

        If blnItem = True And blnAll = True Then '
            strSQL = strSQL & "UNION ALL  "
        End If

        If blnAll = True Then                                                  '一律で選択された場合
            strSQL = strSQL & " SELECT  99999          AS TENPO "                '店舗コード
            strSQL = strSQL & "        ,NVL(B.TZONE,0) AS TZONE "                       '　コード
            strSQL = strSQL & " FROM "
            ' DISTINCT inside the subquery collapses repeated SUB values, so the blanket branch
            ' gives exactly one row per distinct SUB.
            strSQL = strSQL & " (SELECT DISTINCT(NVL(A.SUB,0)) AS TZONE "         '売掛ﾀｰｹﾞｯﾄｸﾞﾙｰﾌﾟｺｰﾄﾞ
            strSQL = strSQL & " FROM SNAME A "                                '売掛ﾀｰｹﾞｯﾄｸﾞﾙｰﾌﾟマスタ
            strSQL = strSQL & " WHERE A.KAISYA = " & mintKaisya                        '会社コード
            strSQL = strSQL & " AND   A.MAIN  = 5 "           '　売掛ﾀｰｹﾞｯﾄｸﾞﾙｰﾌﾟｺｰﾄﾞ
            strSQL = strSQL & " AND   A.SUB > 0) B "     '　売掛ﾀｰｹﾞｯﾄｸﾞﾙｰﾌﾟｺｰﾄﾞ
        End If


        strSQL = strSQL & " ORDER BY 1,2 "

        'データセットクリア（Delete)
        DBTable.Clear()

        Try
            With mcmdMate
                .CommandText = strSQL       '１）ＳＱＬ作成
                .Connection = mcnnMate      '２）発行済み接続オブジェクトに関連付き
            End With
            drdMate = mcmdMate.ExecuteReader    '３）レコードセットオブジェクト生成
            DBTable.Clear()
            DBTable.Load(drdMate, LoadOption.OverwriteChanges)    '４）データセットへ取込み（データー取込中、削除）

            FncSNAME_DataTable_Get = True
        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            FncSNAME_DataTable_Get = False
        End Try
        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then drdMate.Close()        'DataReaderオブジェクトクローズ
    End Function

    '
    'データセット取得処理(SELECT)
    Public Function FncSNAME_DataTable_Get_1(ByRef DBTable As DataTable) As Boolean

        ' Loads every MAIN 5 row with SUB above 0, as TZONE and as TZONE_NM formatted
        ' 'VALUE1-VALUE2', with nulls as 0; VALUE1 10 and VALUE2 20 give '10-20'. There is no
        ' ORDER BY, so the row order is whatever the database returns.
        Dim strSQL As String = ""		'①
        Dim objException As Exception

        '
        'データセット取得処理(SELECT)  
        '
        '呼び出し先 clsTENPO  fncTENPO_DataTable_Get
        '

        FncSNAME_DataTable_Get_1 = False

        strSQL = ""
        strSQL = strSQL & " SELECT  NVL(A.SUB, 0)                               AS TZONE "
        strSQL = strSQL & "        ,NVL(A.VALUE1, 0) || '-' || NVL(A.VALUE2, 0) AS TZONE_NM "
        strSQL = strSQL & "   FROM  SNAME A "


        strSQL = strSQL & "  WHERE A.KAISYA = " & mintKaisya
        strSQL = strSQL & "    AND A.MAIN   = 5 "
        strSQL = strSQL & "    AND A.SUB    > 0 "

        'データセットクリア（Delete)
        DBTable.Clear()

        Try
            With mcmdMate
                .CommandText = strSQL       '１）ＳＱＬ作成
                .Connection = mcnnMate      '２）発行済み接続オブジェクトに関連付き
            End With
            drdMate = mcmdMate.ExecuteReader    '３）レコードセットオブジェクト生成
            DBTable.Clear()
            DBTable.Load(drdMate, LoadOption.OverwriteChanges)    '４）データセットへ取込み（データー取込中、削除）

            FncSNAME_DataTable_Get_1 = True
        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            FncSNAME_DataTable_Get_1 = False
        End Try
        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then drdMate.Close()        'DataReaderオブジェクトクローズ

    End Function


    '
    'データセット取得処理(SELECT)
    Public Function fncSNAME_DataTable_Get_2(ByRef DBTable As DataTable) As Boolean

        ' Loads SUB as CD and NM for mintMain of the company, sorted by CD, with the SUB 0 row
        ' included. fncSNAME_DataTable_Get_NM runs the same query without the SUB 0 row.
        Dim strSQL As String = Nothing		'①
        Dim objException As Exception


        fncSNAME_DataTable_Get_2 = False

        strSQL = "SELECT NVL(SUB,  0)  AS CD," & vbCrLf
        strSQL = strSQL & "       NVL(NM, ' ')  AS NM " & vbCrLf
        strSQL = strSQL & "FROM SNAME" & vbCrLf
        strSQL = strSQL & "WHERE KAISYA=" & mintKaisya & vbCrLf
        strSQL = strSQL & "  AND MAIN  =" & mintMain & vbCrLf
        strSQL = strSQL & "ORDER BY CD"

        'データセットクリア（Delete)
        DBTable.Clear()

        Try
            With mcmdMate
                .CommandText = strSQL       '１）ＳＱＬ作成
                .Connection = mcnnMate      '２）発行済み接続オブジェクトに関連付き
            End With
            drdMate = mcmdMate.ExecuteReader    '３）レコードセットオブジェクト生成
            DBTable.Clear()
            DBTable.Load(drdMate, LoadOption.OverwriteChanges)    '４）データセットへ取込み（データー取込中、削除）

            fncSNAME_DataTable_Get_2 = True
        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            fncSNAME_DataTable_Get_2 = False
        End Try
        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then drdMate.Close()        'DataReaderオブジェクトクローズ

    End Function

    '
    'データセット取得処理(SELECT)
    Public Function FncSNAME_DataTable_Get_3(ByRef DBTable As DataTable, ByVal blnItem As Boolean, ByVal blnAll As Boolean, ByVal intStart As Integer, ByVal intEnd As Integer, ByVal intMain As Integer) As Boolean

        '呼び出し先FRMSH3010       										 '①
        '************************************************************************************
        '*機能
        '*  SNAMＥを取得する
        '*引数
        '*　I/O   NAME          TYPE        内容
        '*  Ret   fncSNAME_DataTable_Get Boolean     True:正常終了 False:異常終了
        '*  O     DBTable       DataTable   データセット
        '*  I     blnItem       Boolean     項目式選択フラッグ
        '*  I     blnAll        Boolean     一律選択フラッグ
        '*  I     intTenpo      Integer     開始店舗コード
        '*  I     intTenpo      Integer     終了店舗コード
        '************************************************************************************

        Dim strSQL As String = ""
        ' Generalises FncSNAME_DataTable_Get to the MAIN given in intMain and names the code
        ' column TYPE. The store branch pairs stores in intStart..intEnd with every SUB above 0,
        ' and the blanket branch gives each distinct SUB once with TENPO 99999. Both flags False
        ' leaves a statement that fails, so it returns False.
        Dim objException As Exception
        FncSNAME_DataTable_Get_3 = False

        If blnItem = True Then
            '項目式の場合
            strSQL = " SELECT  NVL(A.CD,  0) AS TENPO "                            '店舗コード
            strSQL = strSQL & "       ,NVL(B.SUB, 0) AS TYPE "                    '　コード
            strSQL = strSQL & "  FROM  TENPO A ,SNAME B "                             '店舗マスター、その他名マスター
            strSQL = strSQL & " WHERE A.KAISYA = " & mintKaisya & " And B.KAISYA = " & mintKaisya
            strSQL = strSQL & "   AND A.CD BETWEEN " & intStart                        'FROM
            strSQL = strSQL & " AND " & intEnd                                           'TO
            strSQL = strSQL & "   AND A.KAISYA = B.KAISYA"                                 '会社
            strSQL = strSQL & "   AND B.MAIN   = " & intMain                                'メインキー
            strSQL = strSQL & "   AND B.SUB > 0"


        End If

        If blnItem = True And blnAll = True Then '
            strSQL = strSQL & "UNION ALL  "
        End If

        If blnAll = True Then                                                  '一律で選択された場合
            strSQL = strSQL & " SELECT  99999          AS TENPO "                '店舗コード
            strSQL = strSQL & "        ,NVL(B.TYPE,0) AS TYPE "                       '　コード
            strSQL = strSQL & " FROM "
            strSQL = strSQL & " (SELECT DISTINCT(NVL(A.SUB,0)) AS TYPE "
            strSQL = strSQL & " FROM SNAME A "
            strSQL = strSQL & " WHERE A.KAISYA = " & mintKaisya                        '会社コード
            strSQL = strSQL & " AND   A.MAIN  = " & intMain
            strSQL = strSQL & " AND   A.SUB > 0) B "
        End If


        strSQL = strSQL & " ORDER BY 1,2 "

        'データセットクリア（Delete)
        DBTable.Clear()

        Try
            With mcmdMate
                .CommandText = strSQL       '１）ＳＱＬ作成
                .Connection = mcnnMate      '２）発行済み接続オブジェクトに関連付き
            End With
            drdMate = mcmdMate.ExecuteReader    '３）レコードセットオブジェクト生成
            DBTable.Clear()
            DBTable.Load(drdMate, LoadOption.OverwriteChanges)    '４）データセットへ取込み（データー取込中、削除）

            FncSNAME_DataTable_Get_3 = True
        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            FncSNAME_DataTable_Get_3 = False
        End Try
        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then drdMate.Close()        'DataReaderオブジェクトクローズ
    End Function

    '
    'データセット取得処理(SELECT) その他名マスタのコードと名前
    Public Function fncSNAME_DataTable_Get_NM(ByRef DBTable As DataTable) As Boolean

        ' Like fncSNAME_DataTable_Get_2 but skips SUB 0, so only the rows of mintMain with SUB
        ' above 0 come back, as CD and NM sorted by CD.
        Dim strSQL As String = Nothing		'①
        Dim objException As Exception

        fncSNAME_DataTable_Get_NM = False

        strSQL = "SELECT NVL(SUB,  0)  AS CD," & vbCrLf
        strSQL = strSQL & "       NVL(NM, ' ')  AS NM " & vbCrLf
        strSQL = strSQL & "FROM SNAME" & vbCrLf
        strSQL = strSQL & "WHERE KAISYA=" & mintKaisya & vbCrLf
        strSQL = strSQL & "  AND MAIN  =" & mintMain & vbCrLf
        strSQL = strSQL & "  AND SUB > 0 " & vbCrLf
        strSQL = strSQL & "ORDER BY CD"

        'データセットクリア（Delete)
        DBTable.Clear()

        Try

            With mcmdMate
                .CommandText = strSQL       '１）ＳＱＬ作成
                .Connection = mcnnMate      '２）発行済み接続オブジェクトに関連付き
            End With
            drdMate = mcmdMate.ExecuteReader    '３）レコードセットオブジェクト生成
            DBTable.Clear()
            DBTable.Load(drdMate, LoadOption.OverwriteChanges)    '４）データセットへ取込み（データー取込中、削除）

            fncSNAME_DataTable_Get_NM = True
        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            fncSNAME_DataTable_Get_NM = False
        End Try
        If drdMate IsNot Nothing AndAlso drdMate.IsClosed = False Then drdMate.Close()        'DataReaderオブジェクトクローズ

    End Function

    '------------------------------------------------------------------------------
    '   内容   ： その他名マスターからサイズパターンセットする
    '------------------------------------------------------------------------------

    '   その他名マスタ全体取得処理
    Public Function fncGetPaternSize(ByRef dtb As DataTable) As Integer
        ' Builds one DataTable row per MAIN in mintFromMain..mintToMain from its SUB 0 to 10 rows,
        ' and returns the row count, or -1 when the query fails or finds nothing. Each row's
        ' VALUE1 is matched against a SUB of MAIN 6, and that MAIN 6 row supplies the NM for SUB 1
        ' to 10, while SUB 0 keeps its own NM. The join is inner, so any row, SUB 0 included,
        ' whose VALUE1 matches no MAIN 6 SUB is left out.
        Dim return_size As Integer
        Dim dc(0) As DataColumn
        Dim strSQL As String = ""
        Dim intNumber As Integer
        Dim intNumberSet As Integer

        return_size = -1
        intNumber = -1

        ' When Nothing is passed, a new table is built and handed back through the ByRef
        ' parameter. It has CD as primary key, SUB as a text trail, NM, NM_1 to NM_10 and VALUE1_1
        ' to VALUE1_10. A table that is passed in is reused as it is and must already have these
        ' columns.
        If dtb Is Nothing Then
            dtb = New DataTable

            dc(0) = dtb.Columns.Add("CD", System.Type.GetType("System.Int32"))
            dtb.PrimaryKey = dc
            dtb.Columns.Add("SUB", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_1", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_2", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_3", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_4", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_5", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_6", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_7", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_8", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_9", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_10", System.Type.GetType("System.String"))
            dtb.Columns.Add("VALUE1_1", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_2", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_3", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_4", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_5", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_6", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_7", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_8", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_9", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_10", System.Type.GetType("System.Int32"))

            ' The defaults make unfilled name and value columns hold an empty string and 0 rather
            ' than DBNull when a row is added.
            dtb.Columns("CD").DefaultValue = 0
            dtb.Columns("SUB").DefaultValue = ""
            dtb.Columns("NM").DefaultValue = ""
            dtb.Columns("NM_1").DefaultValue = ""
            dtb.Columns("NM_2").DefaultValue = ""
            dtb.Columns("NM_3").DefaultValue = ""
            dtb.Columns("NM_4").DefaultValue = ""
            dtb.Columns("NM_5").DefaultValue = ""
            dtb.Columns("NM_6").DefaultValue = ""
            dtb.Columns("NM_7").DefaultValue = ""
            dtb.Columns("NM_8").DefaultValue = ""
            dtb.Columns("NM_9").DefaultValue = ""
            dtb.Columns("NM_10").DefaultValue = ""
            dtb.Columns("VALUE1_1").DefaultValue = 0
            dtb.Columns("VALUE1_2").DefaultValue = 0
            dtb.Columns("VALUE1_3").DefaultValue = 0
            dtb.Columns("VALUE1_4").DefaultValue = 0
            dtb.Columns("VALUE1_5").DefaultValue = 0
            dtb.Columns("VALUE1_6").DefaultValue = 0
            dtb.Columns("VALUE1_7").DefaultValue = 0
            dtb.Columns("VALUE1_8").DefaultValue = 0
            dtb.Columns("VALUE1_9").DefaultValue = 0
            dtb.Columns("VALUE1_10").DefaultValue = 0
        End If

        strSQL = strSQL & " select A.MAIN as CD, A.SUB as SUB, NVL(A.VALUE1, 0) as VALUE1"
        strSQL = strSQL & " , (DECODE(A.SUB, 0, NVL(A.NM, ' '), NVL(B.NM, ' '))) AS NM"
        strSQL = strSQL & " from (select MAIN, SUB, NVL(VALUE1, 0) as VALUE1, NVL(NM, ' ') as NM"
        strSQL = strSQL & " from SNAME"
        strSQL = strSQL & "  where KAISYA = " & mintKaisya.ToString()
        strSQL = strSQL & "  and MAIN between " & mintFromMain.ToString() & " and " & mintToMain.ToString()
        strSQL = strSQL & "  and SUB between 0 and 10 ) A"
        strSQL = strSQL & " , (select SUB, NVL(NM, ' ') as NM from SNAME"
        strSQL = strSQL & "  where KAISYA =" & mintKaisya.ToString() & " and MAIN = 6 ) B"
        strSQL = strSQL & "  where A.VALUE1 = B.SUB "
        strSQL = strSQL & "  order by A.MAIN, A.SUB "

        ' Clearing removes rows but keeps the columns and primary key, so a table returned by an
        ' earlier call can be passed in again.
        dtb.Clear()
        If fncSQL_Read_Exec(strSQL) = True Then
            Dim booTableSelect As Boolean
            Dim CDSub As Integer
            Dim dr As DataRow
            Dim subStr As String = ""
            With drdMate
                While .Read
                    booTableSelect = False 'データテーブルへセレクトした時Falseから始める
                    intNumber = CInt(.Item("CD"))
                    ' Rows arrive sorted by MAIN. A change of MAIN starts a new DataRow, while a
                    ' repeated MAIN reuses the last row added to the table.
                    If intNumberSet <> intNumber Then
                        dr = dtb.NewRow()
                        dr.Item("CD") = .Item("CD")
                        booTableSelect = True  'データテーブルへセレクトした時　登録する
                    Else
                        dr = dtb.Rows(dtb.Rows.Count - 1) '値をだすために元のデーターを参照する
                    End If
                    intNumberSet = intNumber

                    subStr = dr.Item("SUB").ToString
                    ' SUB collects every SUB of the MAIN separated by slashes, so SUBs 0, 1 and 2
                    ' give '0/1/2/'.
                    dr.Item("SUB") = subStr & .Item("SUB").ToString & "/"
                    CDSub = CInt(.Item("SUB"))
                    If 0 = CDSub Then
                        dr.Item("NM") = .Item("NM")
                    ElseIf 1 <= CDSub And CDSub <= 10 Then
                        ' SUB n, from 1 to 10, fills NM_n and VALUE1_n, so SUB 3 fills NM_3 and
                        ' VALUE1_3. The query's range keeps SUB at 0 to 10, which matches the
                        ' columns.
                        dr.Item("NM_" + CDSub.ToString) = .Item("NM")
                        dr.Item("VALUE1_" + CDSub.ToString) = .Item("VALUE1")
                    End If

                    If booTableSelect = True Then
                        ' A new row is added only after its first SUB has been written; later SUBs
                        ' of the same MAIN change it in place through the last-row lookup above.
                        dtb.Rows.Add(dr)
                    End If
                End While

                ' The count is of MAIN rows, not of database rows: MAINs 701 and 702 with eleven
                ' SUBs each return 2.
                return_size = dtb.Rows.Count

            End With
        End If

        If drdMate IsNot Nothing Then drdMate.Close()
        Return return_size
    End Function

    '------------------------------------------------------------------------------
    '   内容   ：  その他名マスターからサイズパターンセットする
    '------------------------------------------------------------------------------

    '   サイズパターンの状態を見る
    Public Function fncGetPaternSize_New(ByRef dtb As DataTable, ByVal intSize_Type As Integer) As Integer
        ' Same pivot as fncGetPaternSize, except that NM comes straight from each SNAME row with
        ' no MAIN 6 lookup. Every row of the range therefore appears, whatever its VALUE1. It
        ' returns the number of MAIN rows, or -1 when the query fails or finds nothing.
        Dim return_size As Integer
        Dim dc(0) As DataColumn
        Dim strSQL As String = ""
        Dim intNumber As Integer
        Dim intNumberSet As Integer

        return_size = -1
        intNumber = -1

        If dtb Is Nothing Then
            dtb = New DataTable

            dc(0) = dtb.Columns.Add("CD", System.Type.GetType("System.Int32"))
            dtb.PrimaryKey = dc
            dtb.Columns.Add("SUB", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_1", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_2", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_3", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_4", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_5", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_6", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_7", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_8", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_9", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_10", System.Type.GetType("System.String"))
            dtb.Columns.Add("VALUE1_1", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_2", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_3", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_4", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_5", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_6", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_7", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_8", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_9", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_10", System.Type.GetType("System.Int32"))

            dtb.Columns("CD").DefaultValue = 0
            dtb.Columns("SUB").DefaultValue = ""
            dtb.Columns("NM").DefaultValue = ""
            dtb.Columns("NM_1").DefaultValue = ""
            dtb.Columns("NM_2").DefaultValue = ""
            dtb.Columns("NM_3").DefaultValue = ""
            dtb.Columns("NM_4").DefaultValue = ""
            dtb.Columns("NM_5").DefaultValue = ""
            dtb.Columns("NM_6").DefaultValue = ""
            dtb.Columns("NM_7").DefaultValue = ""
            dtb.Columns("NM_8").DefaultValue = ""
            dtb.Columns("NM_9").DefaultValue = ""
            dtb.Columns("NM_10").DefaultValue = ""
            dtb.Columns("VALUE1_1").DefaultValue = 0
            dtb.Columns("VALUE1_2").DefaultValue = 0
            dtb.Columns("VALUE1_3").DefaultValue = 0
            dtb.Columns("VALUE1_4").DefaultValue = 0
            dtb.Columns("VALUE1_5").DefaultValue = 0
            dtb.Columns("VALUE1_6").DefaultValue = 0
            dtb.Columns("VALUE1_7").DefaultValue = 0
            dtb.Columns("VALUE1_8").DefaultValue = 0
            dtb.Columns("VALUE1_9").DefaultValue = 0
            dtb.Columns("VALUE1_10").DefaultValue = 0
        End If

        strSQL = ""
        strSQL = strSQL & " SELECT A.MAIN           AS CD "                           'メイン
        strSQL = strSQL & "       ,A.SUB            AS SUB "                           'サブ
        strSQL = strSQL & "       ,NVL(A.VALUE1, 0) AS VALUE1 "                       '値１
        strSQL = strSQL & "       ,NVL(A.NM, ' ')   AS NM "
        strSQL = strSQL & "   FROM SNAME A "
        strSQL = strSQL & "  WHERE KAISYA = " & mintKaisya.ToString()
        strSQL = strSQL & "    AND MAIN  between " & mintFromMain.ToString() & " and " & mintToMain.ToString()
        strSQL = strSQL & "    AND SUB   between 0 and 10 "
        strSQL = strSQL & "  ORDER BY A.MAIN, A.SUB "

        dtb.Clear()

        ' fncSQL_Read_Exec leaves drdMate open for the loop, and it is closed after the If whether
        ' or not rows were read.
        If fncSQL_Read_Exec(strSQL) = True Then
            Dim booTableSelect As Boolean
            Dim CDSub As Integer
            Dim dr As DataRow
            Dim subStr As String = ""
            With drdMate
                While .Read
                    booTableSelect = False
                    intNumber = CInt(.Item("CD"))
                    If intNumberSet <> intNumber Then
                        dr = dtb.NewRow()
                        dr.Item("CD") = .Item("CD")
                        booTableSelect = True
                    Else
                        dr = dtb.Rows(dtb.Rows.Count - 1)
                    End If
                    intNumberSet = intNumber

                    subStr = dr.Item("SUB").ToString
                    dr.Item("SUB") = subStr & .Item("SUB").ToString & "/"
                    CDSub = CInt(.Item("SUB"))
                    If 0 = CDSub Then
                        dr.Item("NM") = .Item("NM")
                    ElseIf 1 <= CDSub And CDSub <= 10 Then
                        dr.Item("NM_" + CDSub.ToString) = .Item("NM")
                        dr.Item("VALUE1_" + CDSub.ToString) = .Item("VALUE1")
                    End If

                    If booTableSelect = True Then
                        dtb.Rows.Add(dr)
                    End If
                End While

                return_size = dtb.Rows.Count
            End With

        End If

        If drdMate IsNot Nothing Then drdMate.Close()
        Return return_size
    End Function

    'パターンにと値があるか確認
    Public Function FncSIZEPATTERN_ITEM_Check(ByVal intPattern As Integer) As Boolean

        ' Returns True when pattern intPattern is not used by any live row (DELDATE = 0) of SITZM
        ' or HACYU for the company, and False when it is or when a count query fails. HACYU is
        ' queried only when the SITZM count is 0.
        Dim strSQL As String = ""

        ' The function name carries whether the queries ran and found a row, while blnFlag carries
        ' the verdict, and the final And needs both. A SITZM count of 0 with a HACYU count of 2
        ' sets blnFlag False, so the result is False.
        FncSIZEPATTERN_ITEM_Check = False
        Dim blnFlag As Boolean = True
        '① SQL設定  strSQL

        strSQL = " SELECT "
        strSQL = strSQL & "  COUNT(*) AS COUNT"
        strSQL = strSQL & " FROM SITZM "
        strSQL = strSQL & " WHERE "
        strSQL = strSQL & "       KAISYA  = " & mintKaisya
        strSQL = strSQL & "   AND DELDATE = 0 "
        strSQL = strSQL & "   AND SIZEPAT = " & intPattern

        '２）既存チェック
        FncSIZEPATTERN_ITEM_Check = fncSQL_Read_Exec(strSQL)

        If FncSIZEPATTERN_ITEM_Check = True Then
            With drdMate
                If .Read Then
                    If CInt(.Item("COUNT")) = 0 Then
                        ' The first reader is closed before the HACYU query because both queries
                        ' use drdMate and mcmdMate.
                        .Close()
                        strSQL = " SELECT "
                        strSQL = strSQL & "  COUNT(*) AS COUNT"
                        strSQL = strSQL & " FROM HACYU "
                        strSQL = strSQL & " WHERE "
                        strSQL = strSQL & "       KAISYA  = " & mintKaisya
                        strSQL = strSQL & "   AND DELDATE = 0 "
                        strSQL = strSQL & "   AND SIZEPAT = " & intPattern

                        FncSIZEPATTERN_ITEM_Check = fncSQL_Read_Exec(strSQL)

                        If FncSIZEPATTERN_ITEM_Check = True Then
                            With drdMate
                                If .Read Then
                                    If CInt(.Item("COUNT")) <> 0 Then
                                        blnFlag = False
                                    End If

                                End If
                            End With
                        End If
                    Else
                        blnFlag = False
                    End If
                End If

            End With
        End If
        If drdMate IsNot Nothing Then drdMate.Close()

        Return blnFlag And FncSIZEPATTERN_ITEM_Check
    End Function


    'パターンにそった商品を出力する
    Public Function fncSQL_DataTable_EXEC_SizePattern(ByRef dtbTable As DataTable, _
                                                              ByVal strSQL As String) As Boolean

        ' Runs a SELECT built by the caller, which must return CD, SUB, NM and VALUE1, and folds
        ' its rows into dtbTable with one row per key, the key being CD minus 700. dtbTable needs
        ' a primary key on CD, because Rows.Find throws without one, and the method then logs the
        ' error and returns False.
        Dim objDtrReader As OracleDataReader
        Dim drwFind As DataRow
        Dim intCDSIZEPA As Integer
        Dim objKey(0) As Object
        Dim strMixName As String = ""
        Dim objException As Exception
        fncSQL_DataTable_EXEC_SizePattern = True


        Try
            With mcmdMate
                .CommandText = strSQL
                .Connection = mcnnMate
            End With
            objDtrReader = mcmdMate.ExecuteReader
            dtbTable.Clear()

            With objDtrReader
                While .Read
                    ' CD 705 gives key 5, and that shifted value is also what is stored in the
                    ' row's CD column.
                    intCDSIZEPA = CInt(objDtrReader("CD")) - 700
                    objKey(0) = intCDSIZEPA
                    ' For SUB 0 the cell text is the trimmed NM. For other SUBs, VALUE1 is added
                    ' in parentheses unless it is 0, so NM 'S ' with VALUE1 3 gives 'S(3)' and
                    ' with VALUE1 0 gives 'S'.
                    If CInt(objDtrReader("SUB")) = 0 Then
                        strMixName = CType(objDtrReader("NM"), String).Trim
                    Else
                        If CInt(objDtrReader("VALUE1")) = 0 Then
                            strMixName = CType(objDtrReader("NM"), String).Trim
                        Else
                            strMixName = CType(objDtrReader("NM"), String).Trim & _
                               "(" & Format(CInt(objDtrReader("VALUE1")), "#0") & ")"
                        End If
                    End If
                    ' Unlike the pattern loaders, this finds the row by key rather than relying on
                    ' sort order, so rows of one CD may arrive in any order.
                    drwFind = dtbTable.Rows.Find(objKey(0))
                    If drwFind Is Nothing Then
                        drwFind = dtbTable.NewRow
                        drwFind("CD") = intCDSIZEPA
                        subdtbTable_update(drwFind, CInt(objDtrReader("SUB")), strMixName)
                        dtbTable.Rows.Add(drwFind)
                    Else
                        subdtbTable_update(drwFind, CInt(objDtrReader("SUB")), strMixName)
                    End If

                End While

            End With


        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)
            fncSQL_DataTable_EXEC_SizePattern = False
        End Try
        ' objDtrReader stays Nothing when ExecuteReader throws, hence the check before closing it.
        If objDtrReader IsNot Nothing Then objDtrReader.Close()
    End Function

    '''------------------------------------------------------------------------------

    'サイズパターンｓｕｂの値がある所にマックスサイズ名を加算する
    Private Sub subdtbTable_update(ByRef FindROW As DataRow, ByVal intSub As Integer, ByVal strNM As String)
       
        ' Writes strNM into the column for intSub: 0 goes to NM, and 1 to 10 go to NM1 to NM10.
        ' Any other SUB writes nothing. The named column must exist in the row's table, or the
        ' indexer throws inside the caller's Try.
        Select Case intSub
            Case 0
                FindROW("NM") = strNM
            Case 1
                FindROW("NM1") = strNM
            Case 2
                FindROW("NM2") = strNM
            Case 3
                FindROW("NM3") = strNM
            Case 4
                FindROW("NM4") = strNM
            Case 5
                FindROW("NM5") = strNM
            Case 6
                FindROW("NM6") = strNM
            Case 7
                FindROW("NM7") = strNM
            Case 8
                FindROW("NM8") = strNM
            Case 9
                FindROW("NM9") = strNM
            Case 10
                FindROW("NM10") = strNM
        End Select

    End Sub
    '＊＊＊＊サイズパターン15列用＊＊＊＊＊＊
   Public Function fncGetPaternSize15(ByRef dtb As DataTable) As Integer
        ' Same as fncGetPaternSize but for SUB 0 to 15, with NM_1 to NM_15 and VALUE1_1 to
        ' VALUE1_15 columns. It returns the number of MAIN rows, or -1 when nothing is found or
        ' the query fails.
        Dim return_size As Integer
        Dim dc(0) As DataColumn
        Dim strSQL As String = ""
        Dim intNumber As Integer
        Dim intNumberSet As Integer

        return_size = -1
        intNumber = -1

        If dtb Is Nothing Then
            dtb = New DataTable

            dc(0) = dtb.Columns.Add("CD", System.Type.GetType("System.Int32"))
            dtb.PrimaryKey = dc
            dtb.Columns.Add("SUB", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_1", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_2", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_3", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_4", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_5", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_6", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_7", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_8", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_9", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_10", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_11", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_12", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_13", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_14", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_15", System.Type.GetType("System.String"))
            dtb.Columns.Add("VALUE1_1", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_2", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_3", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_4", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_5", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_6", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_7", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_8", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_9", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_10", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_11", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_12", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_13", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_14", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_15", System.Type.GetType("System.Int32"))

            dtb.Columns("CD").DefaultValue = 0
            dtb.Columns("SUB").DefaultValue = ""
            dtb.Columns("NM").DefaultValue = ""
            dtb.Columns("NM_1").DefaultValue = ""
            dtb.Columns("NM_2").DefaultValue = ""
            dtb.Columns("NM_3").DefaultValue = ""
            dtb.Columns("NM_4").DefaultValue = ""
            dtb.Columns("NM_5").DefaultValue = ""
            dtb.Columns("NM_6").DefaultValue = ""
            dtb.Columns("NM_7").DefaultValue = ""
            dtb.Columns("NM_8").DefaultValue = ""
            dtb.Columns("NM_9").DefaultValue = ""
            dtb.Columns("NM_10").DefaultValue = ""
            dtb.Columns("NM_11").DefaultValue = ""
            dtb.Columns("NM_12").DefaultValue = ""
            dtb.Columns("NM_13").DefaultValue = ""
            dtb.Columns("NM_14").DefaultValue = ""
            dtb.Columns("NM_15").DefaultValue = ""
            dtb.Columns("VALUE1_1").DefaultValue = 0
            dtb.Columns("VALUE1_2").DefaultValue = 0
            dtb.Columns("VALUE1_3").DefaultValue = 0
            dtb.Columns("VALUE1_4").DefaultValue = 0
            dtb.Columns("VALUE1_5").DefaultValue = 0
            dtb.Columns("VALUE1_6").DefaultValue = 0
            dtb.Columns("VALUE1_7").DefaultValue = 0
            dtb.Columns("VALUE1_8").DefaultValue = 0
            dtb.Columns("VALUE1_9").DefaultValue = 0
            dtb.Columns("VALUE1_10").DefaultValue = 0
            dtb.Columns("VALUE1_11").DefaultValue = 0
            dtb.Columns("VALUE1_12").DefaultValue = 0
            dtb.Columns("VALUE1_13").DefaultValue = 0
            dtb.Columns("VALUE1_14").DefaultValue = 0
            dtb.Columns("VALUE1_15").DefaultValue = 0
        End If

        strSQL = strSQL & " select A.MAIN as CD, A.SUB as SUB, NVL(A.VALUE1, 0) as VALUE1"
        strSQL = strSQL & " , (DECODE(A.SUB, 0, NVL(A.NM, ' '), NVL(B.NM, ' '))) AS NM"
        strSQL = strSQL & " from (select MAIN, SUB, NVL(VALUE1, 0) as VALUE1, NVL(NM, ' ') as NM"
        strSQL = strSQL & " from SNAME"
        strSQL = strSQL & "  where KAISYA = " & mintKaisya.ToString()
        strSQL = strSQL & "  and MAIN between " & mintFromMain.ToString() & " and " & mintToMain.ToString()
        strSQL = strSQL & "  and SUB between 0 and 15 ) A"
        strSQL = strSQL & " , (select SUB, NVL(NM, ' ') as NM from SNAME"
        strSQL = strSQL & "  where KAISYA =" & mintKaisya.ToString() & " and MAIN = 6 ) B"
        strSQL = strSQL & "  where A.VALUE1 = B.SUB "
        strSQL = strSQL & "  order by A.MAIN, A.SUB "

        dtb.Clear()
        ' SUB rows whose VALUE1 has no MAIN 6 match are dropped by the join, exactly as in
        ' fncGetPaternSize.
        If fncSQL_Read_Exec(strSQL) = True Then
            Dim booTableSelect As Boolean
            Dim CDSub As Integer
            Dim dr As DataRow
            Dim subStr As String = ""
            With drdMate
                While .Read
                    booTableSelect = False 'データテーブルへセレクトした時Falseから始める
                    intNumber = CInt(.Item("CD"))
                    If intNumberSet <> intNumber Then
                        dr = dtb.NewRow()
                        dr.Item("CD") = .Item("CD")
                        booTableSelect = True  'データテーブルへセレクトした時　登録する
                    Else
                        dr = dtb.Rows(dtb.Rows.Count - 1) '値をだすために元のデーターを参照する
                    End If
                    intNumberSet = intNumber

                    subStr = dr.Item("SUB").ToString
                    dr.Item("SUB") = subStr & .Item("SUB").ToString & "/"
                    CDSub = CInt(.Item("SUB"))
                    If 0 = CDSub Then
                        dr.Item("NM") = .Item("NM")
                    ElseIf 1 <= CDSub And CDSub <= 15 Then
                        dr.Item("NM_" + CDSub.ToString) = .Item("NM")
                        dr.Item("VALUE1_" + CDSub.ToString) = .Item("VALUE1")
                    End If

                    If booTableSelect = True Then
                        dtb.Rows.Add(dr)
                    End If
                End While

                return_size = dtb.Rows.Count

            End With
        End If

        If drdMate IsNot Nothing Then drdMate.Close()
        Return return_size
    End Function

    Public Function fncGetPaternSize_New15(ByRef dtb As DataTable, ByVal intSize_Type As Integer) As Integer
        ' Same as fncGetPaternSize_New but for SUB 0 to 15, with names taken directly from each
        ' row and the 15-slot columns.
        Dim return_size As Integer
        Dim dc(0) As DataColumn
        Dim strSQL As String = ""
        Dim intNumber As Integer
        Dim intNumberSet As Integer

        return_size = -1
        intNumber = -1

        If dtb Is Nothing Then
            dtb = New DataTable

            dc(0) = dtb.Columns.Add("CD", System.Type.GetType("System.Int32"))
            dtb.PrimaryKey = dc
            dtb.Columns.Add("SUB", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_1", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_2", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_3", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_4", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_5", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_6", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_7", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_8", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_9", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_10", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_11", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_12", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_13", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_14", System.Type.GetType("System.String"))
            dtb.Columns.Add("NM_15", System.Type.GetType("System.String"))
            dtb.Columns.Add("VALUE1_1", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_2", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_3", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_4", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_5", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_6", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_7", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_8", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_9", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_10", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_11", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_12", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_13", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_14", System.Type.GetType("System.Int32"))
            dtb.Columns.Add("VALUE1_15", System.Type.GetType("System.Int32"))

            dtb.Columns("CD").DefaultValue = 0
            dtb.Columns("SUB").DefaultValue = ""
            dtb.Columns("NM").DefaultValue = ""
            dtb.Columns("NM_1").DefaultValue = ""
            dtb.Columns("NM_2").DefaultValue = ""
            dtb.Columns("NM_3").DefaultValue = ""
            dtb.Columns("NM_4").DefaultValue = ""
            dtb.Columns("NM_5").DefaultValue = ""
            dtb.Columns("NM_6").DefaultValue = ""
            dtb.Columns("NM_7").DefaultValue = ""
            dtb.Columns("NM_8").DefaultValue = ""
            dtb.Columns("NM_9").DefaultValue = ""
            dtb.Columns("NM_10").DefaultValue = ""
            dtb.Columns("NM_11").DefaultValue = ""
            dtb.Columns("NM_12").DefaultValue = ""
            dtb.Columns("NM_13").DefaultValue = ""
            dtb.Columns("NM_14").DefaultValue = ""
            dtb.Columns("NM_15").DefaultValue = ""
            dtb.Columns("VALUE1_1").DefaultValue = 0
            dtb.Columns("VALUE1_2").DefaultValue = 0
            dtb.Columns("VALUE1_3").DefaultValue = 0
            dtb.Columns("VALUE1_4").DefaultValue = 0
            dtb.Columns("VALUE1_5").DefaultValue = 0
            dtb.Columns("VALUE1_6").DefaultValue = 0
            dtb.Columns("VALUE1_7").DefaultValue = 0
            dtb.Columns("VALUE1_8").DefaultValue = 0
            dtb.Columns("VALUE1_9").DefaultValue = 0
            dtb.Columns("VALUE1_10").DefaultValue = 0
            dtb.Columns("VALUE1_11").DefaultValue = 0
            dtb.Columns("VALUE1_12").DefaultValue = 0
            dtb.Columns("VALUE1_13").DefaultValue = 0
            dtb.Columns("VALUE1_14").DefaultValue = 0
            dtb.Columns("VALUE1_15").DefaultValue = 0
        End If

        strSQL = ""
        strSQL = strSQL & " SELECT A.MAIN           AS CD "                           'メイン
        strSQL = strSQL & "       ,A.SUB            AS SUB "                           'サブ
        strSQL = strSQL & "       ,NVL(A.VALUE1, 0) AS VALUE1 "                       '値１
        strSQL = strSQL & "       ,NVL(A.NM, ' ')   AS NM "
        strSQL = strSQL & "   FROM SNAME A "
        strSQL = strSQL & "  WHERE KAISYA = " & mintKaisya.ToString()
        strSQL = strSQL & "    AND MAIN  between " & mintFromMain.ToString() & " and " & mintToMain.ToString()
        strSQL = strSQL & "    AND SUB   between 0 and 15 "
        strSQL = strSQL & "  ORDER BY A.MAIN, A.SUB "

        dtb.Clear()

        If fncSQL_Read_Exec(strSQL) = True Then
            Dim booTableSelect As Boolean
            Dim CDSub As Integer
            Dim dr As DataRow
            Dim subStr As String = ""
            With drdMate
                While .Read
                    booTableSelect = False
                    intNumber = CInt(.Item("CD"))
                    If intNumberSet <> intNumber Then
                        dr = dtb.NewRow()
                        dr.Item("CD") = .Item("CD")
                        booTableSelect = True
                    Else
                        dr = dtb.Rows(dtb.Rows.Count - 1)
                    End If
                    intNumberSet = intNumber

                    subStr = dr.Item("SUB").ToString
                    dr.Item("SUB") = subStr & .Item("SUB").ToString & "/"
                    CDSub = CInt(.Item("SUB"))
                    If 0 = CDSub Then
                        dr.Item("NM") = .Item("NM")
                    ElseIf 1 <= CDSub And CDSub <= 15 Then
                        dr.Item("NM_" + CDSub.ToString) = .Item("NM")
                        dr.Item("VALUE1_" + CDSub.ToString) = .Item("VALUE1")
                    End If

                    If booTableSelect = True Then
                        dtb.Rows.Add(dr)
                    End If
                End While

                return_size = dtb.Rows.Count
            End With

        End If

        If drdMate IsNot Nothing Then drdMate.Close()
        Return return_size
    End Function

    'パターンにと値があるか確認
    Public Function FncSIZEPATTERN_ITEM_Check15(ByVal intPattern As Integer) As Boolean

        Dim strSQL As String = ""

        ' Same check as FncSIZEPATTERN_ITEM_Check. It returns True only when neither SITZM nor
        ' HACYU has a row with DELDATE 0 for intPattern, and HACYU is queried only after a SITZM
        ' count of 0.
        FncSIZEPATTERN_ITEM_Check15 = False
        Dim blnFlag As Boolean = True
        '① SQL設定  strSQL

        strSQL = " SELECT "
        strSQL = strSQL & "  COUNT(*) AS COUNT"
        strSQL = strSQL & " FROM SITZM "
        strSQL = strSQL & " WHERE "
        strSQL = strSQL & "       KAISYA  = " & mintKaisya
        strSQL = strSQL & "   AND DELDATE = 0 "
        strSQL = strSQL & "   AND SIZEPAT = " & intPattern

        '２）既存チェック
        FncSIZEPATTERN_ITEM_Check15 = fncSQL_Read_Exec(strSQL)

        If FncSIZEPATTERN_ITEM_Check15 = True Then
            With drdMate
                If .Read Then
                    If CInt(.Item("COUNT")) = 0 Then
                        ' Closing here frees the shared reader for the HACYU count.
                        .Close()
                        strSQL = " SELECT "
                        strSQL = strSQL & "  COUNT(*) AS COUNT"
                        strSQL = strSQL & " FROM HACYU "
                        strSQL = strSQL & " WHERE "
                        strSQL = strSQL & "       KAISYA  = " & mintKaisya
                        strSQL = strSQL & "   AND DELDATE = 0 "
                        strSQL = strSQL & "   AND SIZEPAT = " & intPattern

                        FncSIZEPATTERN_ITEM_Check15 = fncSQL_Read_Exec(strSQL)

                        If FncSIZEPATTERN_ITEM_Check15 = True Then
                            With drdMate
                                If .Read Then
                                    If CInt(.Item("COUNT")) <> 0 Then
                                        blnFlag = False
                                    End If

                                End If
                            End With
                        End If
                    Else
                        blnFlag = False
                    End If
                End If

            End With
        End If
        If drdMate IsNot Nothing Then drdMate.Close()

        Return blnFlag And FncSIZEPATTERN_ITEM_Check15
    End Function


    'パターンにそった商品を出力する
    Public Function fncSQL_DataTable_EXEC_SizePattern15(ByRef dtbTable As DataTable, _
                                                              ByVal strSQL As String) As Boolean

        ' 15-column counterpart of fncSQL_DataTable_EXEC_SizePattern. It keys rows by CD minus
        ' 700, formats names as 'NM(VALUE1)' when VALUE1 is not 0 and SUB is above 0, and hands
        ' them to subdtbTable_update15.
        Dim objDtrReader As OracleDataReader
        Dim drwFind As DataRow
        Dim intCDSIZEPA As Integer
        Dim objKey(0) As Object
        Dim strMixName As String = ""
        Dim objException As Exception
        fncSQL_DataTable_EXEC_SizePattern15 = True

        Try
            With mcmdMate
                .CommandText = strSQL
                .Connection = mcnnMate
            End With
            objDtrReader = mcmdMate.ExecuteReader
            dtbTable.Clear()

            With objDtrReader
                While .Read
                    ' CD 712 gives key 12.
                    intCDSIZEPA = CInt(objDtrReader("CD")) - 700
                    objKey(0) = intCDSIZEPA
                    If CInt(objDtrReader("SUB")) = 0 Then
                        strMixName = CType(objDtrReader("NM"), String).Trim
                    Else
                        If CInt(objDtrReader("VALUE1")) = 0 Then
                            strMixName = CType(objDtrReader("NM"), String).Trim
                        Else
                            strMixName = CType(objDtrReader("NM"), String).Trim & _
                               "(" & Format(CInt(objDtrReader("VALUE1")), "#0") & ")"
                        End If
                    End If
                    drwFind = dtbTable.Rows.Find(objKey(0))
                    If drwFind Is Nothing Then
                        drwFind = dtbTable.NewRow
                        drwFind("CD") = intCDSIZEPA
                        subdtbTable_update15(drwFind, CInt(objDtrReader("SUB")), strMixName)
                        dtbTable.Rows.Add(drwFind)
                    Else
                        subdtbTable_update15(drwFind, CInt(objDtrReader("SUB")), strMixName)
                    End If

                End While

            End With


        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)
            fncSQL_DataTable_EXEC_SizePattern15 = False
        End Try
        If objDtrReader IsNot Nothing Then objDtrReader.Close()
    End Function

    '''------------------------------------------------------------------------------

    'サイズパターンｓｕｂの値がある所にマックスサイズ名を加算する
    Private Sub subdtbTable_update15(ByRef FindROW As DataRow, ByVal intSub As Integer, ByVal strNM As String)

        ' Same as subdtbTable_update with five more slots: SUB 11 to 15 go to NM11 to NM15, and
        ' any other value writes nothing.
        Select Case intSub
            Case 0
                FindROW("NM") = strNM
            Case 1
                FindROW("NM1") = strNM
            Case 2
                FindROW("NM2") = strNM
            Case 3
                FindROW("NM3") = strNM
            Case 4
                FindROW("NM4") = strNM
            Case 5
                FindROW("NM5") = strNM
            Case 6
                FindROW("NM6") = strNM
            Case 7
                FindROW("NM7") = strNM
            Case 8
                FindROW("NM8") = strNM
            Case 9
                FindROW("NM9") = strNM
            Case 10
                FindROW("NM10") = strNM
            Case 11
                FindROW("NM11") = strNM
            Case 12
                FindROW("NM12") = strNM
            Case 13
                FindROW("NM13") = strNM
            Case 14
                FindROW("NM14") = strNM
            Case 15
                FindROW("NM15") = strNM
        End Select

    End Sub


    'SNAME DELETE
    Public Function FncSName_Delete_Main() As Boolean
        ' Deletes every SUB of mintMain for the company, SUB 0 included, through
        ' FncSQL_Write_Exec_No. That call neither begins nor commits, so mtrnOracle must already
        ' have been begun and must be committed afterwards.
        Dim strSQL As String = ""
        strSQL = ""
        strSQL = strSQL & "DELETE FROM SNAME "
        strSQL = strSQL & "  WHERE "
        strSQL = strSQL & "        KAISYA = " & mintKaisya           '会社コード
        strSQL = strSQL & "    AND MAIN   = " & mintMain            'メインキー

        FncSName_Delete_Main = FncSQL_Write_Exec_No(strSQL)
    End Function
    
    ' INSERT
    Public Function FncSName_Insert_Sub() As Boolean
        ' Inserts a row with mintKaisya, mintMain and mlngSub as its key and the text and values
        ' of mudtSNAME(0), inside an existing transaction. The dates come from the local clock as
        ' yyyyMMdd and HHmmss, so 9:05:07 gives 090507, which the unquoted SQL reads as the number
        ' 90507. PGMID is not trimmed here.
        Dim strSQL As String = ""
        Dim lngCount As Integer = 0

        strSQL = ""
        strSQL = strSQL & " INSERT  INTO  SNAME  ( "
        strSQL = strSQL & "   KAISYA  "                 '会社コード
        strSQL = strSQL & "  ,MAIN    "       'メインキー
        strSQL = strSQL & "  ,SUB     "        'サブキー
        strSQL = strSQL & "  ,NM      "                      '名称
        strSQL = strSQL & "  ,NM2     "       '名称２
        strSQL = strSQL & "  ,VALUE1  "     '値１
        strSQL = strSQL & "  ,VALUE2  "            '値２
        strSQL = strSQL & "  ,KANA    "         'カナ
        strSQL = strSQL & "  ,SETDATE "                  '設定年月日
        strSQL = strSQL & "  ,HENDATE "                  '変更年月日
        strSQL = strSQL & "  ,KOSDATE "              '更新年月日
        strSQL = strSQL & "  ,KOSTIME "              '更新時刻
        strSQL = strSQL & "  ,TNMTNO  "               '担当者
        strSQL = strSQL & "  ,PGMID "                'プログラムＩＤ
        strSQL = strSQL & "  )  VALUES  ( "

        strSQL = strSQL & "    " & mintKaisya           '会社コード
        strSQL = strSQL & "  , " & mintMain            'メインキー
        strSQL = strSQL & "  , " & mlngSub            'サブキー
        strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSNAME(lngCount).mstrNM) & "'"             '名称
        strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSNAME(lngCount).mstrNM2) & "'"             '名称2
        strSQL = strSQL & "  , " & mudtSNAME(lngCount).mdecVALUE1             '値１
        strSQL = strSQL & "  , " & mudtSNAME(lngCount).mdecVALUE2             '値２
        strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSNAME(lngCount).mstrKANA) & "'"             'カナ

        strSQL = strSQL & "  , " & Format(Now(), "yyyyMMdd")            '設定年月日
        strSQL = strSQL & "  ,0 "                                                 '変更年月日
        strSQL = strSQL & "  , " & Format(Now(), "yyyyMMdd")                   '更新年月日
        strSQL = strSQL & "  , " & Format(Now(), "HHmmss")                    '更新（変更）時刻
        strSQL = strSQL & "  , " & mudtSNAME(lngCount).mintTNMTNO             '担当者
        strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSNAME(lngCount).mstrPGMID) & "'" 'プログラムＩＤ
        strSQL = strSQL & "  ) "

        FncSName_Insert_Sub = FncSQL_Write_Exec_No(strSQL)
    End Function

    ''' <summary>
    ''' Runs one statement inside the existing mtrnOracle without committing. On error it rolls the
    ''' whole transaction back, logs the SQL and returns False, which undoes every earlier statement
    ''' of that transaction too. After a False return the transaction has already ended, so it
    ''' cannot be committed.
    ''' </summary>
    Public Function FncSQL_Write_Exec_No(ByVal mstrSQL As String) As Boolean

        Dim intRecordsAffect As Integer

        Dim objException As Exception

        Try
            ' 1.BEGIN処理
            ' 2.各種データ処理
            ' 3.コマンドオブジェクト生成
            ' 4.SQL実行
            ' ※COMMITは呼び出し側で行う

            '条件:同一インスタンス内で2)の処理中は3)は実行不可
            '     Transaction中にREADのSELECT以外は実行できない
            '⇒DataReader中にINSERT,UPD以外は実行できない
            '⇒DataReader(READ出来ていない値が残ったまま)でINSERT,UPD不可

            '３．コマンドオブジェクト生成
            mcmdMate.Transaction = mtrnOracle
            With mcmdMate
                .CommandType = CommandType.Text
                .Connection = mcnnMate
                .CommandText = mstrSQL
            End With

            '４．SQL実施
            intRecordsAffect = mcmdMate.ExecuteNonQuery

            FncSQL_Write_Exec_No = True              '正常に終了

        Catch objException
            'ログ出力()
            mtrnOracle.Rollback()

            mobjcommDB.psbログ出力ERR(mstrPGMID, mstrSQL, Nothing)

            FncSQL_Write_Exec_No = False              '異常発生

        End Try

    End Function

    'その他名送信 START

    'その他名送信_Clear
    Public Sub subその他名送信_Clear_All()
        ' Replaces mudtSSNAME with a new array of one default element. After subDataSet this also
        ' ends its sharing with mudtSNAME.
        ReDim mudtSSNAME(0)

    End Sub

    '存在チェック
    '＊＊＊＊⑥＊＊＊＊
    Public Function fncSSNAME_MainCheck() As Boolean
        ' Same lookup as fncSNAME_MainCheck: it also reads SNAME, not SSNAME, looking for the SUB
        ' 0 row of mintMain and storing its NM in mstrSname_Name.
        Dim strSQL As String = ""
        fncSSNAME_MainCheck = False

        strSQL = " SELECT "
        strSQL = strSQL & "  NVL(NM, ' ') "
        strSQL = strSQL & " FROM SNAME "
        strSQL = strSQL & " WHERE "
        strSQL = strSQL & "       KAISYA = " & mintKaisya
        strSQL = strSQL & "   AND MAIN   = " & mintMain
        strSQL = strSQL & "   AND SUB    = 0  "
        mstrSname_Name = ""
        '２）既存チェック
        fncSSNAME_MainCheck = fncSQL_Read_Exec(strSQL)
        If fncSSNAME_MainCheck = True Then
            With drdMate

                If .Read Then
                    mstrSname_Name = .Item(0).ToString
                End If
            End With
        End If

        If drdMate IsNot Nothing Then drdMate.Close()
    End Function

    ''' <summary>
    ''' Same as fncSNAME_SubCheck: True when SNAME has a row with SUB above 0 for mintMain; only
    ''' HasRows is tested.
    ''' </summary>
    Public Function fncSSNAME_SubCheck() As Boolean
        Dim strSQL As String = ""
        fncSSNAME_SubCheck = False

        strSQL = " SELECT "
        strSQL = strSQL & "  NVL(NM, ' ') "
        strSQL = strSQL & " FROM SNAME "
        strSQL = strSQL & " WHERE "
        strSQL = strSQL & "       KAISYA = " & mintKaisya
        strSQL = strSQL & "   AND MAIN   = " & mintMain
        strSQL = strSQL & "   AND SUB    > 0  "

        '２）既存チェック
        fncSSNAME_SubCheck = fncSQL_Read_Exec(strSQL)

        If drdMate IsNot Nothing Then drdMate.Close()
    End Function

    'その他名検索
    '＊＊＊＊⑩＊＊＊＊
    'SNAME SELECT
    Public Function fncSSNAME_Select(ByVal intIndex As Integer) As Boolean
        ' Tells whether SSNAME holds a row for mintKaisya, mintMain and
        ' mudtSSNAME(intIndex).mlngSUB, and leaves drdMate open on the result for the caller to
        ' close. DELFLAG is not in the WHERE, so a row already marked deleted still counts as
        ' present. A failed query returns False, which the builders treat as no row.
        Dim strSQL As String = ""
        fncSSNAME_Select = False

        Dim lngCount As Integer = intIndex

        strSQL = " SELECT "
        strSQL = strSQL & "  NVL(SUB        , 0  ) AS SUB"
        strSQL = strSQL & " ,NVL(NM         ,' ' ) AS NM"
        strSQL = strSQL & " ,NVL(NM2        ,' ' ) AS NM2"
        strSQL = strSQL & " ,NVL(VALUE1     , 0  ) AS VALUE1"
        strSQL = strSQL & " ,NVL(VALUE2     , 0  ) AS VALUE2"
        strSQL = strSQL & " FROM SSNAME "
        strSQL = strSQL & " WHERE "
        strSQL = strSQL & "       KAISYA  = " & mintKaisya
        strSQL = strSQL & "    AND MAIN   = " & mintMain
        strSQL = strSQL & "    AND SUB    = " & mudtSSNAME(lngCount).mlngSUB
        strSQL = strSQL & "  ORDER BY 1, 2 "

        ' The previous reader, if any, is closed first because drdMate is shared.
        If drdMate IsNot Nothing Then drdMate.Close()
        Return fncSQL_Read_Exec(strSQL)

    End Function

    ''' <summary>
    ''' Same steps as fncSQL_Read_Exec: runs the SELECT, leaves drdMate open for the caller, and
    ''' returns True only when there are rows.
    ''' </summary>
    Private Function fncSSQL_Read_Exec(ByVal strSQL As String) As Boolean
        '************************************************************************************
        '説明：   連続？発行時コミット、ロールバック対応
        '         ref：RSCL　clsCSCD010 FncSQL_WRITE_EXC
        '         ADO.NETではonをかけないとエラー
        '         ex) dim test as orace.
        '
        '           ◎option strict を on にした場合はオブジェクト変数の暗黙的な
        '             キャストを許さない。
        '             キャストの変換がすることで避けられる
        '          (test as oracle.xxx)
        '************************************************************************************

        Dim objException As Exception   '①

        '１）ＳＱＬ作成

        Try

            With mcmdMate
                .CommandText = strSQL       '１）
                .Connection = mcnnMate      '２）発行済み接続オブジェクトに関連付き
            End With
            drdMate = mcmdMate.ExecuteReader    '３）レコードセットオブジェクト生成

            If drdMate.HasRows Then

                fncSSQL_Read_Exec = True

            Else
                '２）を実行した結果が０件だった場合
                fncSSQL_Read_Exec = False

            End If


        Catch objException
            'ログ出力()
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL, Nothing)

            fncSSQL_Read_Exec = False

        End Try

    End Function

    '＊＊＊＊⑪＊＊＊＊
    'その他名保留更新コマンドオブジェクト設定処理
    Public Function fncSSNAME_SQLCreate(ByVal intIndex As Integer) As String
        ' Returns the SSNAME statement that marks element intIndex's SUB as present. It is an
        ' UPDATE setting DELFLAG 0 when a row with that SUB exists, otherwise an INSERT with
        ' DELFLAG 0 and the element's text and values. The UPDATE changes only DELFLAG, so the
        ' names and values of an existing row stay as they were. The audit fields come from
        ' element 0.
        Dim strSQL As String = ""
        Dim lngCount As Integer = intIndex

        ' Inside fncCreateTransa this lookup runs under mtrnOracle because the shared command
        ' still carries it. Its reader is closed once ret is known.
        Dim ret As Boolean = fncSSNAME_Select(intIndex)
        If drdMate IsNot Nothing Then drdMate.Close()
        'SSNAME
        '存在する場合：UPDATE文生成
        '存在しない場合：INSERT文生成

        
        If ret Then 'UPDATE文生成
            ' The lookup runs while the batch is still open, on the same connection, so it sees
            ' SSNAME rows written earlier in the same transaction and does not insert a SUB twice.
            strSQL = ""
            strSQL = strSQL & " UPDATE  SSNAME  SET "
            strSQL = strSQL & "  DELFLAG = 0 "
            strSQL = strSQL & "  WHERE "
            strSQL = strSQL & "        KAISYA = " & mintKaisya
            strSQL = strSQL & "    AND MAIN   = " & mintMain
            strSQL = strSQL & "    AND SUB    = " & mudtSSNAME(lngCount).mlngSUB
        Else 'INSERT文生成
            strSQL = ""
            strSQL = strSQL & " INSERT  INTO  SSNAME  ( "
            strSQL = strSQL & "   KAISYA    "                 '会社コード
            strSQL = strSQL & "  ,MAIN      "        'メインキー
            strSQL = strSQL & "  ,SUB       "         'サブキー
            strSQL = strSQL & "  ,NM        "                      '名称
            strSQL = strSQL & "  ,NM2       "       '名称２
            strSQL = strSQL & "  ,VALUE1    "     '値１
            strSQL = strSQL & "  ,VALUE2    "            '値２
            strSQL = strSQL & "  ,KANA      "         'カナ
            strSQL = strSQL & "  ,SETDATE "                  '設定年月日
            strSQL = strSQL & "  ,HENDATE "                  '変更年月日
            strSQL = strSQL & "  ,KOSDATE "              '更新年月日
            strSQL = strSQL & "  ,KOSTIME "              '更新時刻
            strSQL = strSQL & "  ,TNMTNO  "               '担当者
            strSQL = strSQL & "  ,PGMID "                'プログラムＩＤ
            strSQL = strSQL & "  ,DELFLAG "             '削除フラグ
            strSQL = strSQL & "  )  VALUES  ( "

            strSQL = strSQL & "    " & mintKaisya           '会社コード
            strSQL = strSQL & "  , " & mintMain            'メインキー
            strSQL = strSQL & "  , " & mudtSSNAME(lngCount).mlngSUB             'サブキー
            strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSSNAME(lngCount).mstrNM) & "'"             '名称
            strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSSNAME(lngCount).mstrNM2) & "'"             '名称2
            strSQL = strSQL & "  , " & mudtSSNAME(lngCount).mdecVALUE1             '値１
            strSQL = strSQL & "  , " & mudtSSNAME(lngCount).mdecVALUE2             '値２
            strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSSNAME(lngCount).mstrKANA) & "'"             'カナ

            strSQL = strSQL & "  , " & mudtSSNAME(0).mintSETDATE           '設定年月日
            strSQL = strSQL & "  ,0 "                                                 '変更年月日
            strSQL = strSQL & "  , " & mudtSSNAME(0).mintKOSDATE          '更新年月日
            strSQL = strSQL & "  , " & mudtSSNAME(0).mintKOSTIME              '更新（変更）時刻
            strSQL = strSQL & "  , " & mudtSSNAME(0).mintTNMTNO              '担当者
            strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSSNAME(0).mstrPGMID.Trim) & "'" 'プログラムＩＤ
            strSQL = strSQL & "  ,  0  ) "

        End If

        Return strSQL
    End Function

    'その他名保留（削除）コマンドオブジェクト設定処理
    '＊＊＊＊＊＊
    Public Function fncSSNAME_削除(ByVal intIndex As Integer) As String
        ' Returns the SSNAME statement that marks a SUB as deleted: an UPDATE setting DELFLAG 1
        ' when the row exists, otherwise an INSERT of a row with DELFLAG 1, so SSNAME records the
        ' deletion either way. Both statements use mlngSUB_old as the SUB. Without mblnUpdFlag the
        ' lookup uses mlngSUB, so both fields must then hold the same value.
        Dim strSQL As String = ""
        Dim lngCount As Integer = intIndex
        Dim wlngSUB_old As Long

        Dim ret As Boolean 'SELECT結果

        'UPD or INS or DEL のどれかを識別できるキーがない
        '今回はフラグで判断する

        If mudtSSNAME(lngCount).mblnUpdFlag = True Then
            ' fncSSNAME_Select reads mlngSUB, so with mblnUpdFlag the element's current SUB is
            ' saved and mlngSUB_old is put in its place for the lookup. Because subDataSet shares
            ' the array, mudtSNAME sees the swapped value for that time too.
            wlngSUB_old = mudtSSNAME(lngCount).mlngSUB
            'SUBに旧SUBをセットして検索する
            mudtSSNAME(lngCount).mlngSUB = mudtSSNAME(lngCount).mlngSUB_old
        End If

        ' The reader this lookup leaves open is not closed here; fncSSNAME_Select and
        ' fncSSNAME_SQLCreate close drdMate before running their own query.
        ret = Me.fncSSNAME_Select(intIndex)

        If ret = True Then

            strSQL = ""
            strSQL = strSQL & " UPDATE  SSNAME  SET "
            strSQL = strSQL & "  DELFLAG = 1 "                     '削除の時は1
            strSQL = strSQL & "  WHERE "
            strSQL = strSQL & "        KAISYA = " & mintKaisya
            strSQL = strSQL & "    AND MAIN   = " & mintMain
            strSQL = strSQL & "    AND SUB    = " & mudtSSNAME(lngCount).mlngSUB_old

        Else
            'insert文生成

            strSQL = ""
            strSQL = strSQL & " INSERT  INTO  SSNAME  ( "
            strSQL = strSQL & "   KAISYA    "                 '会社コード
            strSQL = strSQL & "  ,MAIN      "        'メインキー
            strSQL = strSQL & "  ,SUB       "         'サブキー
            strSQL = strSQL & "  ,NM        "                      '名称
            strSQL = strSQL & "  ,NM2       "       '名称２
            strSQL = strSQL & "  ,VALUE1    "     '値１
            strSQL = strSQL & "  ,VALUE2    "            '値２
            strSQL = strSQL & "  ,KANA      "         'カナ
            strSQL = strSQL & "  ,SETDATE "                  '設定年月日
            strSQL = strSQL & "  ,HENDATE "                  '変更年月日
            strSQL = strSQL & "  ,KOSDATE "              '更新年月日
            strSQL = strSQL & "  ,KOSTIME "              '更新時刻
            strSQL = strSQL & "  ,TNMTNO  "               '担当者
            strSQL = strSQL & "  ,PGMID "                'プログラムＩＤ
            strSQL = strSQL & "  ,DELFLAG "             '削除フラグ
            strSQL = strSQL & "  )  VALUES  ( "

            strSQL = strSQL & "    " & mintKaisya           '会社コード
            strSQL = strSQL & "  , " & mintMain            'メインキー
            strSQL = strSQL & "  , " & mudtSSNAME(lngCount).mlngSUB_old             'サブキー
            strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSSNAME(lngCount).mstrNM) & "'"             '名称
            strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSSNAME(lngCount).mstrNM2) & "'"             '名称2
            strSQL = strSQL & "  , " & mudtSSNAME(lngCount).mdecVALUE1             '値１
            strSQL = strSQL & "  , " & mudtSSNAME(lngCount).mdecVALUE2             '値２
            strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSSNAME(lngCount).mstrKANA) & "'"             'カナ

            strSQL = strSQL & "  , " & mudtSSNAME(0).mintSETDATE            '設定年月日
            strSQL = strSQL & "  ,0 "                                                 '変更年月日
            strSQL = strSQL & "  , " & mudtSSNAME(0).mintKOSDATE         '更新年月日
            strSQL = strSQL & "  , " & mudtSSNAME(0).mintKOSTIME              '更新（変更）時刻
            strSQL = strSQL & "  , " & mudtSSNAME(0).mintTNMTNO             '担当者
            strSQL = strSQL & "  , '" & fncSQL_Quote(mudtSSNAME(0).mstrPGMID.Trim) & "'" 'プログラムＩＤ
            strSQL = strSQL & "  ,  1  ) "

        End If
        ' Restoring mlngSUB here lets fncSSNAME_SQLCreate, which fncCreateTransa calls next for an
        ' updated element, work on the new SUB.
        If mudtSSNAME(lngCount).mblnUpdFlag = True Then
            'SUBの戻し
            mudtSSNAME(lngCount).mlngSUB = wlngSUB_old
        End If

        Return strSQL
    End Function

    ''' <summary>
    ''' One SNAME or SSNAME row held in memory, plus the flags that steer fncCreateTransa. The
    ''' update builders find a row by mlngSUB_old, while mlngSUB carries the SUB to write, and the
    ''' two differ only when the key changes.
    ''' </summary>
    Public Structure Data

        Public mintKAISYA As Integer

        Public mintMAIN As Integer

        Public mlngSUB As Long

        Public mstrNM As String

        Public mstrNM2 As String

        ''' <summary>
        ''' Both values are Decimal and are concatenated into the SQL text unquoted, so they reach
        ''' the database as numeric literals.
        ''' </summary>
        Public mdecVALUE1 As Decimal

        Public mdecVALUE2 As Decimal

        Public mstrKANA As String

        Public mintSETDATE As Integer

        Public mintHENDATE As Integer

        Public mintKOSDATE As Integer

        Public mintKOSTIME As Integer

        Public mintTNMTNO As Integer

        Public mstrPGMID As String

        Public mblnSkipFlag As Boolean                  'ＳＫＩＰフラグ
        Public mblnNewFlag As Boolean
        ''' <summary>
        ''' In fncCreateTransa's 変更 mode this flag is tested after mblnDelFlag, and fncSSNAME_削除
        ''' also uses it to decide whether to look the row up by mlngSUB_old.
        ''' </summary>
        Public mblnUpdFlag As Boolean
        Public mblnDelFlag As Boolean

        ''' <summary>
        ''' SUB under which the row is currently stored. fncSNAME_変更 uses it in its WHERE clause,
        ''' and fncSSNAME_削除 uses it for both its lookup and its statement.
        ''' </summary>
        Public mlngSUB_old As Long

    End Structure


End Class

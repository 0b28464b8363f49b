Imports System.IO
Imports MySqlConnector

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' テスト共通：各テストの前後に表を空にし、呼び出し側と同じく接続を開いた mclsSNAME を用意する。
''' 準備と確認のＳＱＬは値をパラメータ(@p0, @p1 ...)で渡す。
''' </summary>
Public MustInherit Class TestDB
    Implements IDisposable

    ''' <summary>
    ''' The company for every fixture row and for mobj. Group filters on it too.
    ''' </summary>
    Public Const KAISYA As Integer = 1
    Public Shared ReadOnly strConnection As String = If(Environment.GetEnvironmentVariable("SNAME_CONNECTION"), "Data Source=localhost;Database=sname;User Id=sname;Password=sname")
    ''' <summary>
    ''' The same path mclsCommDB writes to, so LogSince reads the class's own log.
    ''' </summary>
    Private Shared ReadOnly strLogFile As String = Path.Combine(AppContext.BaseDirectory, "clsCommDB.log")

    ''' <summary>
    ''' xUnit builds a new test object for each test, so each test gets its own instance and its own
    ''' connection.
    ''' </summary>
    Protected mobj As New clsSNAME.mclsSNAME
    ''' <summary>
    ''' The log size at the start of the test. LogSince reads only the bytes after it, so lines from
    ''' earlier tests never match.
    ''' </summary>
    Private ReadOnly mlngLogLength As Long

    Protected Sub New()
        ' Tables are emptied before and after each test. With parallel runs disabled above, each
        ' test sees only its own rows.
        EmptyTables()
        mlngLogLength = If(File.Exists(strLogFile), New FileInfo(strLogFile).Length, 0)

        mobj.mcnnMate.ConnectionString = strConnection
        mobj.mcnnMate.Open()
        mobj.mintKaisya = KAISYA
        ' MAIN 12 is the group that Group reads and Entry writes.
        mobj.mintMain = 12
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobj.mcnnMate.Close()
        EmptyTables()
    End Sub

    Private Shared Sub EmptyTables()
        For Each strTable In {"SNAME", "SSNAME", "TENPO", "SITZM", "HACYU"}
            Exec("DELETE FROM " & strTable)
        Next
    End Sub

    Protected Shared Function Query(ByVal strSQL As String, ByVal ParamArray values() As Object) As DataTable
        Dim dtb As New DataTable
        ' Each call uses its own connection, so it sees only committed rows and stays outside
        ' mobj's transaction.
        Using cnn As New MySqlConnection(strConnection)
            cnn.Open()
            Using cmd As New MySqlCommand(strSQL, cnn)
                For i As Integer = 0 To values.Length - 1
                    ' Nothing becomes DBNull, so AddSNAME's optional columns are stored as NULL.
                    cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
                Next
                dtb.Load(cmd.ExecuteReader())
            End Using
        End Using
        Return dtb
    End Function

    Protected Shared Sub Exec(ByVal strSQL As String, ByVal ParamArray values() As Object)
        ' Passing the array to a ParamArray hands it over as is, so @p0 maps to values(0).
        Query(strSQL, values)
    End Sub

    Protected Shared Sub AddSNAME(ByVal intMain As Integer, ByVal lngSub As Long, ByVal strNM As String, Optional ByVal strNM2 As String = Nothing, Optional ByVal objValue1 As Object = Nothing, Optional ByVal objValue2 As Object = Nothing)
        Exec("INSERT INTO SNAME (KAISYA, MAIN, SUB, NM, NM2, VALUE1, VALUE2) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)", KAISYA, intMain, lngSub, strNM, strNM2, objValue1, objValue2)
    End Sub

    ''' <summary>SUB の並びで「SUB:NM」をつないだもの（SNAME または SSNAME の MAIN 12）</summary>
    Protected Shared Function Group(ByVal strTable As String, Optional ByVal strColumn As String = "NM") As String
        ' Always MAIN 12 of KAISYA in SUB order, so the expected strings list SUBs in ascending
        ' order.
        Dim dtb As DataTable = Query("SELECT SUB, " & strColumn & " AS C FROM " & strTable & " WHERE KAISYA = @p0 AND MAIN = @p1 ORDER BY SUB", KAISYA, 12)
        Return String.Join(",", dtb.Rows.Cast(Of DataRow).Select(Function(r) r("SUB").ToString & ":" & r("C").ToString))
    End Function

    ''' <summary>このテストが始まってから clsCommDB のログに書かれた文</summary>
    Protected Function LogSince() As String
        Using fs As New FileStream(strLogFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            ' Skips everything logged before this test. FileShare.ReadWrite lets the read go ahead
            ' while the file may still be open for writing.
            fs.Seek(mlngLogLength, SeekOrigin.Begin)
            Return New StreamReader(fs).ReadToEnd()
        End Using
    End Function

    ''' <summary>MAIN 12 の明細１件（一括保存の監査値は要素0から取られる）</summary>
    Protected Shared Function Entry(ByVal lngSub As Long, ByVal strNM As String) As clsSNAME.mclsSNAME.Data
        Dim udt As New clsSNAME.mclsSNAME.Data
        udt.mintKAISYA = KAISYA
        udt.mintMAIN = 12
        udt.mlngSUB = lngSub
        ' SUB_old equals SUB, so an entry counts as a move only when a test changes it.
        udt.mlngSUB_old = lngSub
        udt.mstrNM = strNM
        udt.mstrNM2 = ""
        udt.mstrKANA = ""
        ' Fixed audit values that the batch tests expect in SETDATE. The single-entry inserts use
        ' today's date instead.
        udt.mintSETDATE = 20261215
        udt.mintKOSDATE = 20261215
        udt.mintKOSTIME = 120000
        udt.mintTNMTNO = 7
        udt.mstrPGMID = "TEST"
        Return udt
    End Function

    Protected Shared Function Today() As Integer
        ' The same yyyyMMdd form as pfcGetSysdate, so the two compare equal unless a test runs
        ' across midnight.
        Return CInt(Format(Now(), "yyyyMMdd"))
    End Function

End Class

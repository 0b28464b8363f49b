Option Explicit On

''' <summary>
''' 共通ＤＢ部品：システム日付の取得とログ出力。ログは実行プログラムのフォルダの clsCommDB.log に追記する。
''' </summary>
Public Class mclsCommDB

    ''' <summary>
    ''' Filled only by pfcGetSysdate, so it reads 0 until the first call.
    ''' </summary>
    Public mintSYSDATE As Integer           'システム日付(yyyyMMdd)
    Public mintSYSDATE_Time As Integer      'システム時刻(HHmmss)

    Private ReadOnly mstrLogFile As String = System.IO.Path.Combine(AppContext.BaseDirectory, "clsCommDB.log")

    'システム日付取得
    Public Function pfcGetSysdate() As Boolean
        ' Both fields are taken from one Now() reading, so the date and the time always belong to
        ' the same instant, even when the call runs just before midnight.
        Dim dtmNow As DateTime = Now()

        mintSYSDATE = CInt(Format(dtmNow, "yyyyMMdd"))
        ' Leading zeros are lost in the Integer, so 09:05:03 is stored as 90503.
        mintSYSDATE_Time = CInt(Format(dtmNow, "HHmmss"))
        pfcGetSysdate = True
    End Function

    'ログ出力
    Public Sub psbログ出力(ByVal strMsg As String)
        ' Each call opens, appends to and closes the file, and AppendAllText creates the file if
        ' it is missing. A failed write throws to the caller. Lines end in LF only.
        System.IO.File.AppendAllText(mstrLogFile, Format(Now(), "yyyy/MM/dd HH:mm:ss") & " " & strMsg & vbLf)
    End Sub

    'ログ出力(エラー)
    Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strSQL As String, ByVal objException As Exception)
        Dim strMsg As String = "ERROR " & strPGMID & " SQL:" & strSQL

        ' A null exception still logs the program ID and the SQL.
        If Not objException Is Nothing Then
            strMsg = strMsg & " " & objException.Message
        End If
        psbログ出力(strMsg)
    End Sub

End Class

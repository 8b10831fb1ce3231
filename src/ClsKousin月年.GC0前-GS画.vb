' GC0前 makes sure that the table named by gTBL has a row for a TUKI, TCD and HCD key, and inserts
' a default row only when none exists. GS画 rewrites the flag columns of the 状況F rows with DIV 'G'
' for the same kind of key, then deletes matching log情報 rows for that month. Both methods build
' SQL by concatenating values into the text. On any failure they throw an exception whose message
' starts with the method name, so they only ever return True. _checkKey is instance state that
' GC0前 overwrites each time it inserts.
Imports System.Data.Odbc

Partial Public Class ClsKousin月年

    ''' <summary>
    ''' Keeps the last key that GC0前 composed, so it persists between calls on the same instance.
    ''' </summary>
    Dim _checkKey As String

    Public Function GC0前(ByVal gTBL As String, ByVal gNENDO As Date, ByVal gTUKI As Date,
                           ByVal gTCD As Integer, ByVal gHCD As Integer) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim sSQL As String
        Dim rtn As Boolean = False

        sSQL = "select "
        sSQL &= " tb1.TUKI as tb1_TUKI"
        sSQL &= ",tb1.TCD  as tb1_TCD"
        sSQL &= ",tb1.HCD  as tb1_HCD"

        ' gTBL goes straight into FROM and INTO, so it must name a table that has these key
        ' columns.
        sSQL &= " from " & gTBL & " as tb1"
        ' Dates use VB's default Date-to-String conversion, so their text follows the current
        ' culture.
        sSQL &= " where tb1.TUKI = '" & gTUKI & "' and tb1.TCD =" & gTCD & " And tb1.HCD = " & gHCD
        sSQL &= ";"

        Try
            reader = _database.ExecuteSql2(sSQL)

            ' NENDO is not part of this lookup, so a row with the same TUKI, TCD and HCD under
            ' another NENDO still blocks the insert.
            If reader.HasRows = False Then

                ' The key is a 4-digit year, a 6-digit year-month, TCD padded to 2 digits, HCD
                ' padded to 3 digits and then "00", giving 17 characters; TCD 3 and HCD 12 give
                ' "03" and "012", and values wider than the padding make the key longer.
                _checkKey = gNENDO.ToString("yyyy") & gTUKI.ToString("yyyyMM") & Format(gTCD, "00") & Format(gHCD, "000") & "00"

                sSQL = "insert into " & gTBL & "("
                sSQL &= "  NENDO"
                sSQL &= " ,TUKI"
                sSQL &= " ,TCD"
                sSQL &= " ,HCD"
                sSQL &= " ,DIV"
                sSQL &= " ,CHKKEY"
                ' This test is repeated in the values list below; both must name the same tables
                ' or the column and value counts no longer match.
                If gTBL = "GETUC0" Or gTBL = "GETUC0_AK" Then
                    sSQL &= " ,MSG101"
                    sSQL &= " ,MSG102"
                    sSQL &= " ,MSG103"
                    sSQL &= " ,MSG201"
                    sSQL &= " ,MSG202"
                    sSQL &= " ,MSG203"
                    sSQL &= " ,MSG301"
                    sSQL &= " ,MSG302"
                    sSQL &= " ,MSG303"
                End If
                sSQL &= " ,SEL"
                sSQL &= " ,CDATE"
                sSQL &= " ,FDATE"
                sSQL &= ")"

                sSQL &= " values("
                sSQL &= " '" & gNENDO & "'"
                sSQL &= ",'" & gTUKI & "'"
                sSQL &= "," & gTCD
                sSQL &= "," & gHCD
                sSQL &= "," & 0
                sSQL &= ",'" & _checkKey & "'"
                If gTBL = "GETUC0" Or gTBL = "GETUC0_AK" Then
                    sSQL &= ",''"
                    sSQL &= ",''"
                    sSQL &= ",''"
                    sSQL &= ",''"
                    sSQL &= ",''"
                    sSQL &= ",''"
                    sSQL &= ",''"
                    sSQL &= ",''"
                    sSQL &= ",''"
                End If
                sSQL &= "," & 0
                ' CDATE holds today's date as yyyy/MM/dd text, and FDATE starts as null.
                sSQL &= ",'" & Now.ToString("yyyy/MM/dd") & "'"
                sSQL &= ",null"
                sSQL &= ");"

                _database.ExecuteSql(sSQL)
            End If
            rtn = True
        Catch ex As Exception
            Throw New Exception("GC0前 " & ex.Message, ex)
        Finally
            ' Disposes the reader on both the success and the failure path.
            If reader IsNot Nothing Then reader.Dispose()
        End Try

        Return rtn

    End Function

    Public Function GS画(ByVal gTUKI As Date,
                          ByVal gTCD As Integer, ByVal gHCD As Integer,
                          ByVal gFLG As Integer) As Boolean

        Dim objCmd As OdbcDataReader = Nothing
        Dim strSQL As String
        Dim rtn As Boolean = False
        Dim iRet As Integer

        strSQL = ""
        strSQL &= " SELECT * FROM 状況F as t1"
        ' Only rows with DIV 'G' are selected, so only those rows are updated.
        strSQL &= "  WHERE TUKI = '" & gTUKI & "' AND TCD=" & gTCD & " AND HCD=" & gHCD & " AND t1.DIV='G';"

        Try
            objCmd = _database.ExecuteSql2(strSQL)
            If objCmd.HasRows Then
                Do While objCmd.Read
                    strSQL = ""
                    strSQL &= "UPDATE 状況F"
                    strSQL &= "   SET 更新F = "
                    ' A flag that is already 1 stays 1, and any other value becomes gFLG: 0 with
                    ' gFLG 1 gives 1, while 1 with gFLG 0 stays 1.
                    If objCmd("更新F") = 1 Then
                        strSQL &= objCmd("更新F")
                    Else
                        strSQL &= gFLG
                    End If

                    strSQL &= "   ,ﾁｪｯｸF = "
                    If objCmd("ﾁｪｯｸF") = 1 Then
                        strSQL &= objCmd("ﾁｪｯｸF")
                    Else
                        strSQL &= gFLG
                    End If

                    ' Sets the first two stage flags, resets the later ones and clears the check,
                    ' print and report timestamps.
                    strSQL &= "      ,前処理F = 1"
                    strSQL &= "      ,画面F   = 1"
                    strSQL &= "      ,印刷F   = 0"
                    strSQL &= "      ,集計F   = 0"
                    strSQL &= "      ,ﾌﾛｯﾋﾟｨF = 0"
                    strSQL &= "      ,完了F   = 0"

                    strSQL &= "      ,ﾁｪｯｸ日付 = Null"
                    strSQL &= "      ,ﾁｪｯｸ時間 = Null"

                    strSQL &= "      ,印刷日付 = Null"
                    strSQL &= "      ,印刷時間 = Null"

                    strSQL &= "      ,報告日付 = Null"
                    strSQL &= "      ,報告時間 = Null"

                    ' Matches on the row's own key values, so each UPDATE targets exactly the row
                    ' just read.
                    strSQL &= " WHERE TUKI = '" & objCmd("TUKI") & "'"
                    strSQL &= "   AND TCD  = " & objCmd("TCD")
                    strSQL &= "   AND HCD  = " & objCmd("HCD")
                    strSQL &= "   AND DIV  = '" & objCmd("DIV") & "'"

                    ' The returned count is stored in iRet but never checked.
                    iRet = _database.ExecuteSql5(strSQL)
                Loop
            End If
            objCmd.Dispose()

            'log情報です
            strSQL = "Delete From log情報 Where TUKI ='" & gTUKI & "' And 業務 = '事業月報' And 動作内容 = '県への報告（成功）';"
            ' Runs even when no 状況F row matched, and it filters only on TUKI, not on TCD or HCD.
            _database.ExecuteSql5(strSQL)
            rtn = True

        Catch ex As Exception
            Throw New Exception("GS画 " & ex.Message, ex)
        Finally
            If objCmd IsNot Nothing Then objCmd.Dispose()
        End Try

        Return rtn

    End Function

End Class

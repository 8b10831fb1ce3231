Imports System.Data.Odbc
Imports System.Linq
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Drawing.Printing

Partial Public Class TanClass
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared by every TanClass method in both files. TN更新 and the TNSJ methods call Connect on it
    ''' themselves and call Disconnect and Dispose in Finally, while Exist and GetWarekiYM use it as
    ''' they find it.
    ''' </summary>
    Private _database As New OdbcDatabase

    ' *************************************************************
    '*　機能：地単有無表　退職振替フラグ更新
    '*　引数：１）年度
    '*　　　：２）地単コード
    '*　　　：３）保険者コード
    '*　戻値：０）正常：True  , 異常：False
    '*　備考：
    '*************************************************************
    Public Function TN更新(ByVal gNENDO As Date, ByVal gTCD As Integer, ByVal gHCD As Integer) As Boolean
        Dim strSQL As String = ""
        ' Stays Nothing until the select runs. If Connect fails, the Catch is reached without a
        ' reader.
        Dim odReader As OdbcDataReader = Nothing

        Try

            ''---------------------------------------------------------------
            '' 地単有無表から、対象年度のデータを取得
            ''---------------------------------------------------------------
            strSQL = "select "                                    ' ＳＱＬ文
            ' Only the three key columns are read, aliased with a tb1_ prefix, and the loop below
            ' reads each value through those aliases.
            strSQL += " tb1.NENDO as tb1_NENDO"                 '年度
            strSQL += ",tb1.TCD as tb1_TCD"                     '地単コード
            strSQL += ",tb1.HCD as tb1_HCD"                     '保険者コード
            strSQL += " from 地単有無表 as tb1"
            ' gNENDO is a Date turned into quoted text by VB's implicit conversion. The DIV = 2
            ' filter picks the row whose flags are rebuilt.
            strSQL += " where tb1.NENDO ='" & gNENDO & "' and tb1.TCD = " & gTCD & " and tb1.HCD = " & gHCD & " and tb1.DIV = 2"
            strSQL += ";"

            ' Every Exist call in the loop goes through _database without connecting, so it
            ' depends on this Connect having run first.
            _database.Connect("kokuho")

            ' The returned reader stays open for the whole loop while updates and Exist queries
            ' run beside it.
            odReader = _database.ExecuteSql2(strSQL, -1)

            ' When the year, program and insurer have no DIV = 2 row, nothing is written and the
            ' function still returns True.
            If odReader.HasRows Then

                '-------------------------------------------------------------------------------------------
                ' データを読み込み、退職振替の有無からフラグを設定して地単有無表を更新
                '-------------------------------------------------------------------------------------------
                Do While odReader.Read()

                    ' Reset for every row, so TOTAL03 counts only this row's flags set to 1 and
                    ' stays between 0 and 18.
                    Dim TOTAL As Integer = 0

                    ' strSQL is reused: the select text is no longer needed once the reader is
                    ' open, and the update is rebuilt from scratch for each row.
                    strSQL = " UPDATE 地単有無表"
                    strSQL += " SET "
                    ' Flags 01 to 18 follow KBN 1 to 3 and DIV 0 to 5 in order, so the number is
                    ' (KBN - 1) * 6 + DIV + 1. For example, KBN 2 with DIV 3 gives 10, which is
                    ' FLG0310.
                    strSQL += " FLG0301 = "
                    ' This DIV is the 退職振替 division, 0 to 5, and is separate from the DIV = 2 that
                    ' picks the 地単有無表 row. A True result from Exist writes 1 and adds one to
                    ' TOTAL.
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 1 And DIV = 0") Then
                        ' The colon puts two statements on one line, so the digit written and the
                        ' TOTAL count always change together.
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL += ",FLG0302 = "
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 1 And DIV = 1") Then
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL += ",FLG0303 = "
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 1 And DIV = 2") Then
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL += ",FLG0304 = "
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 1 And DIV = 3") Then
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL += ",FLG0305 = "
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 1 And DIV = 4") Then
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL += ",FLG0306 = "
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 1 And DIV = 5") Then
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    ' KBN moves from 1 to 2 here, and DIV starts again at 0.
                    strSQL += ",FLG0307 = "
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 2 And DIV = 0") Then
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL += ",FLG0308 = "
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 2 And DIV = 1") Then
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL += ",FLG0309 = "
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 2 And DIV = 2") Then
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL += ",FLG0310 = "
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 2 And DIV = 3") Then
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL += ",FLG0311 = "
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 2 And DIV = 4") Then
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL += ",FLG0312 = "
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 2 And DIV = 5") Then
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    ' KBN moves from 2 to 3 here, and DIV starts again at 0.
                    strSQL += ",FLG0313 = "
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 3 And DIV = 0") Then
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL += ",FLG0314 = "
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 3 And DIV = 1") Then
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL += ",FLG0315 = "
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 3 And DIV = 2") Then
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL += ",FLG0316 = "
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 3 And DIV = 3") Then
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL += ",FLG0317 = "
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 3 And DIV = 4") Then
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    strSQL += ",FLG0318 = "
                    If Exist(1, "退職振替", "HCD" _
                             , "NENDO = '" & odReader("tb1_NENDO") & "' And TCD = " & odReader("tb1_TCD") & " And HCD = " & odReader("tb1_HCD") & " And KBN = 3 And DIV = 5") Then
                        strSQL = strSQL & "1" : TOTAL = TOTAL + 1
                    Else
                        strSQL = strSQL & "0"
                    End If

                    ' The two spare flags are always cleared and never counted in TOTAL03.
                    strSQL += "   ,FLG0319 = 0"
                    strSQL += "   ,FLG0320 = 0"

                    ' For example, if only KBN 1 with DIV 0 and KBN 3 with DIV 5 are found,
                    ' FLG0301 and FLG0318 become 1 and TOTAL03 becomes 2.
                    strSQL += "   ,TOTAL03  = " & CStr(TOTAL)

                    ' Keyed on the values read from this row, with the same DIV = 2 filter as the
                    ' select, so only the row that was just checked is updated.
                    strSQL += " WHERE NENDO  ='" & odReader("tb1_NENDO") & "'"
                    ' NENDO is written back as quoted text taken from the reader, while TCD and
                    ' HCD are written as unquoted numbers.
                    strSQL += "   AND TCD   = " & odReader("tb1_TCD")
                    strSQL += "   AND HCD   = " & odReader("tb1_HCD")
                    strSQL += "   AND DIV   = " & "2"
                    strSQL += ";"

                    ' The update runs while the reader is still open on the same connection, one
                    ' statement for each row that was read.
                    _database.ExecuteSql5(strSQL, -1)

                Loop

            End If
            ' Reached only after the loop has finished, once every row's update has run.
            odReader.Dispose()

        Catch ex As Exception
            ' The method name is put in front of the message, and the original error is kept as
            ' the inner exception.
            Throw New Exception("TN更新 " & ex.Message, ex)

        Finally
            ' Runs on both success and failure, so the connection opened above is always closed
            ' after one call.
            _database.Disconnect()
            ' Dispose follows Disconnect on the shared field, and the next call to any method here
            ' starts again with its own Connect.
            _database.Dispose()
        End Try

        ' Failures come out as exceptions, so True here means the run finished, whether or not any
        ' row was found. The method never returns False.
        Return True
    End Function


End Class

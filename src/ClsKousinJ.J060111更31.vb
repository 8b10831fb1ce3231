' Rebuilds the JISY07WK work table from JISY08F31 for the current fiscal year and prefecture. The
' table is emptied, matching source rows are read, and one row is inserted per source row. Rows at
' DIV 1 to 18 are paired with the row whose DIV is 18 higher, and figures from both halves are
' summed into the one output row. The summed figures come from Refer2 lookups on JISY08KF731 for
' KBN 7311, 7312 and 7313, plus a sort key. FiscalYear, PrefectureNumber and InsurerNumber must be
' set on the class before the call.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "更新"
    ''' -------------------------------------------------------------------------------
    ''' <summary>
    ''' J060111更31 : 国保集計表　国保－受診件数・費用額(中分類)国保
    ''' </summary>
    ''' -------------------------------------------------------------------------------
    Public Function J060111更31(gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block disposes only a reader that was actually opened.
        Dim dr As OdbcDataReader = Nothing
        ' Becomes True only after every row is inserted, and any failure is rethrown, so the
        ' method either returns True or throws.
        Dim ret As Boolean = False
        ' The delete runs before the Try, so a failure here surfaces without the method-name
        ' prefix added in the Catch.
        _database.ExecuteSql("Delete From JISY07WK")       '集計表のワークテーブル
        Dim genSql As String = "select "
        genSql &= " tb1.NENDO as tb1_NENDO"                  '年度
        genSql &= ",tb1.TUKI as tb1_TUKI"                    '月
        genSql &= ",tb1.TCD as tb1_TCD"                      '都道府県番号
        genSql &= ",tb1.HCD as tb1_HCD"                      '保険者番号
        genSql &= ",tb1.DIV as tb1_DIV"                      '表内番号
        genSql &= ",tb1.CHKKEY as tb1_CHKKEY"                '照会番号
        genSql &= ",tb1.J0001 as tb1_J0001"                  '性別
        genSql &= ",tb1.J0002 as tb1_J0002"                  '診療種別
        genSql &= ",tb1.J0003 as tb1_J0003"                  '本人家族
        genSql &= ",tb1.J0004 as tb1_J0004"                  '年代
        genSql &= ",tb1.J0010 as tb1_J0010"                  '分類コード１７(療養の給付)
        genSql &= ",tb1.J0017 as tb1_J0017"                  '分類コード１７(療養－訪問看護療養)
        genSql &= ",tb1.J0011 as tb1_J0011"                  '日数
        genSql &= ",tb1.J0014 as tb1_J0014"                  '金額２
        genSql &= " from JISY08F31 as tb1"
        ' FiscalYear is compared as quoted text, while the prefecture and insurer numbers are
        ' embedded as bare numbers.
        genSql &= "  where tb1.NENDO =  " & "'" & FiscalYear & "'"
        genSql &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        genSql &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   "  ' 2014/07/09 指定保険者以外の同一都道府県内の国保以外の表示を追加 修正　順不同で出力する（先頭表示が必要）
        ' gikbn1 is written as a literal, so each branch becomes a constant test. With 0, only the
        ' configured insurer's rows are kept. With 1, only insurers whose master row has SEL = 1
        ' are kept. With 2, both "2 = 0" and "2= 1" are false, so nothing matches.
        genSql &= gikbn1.ToString & " = 0)"
        genSql &= " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   "
        genSql &= gikbn1.ToString & "= 1))"
        genSql &= "  and  tb1.J0010<>''"                                  '分類コード
        genSql &= "  and  tb1.HCD between 300 and 887"                    '保険者番号
        genSql &= "  and  tb1.DIV between 01 and 18"                      '表内番号
        genSql &= "  and  (tb1.J0011<>0" '日数
        ' A row is kept when its own J0011 is nonzero or when the paired row's J0011 is nonzero.
        ' For DIV 5 the paired row is the one at DIV 23.
        genSql &= "  or  ( (select J0011 from JISY08F31 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+18) <>0))" '入院食事療養日数
        genSql &= " "
        Try
            dr = _database.ExecuteSql2(genSql)
            ' When no rows match, the work table stays empty and the method still returns True.
            If dr.HasRows Then
                While dr.Read
                    Dim strSql As String = "insert into JISY07WK("
                    strSql &= "  NENDO"                                      '年度
                    strSql &= " ,TUKI"                                       '月
                    strSql &= " ,TCD"                                        '都道府県番号
                    strSql &= " ,HCD"                                        '保険者番号
                    strSql &= " ,DIV"                                        '表内番号
                    strSql &= " ,CHKKEY"                                     '照会番号
                    strSql &= " ,J0001"                                      '性別
                    strSql &= " ,J0002"                                      '診療種別
                    strSql &= " ,J0003"                                      '本人家族
                    strSql &= " ,J0004"                                      '年代
                    strSql &= " ,J0040"                                      '分類コード(入院)
                    strSql &= " ,J0041"                                      '分類コード(入院外)
                    strSql &= " ,J0042"                                      '分類コード(訪問看護)
                    strSql &= " ,J0044"                                      '算定対象(入院)
                    strSql &= " ,J0045"                                      '算定対象(入院外)
                    strSql &= " ,J0341"                                      '算定対象(入院食事療養)
                    strSql &= " ,J0345"                                      '算定対象(入院外食事療養)
                    strSql &= " ,J0641"                                      '算定対象(入院生活療養)
                    strSql &= " ,J0645"                                      '算定対象(入院外生活療養)
                    strSql &= " ,J0041SORT"                                  'ソートキー
                    strSql &= ")"
                    strSql &= " values("
                    ' Values are positional, so this list must keep the order of the 20 columns
                    ' above. By that order, the J0010 value lands in J0040.
                    strSql &= " '" & dr("tb1_NENDO") & "'"      '年度
                    ' A null month is written as SQL null rather than an empty quoted string.
                    strSql &= "," & IIf(IsDBNull(dr("tb1_TUKI")), "null", "'" & dr("tb1_TUKI") & "'") '月
                    strSql &= "," & dr("tb1_TCD").ToString        '都道府県番号
                    strSql &= "," & dr("tb1_HCD").ToString        '保険者番号
                    strSql &= ",'" & dr("tb1_DIV") & "'"                      '表内番号
                    ' Single quotes inside these text fields are doubled so each literal stays
                    ' intact within the statement.
                    strSql &= ",'" & dr("tb1_CHKKEY").ToString.Replace("'", "''") & "'"      '照会番号
                    strSql &= ",'" & dr("tb1_J0001").ToString.Replace("'", "''") & "'"      '性別
                    strSql &= ",'" & dr("tb1_J0002").ToString.Replace("'", "''") & "'"      '診療種別
                    strSql &= ",'" & dr("tb1_J0003").ToString.Replace("'", "''") & "'"      '本人家族
                    strSql &= ",'" & dr("tb1_J0004").ToString.Replace("'", "''") & "'"      '年代
                    strSql &= ",'" & dr("tb1_J0010").ToString.Replace("'", "''") & "'"      '分類コード(入院)
                    ' Because + binds tighter than &, the two Refer2 results and 0 are summed
                    ' before being appended. The second lookup uses DIV plus 18, so for DIV 5 the
                    ' lookups are for DIV 5 and DIV 23, and J0041 gets both KBN 7311 lookups
                    ' combined.
                    strSql &= "," & _
                        Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") & " And " & "KBN" & " = " & "'7311'", "") + _
                        Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") + 18 & " And " & "KBN" & " = " & "'7311'", "") + 0        '分類コード(入院外)
                    strSql &= ",0"                                                     '分類コード(訪問看護)
                    ' J0017 plus 0 is written into J0044 as a quoted value.
                    strSql &= ",'" & dr("tb1_J0017") + 0 & "'"                 '算定対象(入院)
                    strSql &= ",0"                                                     '算定対象(入院外)
                    ' This uses the same DIV and DIV+18 pairing for KBN 7312, and the result goes
                    ' into J0341.
                    strSql &= "," & _
                        Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") & " And " & "KBN" & " = " & "'7312'", "") + _
                        Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") + 18 & " And " & "KBN" & " = " & "'7312'", "") + 0      '算定対象(入院食事療養)
                    strSql &= ",0"                                                  '算定対象(入院外食事療養)
                    ' This uses the same pairing for KBN 7313, and the result goes into J0641.
                    strSql &= "," & _
                        Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") & " And " & "KBN" & " = " & "'7313'", "") + _
                        Refer2("JISY08KF731", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") + 18 & " And " & "KBN" & " = " & "'7313'", "") + 0     '算定対象(入院生活療養)
                    strSql &= ",0"                                                '算定対象(入院外生活療養)
                    ' The arithmetic runs before concatenation. With J0011 = 10, J0014 = 4 and a
                    ' Refer2 result of 3 for the DIV+18 row of JISY08F31, J0041SORT receives 9.
                    strSql &= "," & dr("tb1_J0011") - dr("tb1_J0014") + _
                        Refer2("JISY08F31", "J0011-J0014", "NENDO = '" & dr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") + 18, "") + 0                     'ソートキー
                    strSql &= ");"
                    ' Each source row is inserted by its own statement while the reader is still
                    ' open.
                    _database.ExecuteSql(strSql)
                End While
            End If
            ret = True
        Catch ex As Exception
            ' Failures are wrapped with the method name, and the original is kept as the inner
            ' exception.
            Throw New Exception("J060111更31 " & ex.Message, ex)
        Finally
            ' This runs on both success and failure, so the reader is released either way.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        Return ret
    End Function

#End Region

End Class

' Copies insurer figures from JISY08F21B into the work table JISY07WK, then spreads each work row
' into numbered columns of JISY07001B. J06006更21 empties JISY07WK and inserts one row per matching
' source row. J06006更13 joins JISY07WK back to JISY07001B on NENDO, TCD and HCD and issues one
' UPDATE per joined pair. Both methods read the shared FiscalYear, PrefectureNumber and
' InsurerNumber and take the same gikbn1 switch, so J06006更21 must run before J06006更13 with the
' same values for the updates to find anything. Each method either returns True or throws an
' exception whose message starts with its own name.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    '20170316 名前検索画面から処理結果一覧画面へ表示するパラメータ

    ''' <summary>
    ''' 保険者別・県毎共通処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Function J06006更13(gikbn1 As Integer) As Boolean

        ' The reader is declared outside Try so that Finally can dispose it on every path; it
        ' stays Nothing if the query itself throws.
        Dim dr As OdbcDataReader = Nothing

        ' The result stays False until the loop finishes, and every failure is rethrown in Catch,
        ' so a caller gets True or an exception, never False.
        J06006更13 = False
        Dim strSQL As String = ""

        ' The loop reads only tb1_PKSEQ and the tb2 columns; the tb1 names listed here follow the
        ' target pattern of each field followed by a two-digit suffix from 01 to 15.
        strSQL = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J100101 as tb1_J100101"
        strSQL &= ",tb1.J100102 as tb1_J100102"
        strSQL &= ",tb1.J100103 as tb1_J100103"
        strSQL &= ",tb1.J100104 as tb1_J100104"
        strSQL &= ",tb1.J100105 as tb1_J100105"
        strSQL &= ",tb1.J100106 as tb1_J100106"
        strSQL &= ",tb1.J100107 as tb1_J100107"
        strSQL &= ",tb1.J100108 as tb1_J100108"
        strSQL &= ",tb1.J100109 as tb1_J100109"
        strSQL &= ",tb1.J100110 as tb1_J100110"
        strSQL &= ",tb1.J100111 as tb1_J100111"
        strSQL &= ",tb1.J100112 as tb1_J100112"
        strSQL &= ",tb1.J100113 as tb1_J100113"
        strSQL &= ",tb1.J100114 as tb1_J100114"
        strSQL &= ",tb1.J100115 as tb1_J100115"
        strSQL &= ",tb1.J100201 as tb1_J100201"
        strSQL &= ",tb1.J100202 as tb1_J100202"
        strSQL &= ",tb1.J100203 as tb1_J100203"
        strSQL &= ",tb1.J100204 as tb1_J100204"
        strSQL &= ",tb1.J100205 as tb1_J100205"
        strSQL &= ",tb1.J100206 as tb1_J100206"
        strSQL &= ",tb1.J100207 as tb1_J100207"
        strSQL &= ",tb1.J100208 as tb1_J100208"
        strSQL &= ",tb1.J100209 as tb1_J100209"
        strSQL &= ",tb1.J100210 as tb1_J100210"
        strSQL &= ",tb1.J100211 as tb1_J100211"
        strSQL &= ",tb1.J100212 as tb1_J100212"
        strSQL &= ",tb1.J100213 as tb1_J100213"
        strSQL &= ",tb1.J100214 as tb1_J100214"
        strSQL &= ",tb1.J100215 as tb1_J100215"
        strSQL &= ",tb1.J100301 as tb1_J100301"
        strSQL &= ",tb1.J100302 as tb1_J100302"
        strSQL &= ",tb1.J100303 as tb1_J100303"
        strSQL &= ",tb1.J100304 as tb1_J100304"
        strSQL &= ",tb1.J100305 as tb1_J100305"
        strSQL &= ",tb1.J100306 as tb1_J100306"
        strSQL &= ",tb1.J100307 as tb1_J100307"
        strSQL &= ",tb1.J100308 as tb1_J100308"
        strSQL &= ",tb1.J100309 as tb1_J100309"
        strSQL &= ",tb1.J100310 as tb1_J100310"
        strSQL &= ",tb1.J100311 as tb1_J100311"
        strSQL &= ",tb1.J100312 as tb1_J100312"
        strSQL &= ",tb1.J100313 as tb1_J100313"
        strSQL &= ",tb1.J100314 as tb1_J100314"
        strSQL &= ",tb1.J100315 as tb1_J100315"
        strSQL &= ",tb1.J100401 as tb1_J100401"
        strSQL &= ",tb1.J100402 as tb1_J100402"
        strSQL &= ",tb1.J100403 as tb1_J100403"
        strSQL &= ",tb1.J100404 as tb1_J100404"
        strSQL &= ",tb1.J100405 as tb1_J100405"
        strSQL &= ",tb1.J100406 as tb1_J100406"
        strSQL &= ",tb1.J100407 as tb1_J100407"
        strSQL &= ",tb1.J100408 as tb1_J100408"
        strSQL &= ",tb1.J100409 as tb1_J100409"
        strSQL &= ",tb1.J100410 as tb1_J100410"
        strSQL &= ",tb1.J100411 as tb1_J100411"
        strSQL &= ",tb1.J100412 as tb1_J100412"
        strSQL &= ",tb1.J100413 as tb1_J100413"
        strSQL &= ",tb1.J100414 as tb1_J100414"
        strSQL &= ",tb1.J100415 as tb1_J100415"
        strSQL &= ",tb1.J104001 as tb1_J104001"
        strSQL &= ",tb1.J104002 as tb1_J104002"
        strSQL &= ",tb1.J104003 as tb1_J104003"
        strSQL &= ",tb1.J104004 as tb1_J104004"
        strSQL &= ",tb1.J104005 as tb1_J104005"
        strSQL &= ",tb1.J104006 as tb1_J104006"
        strSQL &= ",tb1.J104007 as tb1_J104007"
        strSQL &= ",tb1.J104008 as tb1_J104008"
        strSQL &= ",tb1.J104009 as tb1_J104009"
        strSQL &= ",tb1.J104010 as tb1_J104010"
        strSQL &= ",tb1.J104011 as tb1_J104011"
        strSQL &= ",tb1.J104012 as tb1_J104012"
        strSQL &= ",tb1.J104013 as tb1_J104013"
        strSQL &= ",tb1.J104014 as tb1_J104014"
        strSQL &= ",tb1.J104015 as tb1_J104015"
        strSQL &= ",tb1.J104101 as tb1_J104101"
        strSQL &= ",tb1.J104102 as tb1_J104102"
        strSQL &= ",tb1.J104103 as tb1_J104103"
        strSQL &= ",tb1.J104104 as tb1_J104104"
        strSQL &= ",tb1.J104105 as tb1_J104105"
        strSQL &= ",tb1.J104106 as tb1_J104106"
        strSQL &= ",tb1.J104107 as tb1_J104107"
        strSQL &= ",tb1.J104108 as tb1_J104108"
        strSQL &= ",tb1.J104109 as tb1_J104109"
        strSQL &= ",tb1.J104110 as tb1_J104110"
        strSQL &= ",tb1.J104111 as tb1_J104111"
        strSQL &= ",tb1.J104112 as tb1_J104112"
        strSQL &= ",tb1.J104113 as tb1_J104113"
        strSQL &= ",tb1.J104114 as tb1_J104114"
        strSQL &= ",tb1.J104115 as tb1_J104115"
        strSQL &= ",tb1.J104401 as tb1_J104401"
        strSQL &= ",tb1.J104402 as tb1_J104402"
        strSQL &= ",tb1.J104403 as tb1_J104403"
        strSQL &= ",tb1.J104404 as tb1_J104404"
        strSQL &= ",tb1.J104405 as tb1_J104405"
        strSQL &= ",tb1.J104406 as tb1_J104406"
        strSQL &= ",tb1.J104407 as tb1_J104407"
        strSQL &= ",tb1.J104408 as tb1_J104408"
        strSQL &= ",tb1.J104409 as tb1_J104409"
        strSQL &= ",tb1.J104410 as tb1_J104410"
        strSQL &= ",tb1.J104411 as tb1_J104411"
        strSQL &= ",tb1.J104412 as tb1_J104412"
        strSQL &= ",tb1.J104413 as tb1_J104413"
        strSQL &= ",tb1.J104414 as tb1_J104414"
        strSQL &= ",tb1.J104415 as tb1_J104415"
        strSQL &= ",tb1.J104501 as tb1_J104501"
        strSQL &= ",tb1.J104502 as tb1_J104502"
        strSQL &= ",tb1.J104503 as tb1_J104503"
        strSQL &= ",tb1.J104504 as tb1_J104504"
        strSQL &= ",tb1.J104505 as tb1_J104505"
        strSQL &= ",tb1.J104506 as tb1_J104506"
        strSQL &= ",tb1.J104507 as tb1_J104507"
        strSQL &= ",tb1.J104508 as tb1_J104508"
        strSQL &= ",tb1.J104509 as tb1_J104509"
        strSQL &= ",tb1.J104510 as tb1_J104510"
        strSQL &= ",tb1.J104511 as tb1_J104511"
        strSQL &= ",tb1.J104512 as tb1_J104512"
        strSQL &= ",tb1.J104513 as tb1_J104513"
        strSQL &= ",tb1.J104514 as tb1_J104514"
        strSQL &= ",tb1.J104515 as tb1_J104515"
        strSQL &= ",tb2.DIV as tb2_DIV"
        strSQL &= ",tb2.J0001 as tb2_J0001"
        strSQL &= ",tb2.J0002 as tb2_J0002"
        strSQL &= ",tb2.J0003 as tb2_J0003"
        strSQL &= ",tb2.J0004 as tb2_J0004"
        strSQL &= ",tb2.J0040 as tb2_J0040"
        strSQL &= ",tb2.J0041 as tb2_J0041"
        strSQL &= ",tb2.J0044 as tb2_J0044"
        strSQL &= " from JISY07001B as tb1"
        ' The join ignores DIV, so each JISY07001B row of an insurer pairs with every work row of
        ' that insurer. For example, work rows with DIV 1 and 2 give two updates to the same
        ' PKSEQ, one filling the 01 columns and one filling the 02 columns.
        strSQL &= " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' With gikbn1 = 0 only the insurer InsurerNumber matches; with gikbn1 = 1 every insurer of
        ' the prefecture whose 保険者マスタ row has SEL = 1 matches; any other value matches no rows.
        ' DIV <= 15 keeps the suffix inside the 01 to 15 range listed above and drops work rows 16
        ' to 18.
        strSQL &= " " & " where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " & " " & " and  HCD = tb1.HCD)  = 1 " & " " & " and " & "  " & gikbn1.ToString & "= 1)) and  tb1.NENDO = tb2.NENDO " & " " & " and  tb1.TCD = tb2.TCD " & " " & " and  tb1.HCD = tb2.HCD " & " " & " and  tb2.DIV <= 15"
        Try

            dr = _database.ExecuteSql2(strSQL)
            If dr.HasRows Then
                While dr.Read
                    ' DIV formatted with "d2" becomes the column suffix, so DIV 3 targets J100103,
                    ' J104003, J104503 and so on.
                    Dim D As Integer = dr("tb2_DIV")
                    'Update 内容作成
                    strSQL = "UPDATE JISY07001B SET "
                    ' Text fields are quoted and passed through EscapeLiteral, while J0041 and
                    ' J0044 below are written as bare numbers.
                    strSQL += (" J1001" & D.ToString("d2") & "='" + EscapeLiteral(dr("tb2_J0001")) + "'")
                    strSQL += (",J1002" & D.ToString("d2") & "='" + EscapeLiteral(dr("tb2_J0002")) + "'")
                    strSQL += (",J1003" & D.ToString("d2") & "='" + EscapeLiteral(dr("tb2_J0003")) + "'")
                    strSQL += (",J1004" & D.ToString("d2") & "='" + EscapeLiteral(dr("tb2_J0004")) + "'")
                    strSQL += (",J1040" & D.ToString("d2") & "='" + EscapeLiteral(dr("tb2_J0040")) + "'")
                    strSQL += (",J1041" & D.ToString("d2") & "=" & dr("tb2_J0041"))
                    strSQL += (",J1044" & D.ToString("d2") & "=" & dr("tb2_J0044"))
                    ' J1045xx gets the product J0041 × J0044, rounded to 0 decimals with
                    ' ROUND_DOWN. The custom format adds no group separators, so 1234 × 5 is
                    ' written as 6170, not 6,170.
                    strSQL &= ",J1045" & D.ToString("d2") & "=" & String.Format("{0:###########0}", _common.Round(dr("tb2_J0041") * dr("tb2_J0044"), 0, enmRoundType.ROUND_DOWN))
                    ' PKSEQ limits each update to the single JISY07001B row of this joined pair.
                    strSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(strSQL)
                End While
            End If
            J06006更13 = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("J06006更13 " + ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds JISY07WK from JISY08F21B for the selected insurers; J06006更13 later reads these
    ''' rows.
    ''' </summary>
    Public Function J06006更21(gikbn1 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing

        J06006更21 = False
        Dim strSQL As String = ""

        ' The delete runs before Try, so a failure here escapes without the J06006更21 prefix. It
        ' clears the whole work table, including rows for other prefectures, so an empty source
        ' query leaves JISY07WK empty and J06006更13 then updates nothing.
        _database.ExecuteSql("Delete From JISY07WK")

        'ワークテーブルにレコードを作成
        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.DIV as tb1_DIV"
        strSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL &= ",tb1.J0001 as tb1_J0001"
        strSQL &= ",tb1.J0002 as tb1_J0002"
        strSQL &= ",tb1.J0003 as tb1_J0003"
        strSQL &= ",tb1.J0004 as tb1_J0004"
        strSQL &= ",tb1.J0010 as tb1_J0010"
        strSQL &= ",tb1.J0011 as tb1_J0011"
        strSQL &= ",tb1.J0014 as tb1_J0014"
        strSQL &= ",tb1.J0017 as tb1_J0017"
        strSQL &= " from JISY08F21B as tb1"
        ' The insurer switch works as in J06006更13. Rows also need a non-empty J0010, HCD from 1
        ' to 299 and DIV from 1 to 18. They also need a non-zero J0011 of their own, or a non-zero
        ' J0011 on the row with the same NENDO, TCD and HCD whose DIV is 18 higher. For example, a
        ' DIV 4 row with J0011 = 0 is kept only if the DIV 22 row has J0011 <> 0. If that row is
        ' missing, the subquery is null and only the row's own J0011 counts.
        strSQL &= " " & " where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " & " " & " and  HCD = tb1.HCD)  = 1 " & " " & " and " & "  " & gikbn1.ToString & "= 1))" & " " & " and " & " tb1.J0010<>'' " & " and " & " tb1.HCD between 001 and 299 " & " and " & " tb1.DIV between 01 and 18 " & " and " & " (tb1.J0011<>0 " & " or " & " ( (select J0011 from JISY08F21B where  NENDO = tb1.NENDO " & " " & " and  TCD = tb1.TCD " & " " & " and  HCD = tb1.HCD " & " " & " and  DIV = tb1.DIV+18) <>0)) "
        Try

            dr = _database.ExecuteSql2(strSQL)
            If dr.HasRows Then
                While dr.Read
                    'Insert 内容作成
                    strSQL = ("insert into JISY07WK(")
                    strSQL &= ("  NENDO")
                    strSQL &= (" ,TUKI")
                    strSQL &= (" ,TCD")
                    strSQL &= (" ,HCD")
                    strSQL &= (" ,DIV")
                    strSQL &= (" ,CHKKEY")
                    strSQL &= (" ,J0001")
                    strSQL &= (" ,J0002")
                    strSQL &= (" ,J0003")
                    strSQL &= (" ,J0004")
                    strSQL &= (" ,J0040")
                    strSQL &= (" ,J0041")
                    strSQL &= (" ,J0042")
                    strSQL &= (" ,J0044")
                    strSQL &= (" ,J0045")
                    strSQL &= (")")
                    strSQL &= (" values(")

                    strSQL += (" '" + EscapeLiteral(dr("tb1_NENDO")) + "'")
                    ' A null TUKI is written as SQL null; any other value is quoted and escaped.
                    strSQL += "," + IIf(IsDBNull(dr("tb1_TUKI")), "null", ("'" & EscapeLiteral(dr("tb1_TUKI")) & "'"))
                    ' TCD, HCD and DIV go in unquoted as numbers.
                    strSQL &= "," & dr("tb1_TCD").ToString
                    strSQL &= "," & dr("tb1_HCD").ToString
                    strSQL &= "," & dr("tb1_DIV").ToString
                    strSQL += (",'" + EscapeLiteral(dr("tb1_CHKKEY")) + "'")
                    strSQL += (",'" + EscapeLiteral(dr("tb1_J0001")) + "'")
                    strSQL += (",'" + EscapeLiteral(dr("tb1_J0002")) + "'")
                    strSQL += (",'" + EscapeLiteral(dr("tb1_J0003")) + "'")
                    strSQL += (",'" + EscapeLiteral(dr("tb1_J0004")) + "'")
                    ' The source J0010 fills the work column J0040, matching its position in the
                    ' column list.
                    strSQL += (",'" + EscapeLiteral(dr("tb1_J0010")) + "'")
                    ' J0041 is this row's J0011 − J0014 plus what Refer2 returns for the
                    ' expression J0011-J0014 under the condition built here. Because + binds
                    ' tighter than &, DIV is added numerically before concatenation, so DIV 4
                    ' yields "DIV = 22". For example, with J0011 = 100 and J0014 = 30, if Refer2
                    ' returns 40 the stored value is 70 + 40 = 110.
                    strSQL &= "," & ((dr("tb1_J0011") - dr("tb1_J0014")) + Refer2("JISY08F21B", "J0011-J0014", "NENDO = '" & EscapeLiteral(dr("tb1_NENDO")) & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") + 18, "")).ToString
                    ' J0042 is always inserted as 0.
                    strSQL &= (",0")
                    ' The source J0017 becomes J0044, the multiplier that J06006更13 uses for
                    ' J1045xx; J0045 after it is inserted as 0.
                    strSQL &= "," & dr("tb1_J0017").ToString
                    strSQL &= (",0")
                    strSQL &= (");")

                    _database.ExecuteSql(strSQL)
                End While
            End If
            ' Reached only after every source row has been inserted.
            J06006更21 = True

        Catch ex As Exception
            ' Wraps the failure with the method name and keeps the original exception as the inner
            ' exception.
            Throw New Exception("J06006更21 " + ex.Message, ex)
        Finally
            ' The reader is released whether the inserts succeed or throw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

End Class

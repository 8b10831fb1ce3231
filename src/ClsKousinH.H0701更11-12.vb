' Builds per-insurer work rows from the source amounts in HENY09F11, then copies each work row
' into numbered slot columns of the matching HENY08011 list rows. H0701更11 empties HENY08WK and
' inserts one work row per qualifying source row. H0701更12 joins those work rows back to HENY08011
' and updates the list rows, so it must run after H0701更11 to see this run's data. Both methods
' filter on the shared FiscalYear, PrefectureNumber and InsurerNumber members and on the gikbn1
' switch, and both issue one SQL statement per reader row through _database. Option Strict Off
' lets reader values be added and concatenated without casts.
Option Strict Off
Imports System.Web.HttpContext
Imports System.Data.Odbc


Partial Public Class ClsKousinH

    'ｳﾞｧｰｼｮﾝ
    '2012/07/24 
    '2012/10/23
    '2012/12/25
    '2014/03/04


    '==============================================================================
    '　機能：データ更新 高齢者保険者制度移行あるレコード(国保集約者集計)
    '
    '　返値：True:成功、False：失敗
    '
    '  備考：01.02(20120724)
    '==============================================================================
    Public Function H0701更11(ByVal gikbn1 As Integer) As Boolean

        ' The Delete runs before the select and outside the Try, so HENY08WK holds only the rows
        ' this call inserts. The method returns True once every insert has run. Any failure inside
        ' the Try is rethrown with the method name as a prefix, so callers get True or an
        ' exception, never False.
        Dim strSQL As String
        Dim TOKPASet As OdbcDataReader = Nothing     'ﾃﾞｰﾀﾘｰﾀﾞｰ
        Dim ret As Boolean = False

        '2012/10/26
        _database.ExecuteSql("Delete From HENY08WK")

        '2012/07/23
        ' 高齢者保険者制度移行あるレコード(国保集約者集計)
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.H0001 as tb1_H0001"
        strSQL += ",tb1.H0002 as tb1_H0002"
        strSQL += ",tb1.H0003 as tb1_H0003"
        strSQL += ",tb1.H0004 as tb1_H0004"
        strSQL += ",tb1.H0010 as tb1_H0010"
        strSQL += ",tb1.H0011 as tb1_H0011"
        strSQL += ",tb1.H0014 as tb1_H0014"
        strSQL += ",tb1.H0017 as tb1_H0017"

        strSQL += " from HENY09F11 as tb1"

        ' NENDO is compared as quoted text, while TCD and HCD are compared as bare numbers.
        strSQL += "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        strSQL += " and  tb1.TCD = " & " " & PrefectureNumber.ToString & " "
        ' gikbn1 is written into the SQL as a literal and acts as a switch. With 0, "0 = 0" is
        ' true and only the insurer in InsurerNumber is read. With 1, every HCD whose 保険者マスタ row
        ' has SEL = 1 is read. Any other value makes both branches false, so nothing is selected.
        strSQL += " and  ((tb1.HCD = " & " " & InsurerNumber.ToString & " "

        '2014/03/04 550件の抽出を追加
        strSQL += " and  " & " " & gikbn1.ToString & " = 0)"
        ' The scalar subquery looks up the SEL flag for the current row's own TCD/HCD pair in the
        ' insurer master.
        strSQL += " or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD "
        strSQL += " and  HCD = tb1.HCD)  = 1 "
        strSQL += " and  " & " " & gikbn1.ToString & "= 1)"
        strSQL += ") "

        ' Rows need a non-empty H0010, an HCD from 300 to 887 and a DIV from 1 to 30. Rows with
        ' DIV 31 to 60 never qualify themselves; they are only reached as companions of DIV - 30.
        strSQL += " and  tb1.H0010<>'' "
        strSQL += " and  tb1.HCD between 300 and 887 "
        strSQL += " and  tb1.DIV between 01 and 30 "
        ' A row is kept if its own H0011 is non-zero or its companion row at DIV + 30 has a
        ' non-zero H0011. For example, the DIV 5 row survives with H0011 = 0 when the DIV 35 row
        ' of the same year, prefecture and insurer has H0011 = 12.
        strSQL += " and  (tb1.H0011<>0 or ("

        strSQL += " (select H0011 from HENY09F11 "
        strSQL += "where  NENDO = tb1.NENDO "
        strSQL += " and  TCD = tb1.TCD "
        strSQL += " and  HCD = tb1.HCD "
        strSQL += " and  DIV = tb1.DIV+30) <>0)"

        '2012/10/23
        '↑に閉じカッコが足らないので、追加
        strSQL += ") "

        Try

            'SQL実行
            TOKPASet = _database.ExecuteSql2(strSQL)

            'データ更新
            If TOKPASet.HasRows = True Then

                ' Each source row becomes exactly one HENY08WK row, inserted while the reader is
                ' still open.
                While TOKPASet.Read

                    '2012/07/23
                    '2012/12/25
                    strSQL = "insert into HENY08WK("
                    strSQL += "  NENDO"
                    strSQL += " ,TUKI"
                    '2012/10/23
                    strSQL += " ,TCD"
                    strSQL += " ,HCD"

                    strSQL += " ,DIV"
                    strSQL += " ,GYO"
                    strSQL += " ,CHKKEY"
                    strSQL += " ,H0001"
                    strSQL += " ,H0002"
                    strSQL += " ,H0003"
                    strSQL += " ,H0004"
                    strSQL += " ,H0040"
                    strSQL += " ,H0042"
                    strSQL += " ,H0043"
                    strSQL += " ,H0044"
                    strSQL += " ,H0045"
                    strSQL += " ,H0047"
                    strSQL += " ,H0048"
                    strSQL += ")"
                    strSQL += " values("
                    ' TUKI is inserted as null, so work rows carry no month even though the source
                    ' month was selected.
                    strSQL += " '" & TOKPASet("tb1_NENDO") & "'"
                    '2012/10/23
                    strSQL += "," & "null"
                    strSQL += "," & TOKPASet("tb1_TCD").ToString
                    strSQL += "," & TOKPASet("tb1_HCD").ToString

                    ' DIV is written into both DIV and GYO. H0701更12 later copies GYO into the
                    ' HGYO1xx slot column, so that column receives the DIV value.
                    strSQL += ",'" & TOKPASet("tb1_DIV") & "'"
                    strSQL += ",'" & TOKPASet("tb1_DIV") & "'"
                    strSQL += ",'" & EscapeQuotes(TOKPASet("tb1_CHKKEY")) & "'"
                    strSQL += ",'" & EscapeQuotes(TOKPASet("tb1_H0001")) & "'"
                    strSQL += ",'" & EscapeQuotes(TOKPASet("tb1_H0002")) & "'"
                    strSQL += ",'" & EscapeQuotes(TOKPASet("tb1_H0003")) & "'"
                    strSQL += ",'" & EscapeQuotes(TOKPASet("tb1_H0004")) & "'"

                    ' The source H0010 text goes into the work column H0040.
                    strSQL += ",'" & EscapeQuotes(TOKPASet("tb1_H0010")) & "'"
                    ' H0042 is this row's H0011 - H0014 plus the same expression from the DIV + 30
                    ' row, fetched through Refer2. In the where clause, + binds tighter than &, so
                    ' DIV 5 produces "DIV = 35" rather than text concatenation. Example: H0011 =
                    ' 100 and H0014 = 30 here, and 20 from the companion, give 90. The trailing +
                    ' 0 forces a numeric result under late binding.
                    strSQL += "," & (TOKPASet("tb1_H0011") - TOKPASet("tb1_H0014") + Refer2("HENY09F11", "H0011-H0014", "NENDO = '" & TOKPASet("tb1_NENDO") & "'" & " And " & "TCD" & " = " & TOKPASet("tb1_TCD") & " And " & "HCD" & " = " & TOKPASet("tb1_HCD") & " And " & "DIV" & " = " & TOKPASet("tb1_DIV") + 30, "") + 0)

                    ' H0043, H0044 and H0045 start at zero. The next value, H0047, takes the
                    ' source H0017 written as quoted text after + 0, and H0048 is zero.
                    strSQL += ",0"
                    strSQL += ",0"
                    strSQL += ",0"

                    '2014/04/02
                    strSQL += ",'" & (TOKPASet("tb1_H0017") + 0) & "'"

                    strSQL += ",0"
                    strSQL += ");"

                    'SQL実行
                    _database.ExecuteSql(strSQL)

                End While

            End If

            ' ret is reached only when the query and every insert finished without throwing.
            ret = True

        Catch ex As Exception
            '2014/04/02 insert
            Throw New Exception("H0701更11 " + ex.Message, ex)
        Finally
            ' The reader is disposed in Finally, so it is released on both the success and the
            ' rethrow path.
            If TOKPASet IsNot Nothing Then
                TOKPASet.Dispose()
            End If
        End Try

        Return ret

    End Function

    '==============================================================================
    '　機能：データ更新 高齢者保険者制度移行があるレコード　特例該当区分＝１又は３の時
    '
    '　返値：True:成功、False：失敗
    '
    '  備考：01.03(20120724)
    '==============================================================================
    Public Function H0701更12(ByVal gikbn1 As Integer) As Boolean

        ' H0701更12 joins each HENY08011 list row to the HENY08WK rows of the same year, prefecture
        ' and insurer. It then rewrites the list row, placing the work values into the slot
        ' columns numbered by the work row's DIV. As in H0701更11, it returns True or throws a
        ' wrapped exception.
        Dim strSQL As String
        Dim TOKPASet As OdbcDataReader = Nothing     'ﾃﾞｰﾀﾘｰﾀﾞｰ
        Dim ret As Boolean = False

        '2012/07/23
        ' 高齢者保険者制度移行があるレコード
        strSQL = "select "
        ' 一覧表ﾌｧｲﾙ
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"

        '2014/04/02 add
        strSQL += ",tb1.DIV as tb1_DIV"


        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"

        '2014/04/02 add
        strSQL += ",tb1.H1021 as tb1_H1021"
        ' The list row's own header and total columns are selected so the UPDATE can write them
        ' back unchanged.
        strSQL += ",tb1.H1022 as tb1_H1022"
        strSQL += ",tb1.H1023 as tb1_H1023"
        strSQL += ",tb1.H1031 as tb1_H1031"
        strSQL += ",tb1.H1032 as tb1_H1032"
        strSQL += ",tb1.H1033 as tb1_H1033"
        strSQL += ",tb1.H100101 as tb1_H100101"
        strSQL += ",tb1.H100102 as tb1_H100102"
        strSQL += ",tb1.H100103 as tb1_H100103"
        strSQL += ",tb1.H100104 as tb1_H100104"
        strSQL += ",tb1.H100105 as tb1_H100105"
        strSQL += ",tb1.H100106 as tb1_H100106"
        strSQL += ",tb1.H100107 as tb1_H100107"
        strSQL += ",tb1.H100108 as tb1_H100108"
        strSQL += ",tb1.H100109 as tb1_H100109"
        strSQL += ",tb1.H100201 as tb1_H100201"
        strSQL += ",tb1.H100202 as tb1_H100202"
        strSQL += ",tb1.H100203 as tb1_H100203"
        strSQL += ",tb1.H100204 as tb1_H100204"
        strSQL += ",tb1.H100205 as tb1_H100205"
        strSQL += ",tb1.H100206 as tb1_H100206"
        strSQL += ",tb1.H100207 as tb1_H100207"
        strSQL += ",tb1.H100208 as tb1_H100208"
        strSQL += ",tb1.H100209 as tb1_H100209"
        strSQL += ",tb1.H100301 as tb1_H100301"
        strSQL += ",tb1.H100302 as tb1_H100302"
        strSQL += ",tb1.H100303 as tb1_H100303"
        strSQL += ",tb1.H100304 as tb1_H100304"
        strSQL += ",tb1.H100305 as tb1_H100305"
        strSQL += ",tb1.H100306 as tb1_H100306"
        strSQL += ",tb1.H100307 as tb1_H100307"
        strSQL += ",tb1.H100308 as tb1_H100308"
        strSQL += ",tb1.H100309 as tb1_H100309"
        strSQL += ",tb1.H100401 as tb1_H100401"
        strSQL += ",tb1.H100402 as tb1_H100402"
        strSQL += ",tb1.H100403 as tb1_H100403"
        strSQL += ",tb1.H100404 as tb1_H100404"
        strSQL += ",tb1.H100405 as tb1_H100405"
        strSQL += ",tb1.H100406 as tb1_H100406"
        strSQL += ",tb1.H100407 as tb1_H100407"
        strSQL += ",tb1.H100408 as tb1_H100408"
        strSQL += ",tb1.H100409 as tb1_H100409"
        strSQL += ",tb1.H104001 as tb1_H104001"
        strSQL += ",tb1.H104002 as tb1_H104002"
        strSQL += ",tb1.H104003 as tb1_H104003"
        strSQL += ",tb1.H104004 as tb1_H104004"
        strSQL += ",tb1.H104005 as tb1_H104005"
        strSQL += ",tb1.H104006 as tb1_H104006"
        strSQL += ",tb1.H104007 as tb1_H104007"
        strSQL += ",tb1.H104008 as tb1_H104008"
        strSQL += ",tb1.H104009 as tb1_H104009"
        strSQL += ",tb1.HGYO101 as tb1_HGYO101"
        strSQL += ",tb1.HGYO102 as tb1_HGYO102"
        strSQL += ",tb1.HGYO103 as tb1_HGYO103"
        strSQL += ",tb1.HGYO104 as tb1_HGYO104"
        strSQL += ",tb1.HGYO105 as tb1_HGYO105"
        strSQL += ",tb1.HGYO106 as tb1_HGYO106"
        strSQL += ",tb1.HGYO107 as tb1_HGYO107"
        strSQL += ",tb1.HGYO108 as tb1_HGYO108"
        strSQL += ",tb1.HGYO109 as tb1_HGYO109"
        strSQL += ",tb1.H104101 as tb1_H104101"
        strSQL += ",tb1.H104102 as tb1_H104102"
        strSQL += ",tb1.H104103 as tb1_H104103"
        strSQL += ",tb1.H104104 as tb1_H104104"
        strSQL += ",tb1.H104105 as tb1_H104105"
        strSQL += ",tb1.H104106 as tb1_H104106"
        strSQL += ",tb1.H104107 as tb1_H104107"
        strSQL += ",tb1.H104108 as tb1_H104108"
        strSQL += ",tb1.H104109 as tb1_H104109"
        strSQL += ",tb1.H104201 as tb1_H104201"
        strSQL += ",tb1.H104202 as tb1_H104202"
        strSQL += ",tb1.H104203 as tb1_H104203"
        strSQL += ",tb1.H104204 as tb1_H104204"
        strSQL += ",tb1.H104205 as tb1_H104205"
        strSQL += ",tb1.H104206 as tb1_H104206"
        strSQL += ",tb1.H104207 as tb1_H104207"
        strSQL += ",tb1.H104208 as tb1_H104208"
        strSQL += ",tb1.H104209 as tb1_H104209"
        strSQL += ",tb1.H104301 as tb1_H104301"
        strSQL += ",tb1.H104302 as tb1_H104302"
        strSQL += ",tb1.H104303 as tb1_H104303"
        strSQL += ",tb1.H104304 as tb1_H104304"
        strSQL += ",tb1.H104305 as tb1_H104305"
        strSQL += ",tb1.H104306 as tb1_H104306"
        strSQL += ",tb1.H104307 as tb1_H104307"
        strSQL += ",tb1.H104308 as tb1_H104308"
        strSQL += ",tb1.H104309 as tb1_H104309"
        strSQL += ",tb1.H104601 as tb1_H104601"
        strSQL += ",tb1.H104602 as tb1_H104602"
        strSQL += ",tb1.H104603 as tb1_H104603"
        strSQL += ",tb1.H104604 as tb1_H104604"
        strSQL += ",tb1.H104605 as tb1_H104605"
        strSQL += ",tb1.H104606 as tb1_H104606"
        strSQL += ",tb1.H104607 as tb1_H104607"
        strSQL += ",tb1.H104608 as tb1_H104608"
        strSQL += ",tb1.H104609 as tb1_H104609"
        strSQL += ",tb1.H104701 as tb1_H104701"
        strSQL += ",tb1.H104702 as tb1_H104702"
        strSQL += ",tb1.H104703 as tb1_H104703"
        strSQL += ",tb1.H104704 as tb1_H104704"
        strSQL += ",tb1.H104705 as tb1_H104705"
        strSQL += ",tb1.H104706 as tb1_H104706"
        strSQL += ",tb1.H104707 as tb1_H104707"
        strSQL += ",tb1.H104708 as tb1_H104708"
        strSQL += ",tb1.H104709 as tb1_H104709"
        strSQL += ",tb1.H1171 as tb1_H1171"
        strSQL += ",tb1.H1173 as tb1_H1173"
        strSQL += ",tb1.H1177 as tb1_H1177"
        strSQL += ",tb1.H1181 as tb1_H1181"
        strSQL += ",tb1.H1183 as tb1_H1183"
        strSQL += ",tb1.H1187 as tb1_H1187"
        ' ﾜｰｸﾌｧｲﾙ
        strSQL += ",tb2.DIV as tb2_DIV"
        ' The work-row fields selected here are the values H0701更11 prepared: the four text
        ' fields, H0040 (from H0010), GYO (from DIV), H0042 (the net amount) and H0047 (from
        ' H0017).
        strSQL += ",tb2.H0001 as tb2_H0001"
        strSQL += ",tb2.H0002 as tb2_H0002"
        strSQL += ",tb2.H0003 as tb2_H0003"
        strSQL += ",tb2.H0004 as tb2_H0004"

        strSQL += ",tb2.H0040 as tb2_H0040"
        strSQL += ",tb2.GYO as tb2_GYO"
        strSQL += ",tb2.H0042 as tb2_H0042"
        strSQL += ",tb2.H0047 as tb2_H0047"
        strSQL += " from HENY08011 as tb1"

        ' The join uses NENDO, TCD and HCD but not DIV. Each list row therefore pairs with every
        ' work row of its insurer. Example: work rows with DIV 1, 2 and 3 yield three result rows
        ' for one PKSEQ, and each of the three updates fills a different slot.
        strSQL += " inner join HENY08WK as tb2 on tb1.NENDO = " & " tb2.NENDO"
        strSQL += " and tb1.TCD = " & " tb2.TCD"
        strSQL += " and tb1.HCD = " & " tb2.HCD"
        strSQL += "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        strSQL += " and  tb1.TCD = " & " " & PrefectureNumber.ToString & " "

        ' Same gikbn1 switch as in H0701更11: 0 selects only InsurerNumber, 1 selects insurers
        ' flagged SEL = 1, and any other value selects nothing.
        strSQL += " and  ((tb1.HCD = " & " " & InsurerNumber.ToString & " "

        '2014/03/04 550件の抽出を追加
        strSQL += " and  " & " " & gikbn1.ToString & " = 0)"
        strSQL += " or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD "
        strSQL += " and  HCD = tb1.HCD)  = 1 "
        strSQL += " and  " & " " & gikbn1.ToString & "= 1))"

        strSQL += " and  tb1.NENDO = tb2.NENDO "
        strSQL += " and  tb1.TCD = tb2.TCD "
        ' After repeating the join keys, the query keeps only work rows with DIV up to 9, matching
        ' slot columns that run from 01 to 09.
        strSQL += " and  tb1.HCD = tb2.HCD"
        '2014/04/02 update
        strSQL += " and tb2.DIV <= 9"

        Try

            'SQL実行
            '2012/10/27
            TOKPASet = _database.ExecuteSql2(strSQL)

            'データ更新
            If TOKPASet.HasRows = True Then

                ' One UPDATE is issued per joined pair, so a list row is written once for each of
                ' its work rows.
                While TOKPASet.Read

                    '2012/07/23
                    '2014/04/02 update
                    strSQL = "UPDATE HENY08011 SET "

                    ' 一覧表ﾌｧｲﾙ
                    strSQL += " NENDO = " & " '" & TOKPASet("tb1_NENDO") & "'"
                    ' Key and header columns are set to the values just read from the same row,
                    ' leaving them as they were.
                    strSQL += ",TCD = " & " " & TOKPASet("tb1_TCD")
                    strSQL += ",HCD = " & " " & TOKPASet("tb1_HCD")
                    '2014/04/02
                    strSQL += ",DIV = " & " " & TOKPASet("tb1_DIV")

                    strSQL += ",CHKKEY = " & " '" & EscapeQuotes(TOKPASet("tb1_CHKKEY")) & "'"

                    '2014/04/02 update
                    strSQL += ",H1021 = " & " " & TOKPASet("tb1_H1021")
                    strSQL += ",H1022 = " & " " & TOKPASet("tb1_H1022")
                    strSQL += ",H1023 = " & " " & TOKPASet("tb1_H1023")
                    strSQL += ",H1031 = " & " " & TOKPASet("tb1_H1031")
                    strSQL += ",H1032 = " & " " & TOKPASet("tb1_H1032")
                    strSQL += ",H1033 = " & " " & TOKPASet("tb1_H1033")

                    ' w_Div2 picks the slot, and "d2" pads it to two digits. Example: DIV 3 gives
                    ' "03", so the statement sets H100103 to H100403, H104003, HGYO103, H104103
                    ' and H104603.
                    Dim w_Div2 As Integer = TOKPASet("tb2_DIV")
                    strSQL += ",H1001" & w_Div2.ToString("d2") & "='" & EscapeQuotes(TOKPASet("tb2_H0001")) & "'"
                    strSQL += ",H1002" & w_Div2.ToString("d2") & "='" & EscapeQuotes(TOKPASet("tb2_H0002")) & "'"
                    strSQL += ",H1003" & w_Div2.ToString("d2") & "='" & EscapeQuotes(TOKPASet("tb2_H0003")) & "'"
                    strSQL += ",H1004" & w_Div2.ToString("d2") & "='" & EscapeQuotes(TOKPASet("tb2_H0004")) & "'"
                    strSQL += ",H1040" & w_Div2.ToString("d2") & "='" & EscapeQuotes(TOKPASet("tb2_H0040")) & "'"
                    ' The slot mapping is: GYO goes to HGYO1xx, the net amount H0042 to H1041xx,
                    ' and H0047 to H1046xx. These three are numeric and written unquoted, while
                    ' the text fields above are quoted and escaped.
                    strSQL += ",HGYO1" & w_Div2.ToString("d2") & "=" & TOKPASet("tb2_GYO")
                    strSQL += ",H1041" & w_Div2.ToString("d2") & "=" & TOKPASet("tb2_H0042")
                    strSQL += ",H1046" & w_Div2.ToString("d2") & "=" & TOKPASet("tb2_H0047")

                    strSQL += ",H1171 = " & " " & TOKPASet("tb1_H1171")
                    strSQL += ",H1173 = " & " " & TOKPASet("tb1_H1173")
                    strSQL += ",H1177 = " & " " & TOKPASet("tb1_H1177")
                    strSQL += ",H1181 = " & " " & TOKPASet("tb1_H1181")
                    strSQL += ",H1183 = " & " " & TOKPASet("tb1_H1183")
                    strSQL += ",H1187 = " & " " & TOKPASet("tb1_H1187")
                    ' PKSEQ identifies the single list row being updated, even when several list
                    ' rows share the same year, prefecture and insurer.
                    strSQL += " where PKSEQ = " & TOKPASet("tb1_PKSEQ") & ";"

                    'SQL実行
                    _database.ExecuteSql(strSQL)

                End While

            End If

            ' ret is reached only when the join query and every update completed.
            ret = True

        Catch ex As Exception
            '2014/04/02 insert
            Throw New Exception("H0701更12 " + ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or an exception is being rethrown.
            If TOKPASet IsNot Nothing Then
                TOKPASet.Dispose()
            End If
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Converts a reader value to a string and doubles every single quote so it can sit inside a
    ''' quoted SQL literal. For example, a'b becomes a''b. Convert.ToString turns Nothing and DBNull
    ''' into an empty string, so null columns are written as ''.
    ''' </summary>
    Private Shared Function EscapeQuotes(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function


End Class

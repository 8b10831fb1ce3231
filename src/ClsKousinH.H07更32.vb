Option Strict Off
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Math
Imports System.Data.SqlClient

Partial Public Class ClsKousinH
#Region " ﾃﾞｰﾀﾍﾞｰｽ処理クラス生成 "
#End Region

    '----------------------------------------------------------------------
    '処理名：健康診査データ更新
    '
    '機能　：H07更32関連
    '
    '引数　：gikbn1　0：指定保険者　1：選択保険者
    '
    '戻り値：True　:　生成正常終了　　False　：　生成異常終了
    '----------------------------------------------------------------------
    Public Function H07更32(ByVal gikbn1 As Integer) As Boolean
        '---------------------------------------------
        '戻り値用
        '---------------------------------------------
        Dim rtn As Boolean = False

        ' Every column is aliased with a tb1_ or tb2_ prefix because both tables carry NENDO, TCD,
        ' HCD and DIV, and the loop must read tb1_DIV and tb2_DIV separately.
        Dim SQL As String
        ' It starts as Nothing and is declared outside the Try, so the Finally block disposes it
        ' only when ExecuteSql2 actually returned a reader.
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing

        SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.H0023 as tb1_H0023"
        SQL = SQL & ",tb1.H3021 as tb1_H3021"
        SQL = SQL & ",tb1.H3022 as tb1_H3022"
        SQL = SQL & ",tb1.H3023 as tb1_H3023"
        SQL = SQL & ",tb1.H3031 as tb1_H3031"
        SQL = SQL & ",tb1.H3032 as tb1_H3032"
        SQL = SQL & ",tb1.H3033 as tb1_H3033"
        SQL = SQL & ",tb1.H300101 as tb1_H300101"
        SQL = SQL & ",tb1.H300102 as tb1_H300102"
        SQL = SQL & ",tb1.H300103 as tb1_H300103"
        SQL = SQL & ",tb1.H300104 as tb1_H300104"
        SQL = SQL & ",tb1.H300105 as tb1_H300105"
        SQL = SQL & ",tb1.H300106 as tb1_H300106"
        SQL = SQL & ",tb1.H300107 as tb1_H300107"
        SQL = SQL & ",tb1.H300108 as tb1_H300108"
        SQL = SQL & ",tb1.H300109 as tb1_H300109"
        SQL = SQL & ",tb1.H300201 as tb1_H300201"
        SQL = SQL & ",tb1.H300202 as tb1_H300202"
        SQL = SQL & ",tb1.H300203 as tb1_H300203"
        SQL = SQL & ",tb1.H300204 as tb1_H300204"
        SQL = SQL & ",tb1.H300205 as tb1_H300205"
        SQL = SQL & ",tb1.H300206 as tb1_H300206"
        SQL = SQL & ",tb1.H300207 as tb1_H300207"
        SQL = SQL & ",tb1.H300208 as tb1_H300208"
        SQL = SQL & ",tb1.H300209 as tb1_H300209"
        SQL = SQL & ",tb1.H300301 as tb1_H300301"
        SQL = SQL & ",tb1.H300302 as tb1_H300302"
        SQL = SQL & ",tb1.H300303 as tb1_H300303"
        SQL = SQL & ",tb1.H300304 as tb1_H300304"
        SQL = SQL & ",tb1.H300305 as tb1_H300305"
        SQL = SQL & ",tb1.H300306 as tb1_H300306"
        SQL = SQL & ",tb1.H300307 as tb1_H300307"
        SQL = SQL & ",tb1.H300308 as tb1_H300308"
        SQL = SQL & ",tb1.H300309 as tb1_H300309"
        SQL = SQL & ",tb1.H300401 as tb1_H300401"
        SQL = SQL & ",tb1.H300402 as tb1_H300402"
        SQL = SQL & ",tb1.H300403 as tb1_H300403"
        SQL = SQL & ",tb1.H300404 as tb1_H300404"
        SQL = SQL & ",tb1.H300405 as tb1_H300405"
        SQL = SQL & ",tb1.H300406 as tb1_H300406"
        SQL = SQL & ",tb1.H300407 as tb1_H300407"
        SQL = SQL & ",tb1.H300408 as tb1_H300408"
        SQL = SQL & ",tb1.H300409 as tb1_H300409"
        SQL = SQL & ",tb1.H304001 as tb1_H304001"
        SQL = SQL & ",tb1.H304002 as tb1_H304002"
        SQL = SQL & ",tb1.H304003 as tb1_H304003"
        SQL = SQL & ",tb1.H304004 as tb1_H304004"
        SQL = SQL & ",tb1.H304005 as tb1_H304005"
        SQL = SQL & ",tb1.H304006 as tb1_H304006"
        SQL = SQL & ",tb1.H304007 as tb1_H304007"
        SQL = SQL & ",tb1.H304008 as tb1_H304008"
        SQL = SQL & ",tb1.H304009 as tb1_H304009"
        SQL = SQL & ",tb1.H304101 as tb1_H304101"
        SQL = SQL & ",tb1.H304102 as tb1_H304102"
        SQL = SQL & ",tb1.H304103 as tb1_H304103"
        SQL = SQL & ",tb1.H304104 as tb1_H304104"
        SQL = SQL & ",tb1.H304105 as tb1_H304105"
        SQL = SQL & ",tb1.H304106 as tb1_H304106"
        SQL = SQL & ",tb1.H304107 as tb1_H304107"
        SQL = SQL & ",tb1.H304108 as tb1_H304108"
        SQL = SQL & ",tb1.H304109 as tb1_H304109"
        SQL = SQL & ",tb1.H304201 as tb1_H304201"
        SQL = SQL & ",tb1.H304202 as tb1_H304202"
        SQL = SQL & ",tb1.H304203 as tb1_H304203"
        SQL = SQL & ",tb1.H304204 as tb1_H304204"
        SQL = SQL & ",tb1.H304205 as tb1_H304205"
        SQL = SQL & ",tb1.H304206 as tb1_H304206"
        SQL = SQL & ",tb1.H304207 as tb1_H304207"
        SQL = SQL & ",tb1.H304208 as tb1_H304208"
        SQL = SQL & ",tb1.H304209 as tb1_H304209"
        SQL = SQL & ",tb1.H304301 as tb1_H304301"
        SQL = SQL & ",tb1.H304302 as tb1_H304302"
        SQL = SQL & ",tb1.H304303 as tb1_H304303"
        SQL = SQL & ",tb1.H304304 as tb1_H304304"
        SQL = SQL & ",tb1.H304305 as tb1_H304305"
        SQL = SQL & ",tb1.H304306 as tb1_H304306"
        SQL = SQL & ",tb1.H304307 as tb1_H304307"
        SQL = SQL & ",tb1.H304308 as tb1_H304308"
        SQL = SQL & ",tb1.H304309 as tb1_H304309"
        SQL = SQL & ",tb1.H304401 as tb1_H304401"
        SQL = SQL & ",tb1.H304402 as tb1_H304402"
        SQL = SQL & ",tb1.H304403 as tb1_H304403"
        SQL = SQL & ",tb1.H304404 as tb1_H304404"
        SQL = SQL & ",tb1.H304405 as tb1_H304405"
        SQL = SQL & ",tb1.H304406 as tb1_H304406"
        SQL = SQL & ",tb1.H304407 as tb1_H304407"
        SQL = SQL & ",tb1.H304408 as tb1_H304408"
        SQL = SQL & ",tb1.H304409 as tb1_H304409"
        SQL = SQL & ",tb1.H304601 as tb1_H304601"
        SQL = SQL & ",tb1.H304602 as tb1_H304602"
        SQL = SQL & ",tb1.H304603 as tb1_H304603"
        SQL = SQL & ",tb1.H304604 as tb1_H304604"
        SQL = SQL & ",tb1.H304605 as tb1_H304605"
        SQL = SQL & ",tb1.H304606 as tb1_H304606"
        SQL = SQL & ",tb1.H304607 as tb1_H304607"
        SQL = SQL & ",tb1.H304608 as tb1_H304608"
        SQL = SQL & ",tb1.H304609 as tb1_H304609"
        SQL = SQL & ",tb1.H304701 as tb1_H304701"
        SQL = SQL & ",tb1.H304702 as tb1_H304702"
        SQL = SQL & ",tb1.H304703 as tb1_H304703"
        SQL = SQL & ",tb1.H304704 as tb1_H304704"
        SQL = SQL & ",tb1.H304705 as tb1_H304705"
        SQL = SQL & ",tb1.H304706 as tb1_H304706"
        SQL = SQL & ",tb1.H304707 as tb1_H304707"
        SQL = SQL & ",tb1.H304708 as tb1_H304708"
        SQL = SQL & ",tb1.H304709 as tb1_H304709"
        SQL = SQL & ",tb1.H304801 as tb1_H304801"
        SQL = SQL & ",tb1.H304802 as tb1_H304802"
        SQL = SQL & ",tb1.H304803 as tb1_H304803"
        SQL = SQL & ",tb1.H304804 as tb1_H304804"
        SQL = SQL & ",tb1.H304805 as tb1_H304805"
        SQL = SQL & ",tb1.H304806 as tb1_H304806"
        SQL = SQL & ",tb1.H304807 as tb1_H304807"
        SQL = SQL & ",tb1.H304808 as tb1_H304808"
        SQL = SQL & ",tb1.H304809 as tb1_H304809"
        SQL = SQL & ",tb1.H304901 as tb1_H304901"
        SQL = SQL & ",tb1.H304902 as tb1_H304902"
        SQL = SQL & ",tb1.H304903 as tb1_H304903"
        SQL = SQL & ",tb1.H304904 as tb1_H304904"
        SQL = SQL & ",tb1.H304905 as tb1_H304905"
        SQL = SQL & ",tb1.H304906 as tb1_H304906"
        SQL = SQL & ",tb1.H304907 as tb1_H304907"
        SQL = SQL & ",tb1.H304908 as tb1_H304908"
        SQL = SQL & ",tb1.H304909 as tb1_H304909"
        ' The H32xx totals are read only so that the UPDATE can write them back as they are.
        SQL = SQL & ",tb1.H3201 as tb1_H3201"
        SQL = SQL & ",tb1.H3203 as tb1_H3203"
        SQL = SQL & ",tb1.H3204 as tb1_H3204"
        SQL = SQL & ",tb1.H3207 as tb1_H3207"
        SQL = SQL & ",tb1.H3208 as tb1_H3208"
        SQL = SQL & ",tb1.H3209 as tb1_H3209"
        SQL = SQL & ",tb1.H3211 as tb1_H3211"
        SQL = SQL & ",tb1.H3213 as tb1_H3213"
        SQL = SQL & ",tb1.H3214 as tb1_H3214"
        SQL = SQL & ",tb1.H3217 as tb1_H3217"
        SQL = SQL & ",tb1.H3218 as tb1_H3218"
        SQL = SQL & ",tb1.H3219 as tb1_H3219"
        ' tb2.DIV decides which H3001xx-style column set of tb1 receives the work row's values.
        SQL = SQL & ",tb2.DIV as tb2_DIV"
        ' These work-row values come from H07更31. H0040 holds the source H0010, H0042 holds H0011
        ' - H0014 plus the same difference from the DIV+18 row, and H0047 holds H0017.
        SQL = SQL & ",tb2.H0001 as tb2_H0001"
        SQL = SQL & ",tb2.H0002 as tb2_H0002"
        SQL = SQL & ",tb2.H0003 as tb2_H0003"
        SQL = SQL & ",tb2.H0004 as tb2_H0004"
        SQL = SQL & ",tb2.H0040 as tb2_H0040"
        SQL = SQL & ",tb2.H0042 as tb2_H0042"
        SQL = SQL & ",tb2.H0047 as tb2_H0047"
        ' H07更31 must have filled HENY08WK already, since it empties and reloads that table. If
        ' the table is empty, the inner join returns nothing and the method returns True without
        ' updating any row.
        SQL = SQL & " from HENY08002 as tb1"
        ' H07更31 stores DIV values 1 to 18, but the where clause keeps only DIV 9 or lower, so
        ' work rows for DIV 10 to 18 never reach HENY08002 here.
        SQL = SQL & " inner join HENY08WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' gikbn1 chooses the insurer filter. 0 keeps only InsurerNumber; 1 keeps every insurer
        ' whose SEL in 保険者マスタ is 1. Any other value matches no rows. The join uses only NENDO, TCD
        ' and HCD, so each HENY08002 row pairs with every work row of its year, prefecture and
        ' insurer, one per DIV.
        SQL = SQL & "  where tb1.NENDO =  '" & FiscalYear & "' " & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" & " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & " = 1 " & " and   " & gikbn1.ToString & "= 1)) and  tb1.NENDO = tb2.NENDO  and  tb1.TCD = tb2.TCD " & " and  tb1.HCD = tb2.HCD" & " and tb2.DIV <= 9"

        Try
            dr = _database.ExecuteSql2(SQL)
            ' HasRows is checked before the loop, although Read alone would also end at once on an
            ' empty result.
            If dr.HasRows = True Then
                Dim ud_str As String
                Dim ud_div As Integer
                ' With work rows for DIV 1 and DIV 4, a HENY08002 row comes back twice. The first
                ' pass sets the H3xxx01 columns and the second sets the H3xxx04 columns, both
                ' through the same PKSEQ.
                While dr.Read()
                    ud_str = "UPDATE HENY08002 SET "
                    ' These tb1 columns are written back with the values read by the select, so
                    ' they come out unchanged. Only the per-division columns for ud_div get new
                    ' data.
                    ud_str += " NENDO =  '" & SqlText(dr("tb1_NENDO")) & "'"
                    ' Numeric columns are concatenated as read, without quotes. Text columns such
                    ' as NENDO and CHKKEY pass through SqlText and are quoted.
                    ud_str += ",TCD =  " & dr("tb1_TCD")
                    ud_str += ",HCD =  " & dr("tb1_HCD")
                    ' This is HENY08002's own DIV, not ud_div; the work row's DIV only picks the
                    ' column suffix.
                    ud_str += ",DIV =  " & dr("tb1_DIV")
                    ud_str += ",CHKKEY =  '" & SqlText(dr("tb1_CHKKEY")) & "'"
                    ud_str += ",H0023 =  " & dr("tb1_H0023")
                    ' H07更33 later overwrites H3021 to H3023 and H3031 to H3033 with values it
                    ' recalculates.
                    ud_str += ",H3021 =  " & dr("tb1_H3021")
                    ud_str += ",H3022 =  " & dr("tb1_H3022")
                    ud_str += ",H3023 =  " & dr("tb1_H3023")
                    ud_str += ",H3031 =  " & dr("tb1_H3031")
                    ud_str += ",H3032 =  " & dr("tb1_H3032")
                    ud_str += ",H3033 =  " & dr("tb1_H3033")

                    ' The work row's DIV picks which column set is filled. With "d2", DIV 3 gives
                    ' suffix "03", so the target is H300103. The DIV <= 9 filter in the select
                    ' keeps the suffix at two digits.
                    ud_div = CType(dr("tb2_DIV"), Integer)
                    ' A row with several DIV values is updated once per DIV. Each UPDATE sets only
                    ' its own division's columns, so the divisions written earlier are kept.
                    ud_str += ",H3001" & ud_div.ToString("d2") & "='" & SqlText(dr("tb2_H0001")) & "'"
                    ' With ud_div 3, these lines target H300203, H300303 and H300403, which are
                    ' among the tb1 columns selected for divisions 01 to 09.
                    ud_str += ",H3002" & ud_div.ToString("d2") & "='" & SqlText(dr("tb2_H0002")) & "'"
                    ud_str += ",H3003" & ud_div.ToString("d2") & "='" & SqlText(dr("tb2_H0003")) & "'"
                    ud_str += ",H3004" & ud_div.ToString("d2") & "='" & SqlText(dr("tb2_H0004")) & "'"
                    ' The work row's H0040 came from the source H0010, so for ud_div 5 the source
                    ' H0010 ends up in H304005.
                    ud_str += ",H3040" & ud_div.ToString("d2") & "='" & SqlText(dr("tb2_H0040")) & "'"
                    ' These two values are written without quotes, unlike the four above. Note
                    ' that H0042 goes to H3041xx and H0047 goes to H3046xx.
                    ud_str += ",H3041" & ud_div.ToString("d2") & "=" & dr("tb2_H0042")
                    ' H07更33 reads H30410n as its nine category amounts and H30460n as the factors
                    ' it multiplies by, so these values feed its totals. For ud_div 2, H0042 lands
                    ' in H304102 and H0047 in H304602.
                    ud_str += ",H3046" & ud_div.ToString("d2") & "=" & dr("tb2_H0047")

                    ' H3201 and the other totals are not adjusted to the new H30410n values here;
                    ' H07更33 recomputes H3201, H3203, H3204, H3207, H3208, H3209, H3211 and H3213.
                    ud_str += ",H3201 =  " & dr("tb1_H3201")
                    ud_str += ",H3203 =  " & dr("tb1_H3203")
                    ud_str += ",H3204 =  " & dr("tb1_H3204")
                    ud_str += ",H3207 =  " & dr("tb1_H3207")
                    ud_str += ",H3208 =  " & dr("tb1_H3208")
                    ud_str += ",H3209 =  " & dr("tb1_H3209")
                    ud_str += ",H3211 =  " & dr("tb1_H3211")
                    ud_str += ",H3213 =  " & dr("tb1_H3213")
                    ud_str += ",H3214 =  " & dr("tb1_H3214")
                    ud_str += ",H3217 =  " & dr("tb1_H3217")
                    ud_str += ",H3218 =  " & dr("tb1_H3218")
                    ud_str += ",H3219 =  " & dr("tb1_H3219")

                    ' PKSEQ comes from the joined tb1 row, so each UPDATE touches exactly the row
                    ' it was built from.
                    ud_str += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' The reader is still open while each UPDATE runs. A failing UPDATE leaves the
                    ' loop through the Catch, so later rows are skipped.
                    _database.ExecuteSql(ud_str)
                End While
            End If

            ' An empty result still counts as success.
            rtn = True
        Catch ex As Exception
            ' Errors are rethrown with the method name in front of the message. So the function
            ' returns True whenever it returns at all.
            Throw New Exception("H07更32 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the error path.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return rtn

    End Function
End Class

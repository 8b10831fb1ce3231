' Copies per-division figures from the work table HENY08WK into numbered column slots of HENY08032
' for the current fiscal year and prefecture. One SELECT joins the two tables, then an UPDATE is
' built as a string for each joined row and sent through _database.ExecuteSql while the reader
' from ExecuteSql2 is still open. The class members FiscalYear, PrefectureNumber, InsurerNumber
' and _database must be set before the call, since they scope the query and carry the connection.
Partial Public Class ClsKousinH

    '*******************************
    '機能：更新：Ｈ７０３　更新３２
    '戻値：True:OK、False:NG
    '*******************************
    Public Function H0703更32(gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose the reader whether the query
        ' succeeded or not.
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        ' Because the Catch always rethrows, the function either returns True or raises an
        ' exception; False is never returned.
        Dim rtn As Boolean = False

        ' Every column is aliased with its table prefix so that DIV, which both tables have, can
        ' be read separately as tb1_DIV and tb2_DIV; the slotted columns are listed for suffixes
        ' 01 through 07.
        Dim sSql As String = "select "
        sSql &= " tb1.PKSEQ as tb1_PKSEQ"
        sSql &= ",tb1.NENDO as tb1_NENDO"
        sSql &= ",tb1.TUKI as tb1_TUKI"
        sSql &= ",tb1.TCD as tb1_TCD"
        sSql &= ",tb1.HCD as tb1_HCD"
        sSql &= ",tb1.DIV as tb1_DIV"
        sSql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sSql &= ",tb1.H3021 as tb1_H3021"
        sSql &= ",tb1.H3023 as tb1_H3023"
        sSql &= ",tb1.H3031 as tb1_H3031"
        sSql &= ",tb1.H3033 as tb1_H3033"
        sSql &= ",tb1.H300101 as tb1_H300101"
        sSql &= ",tb1.H300102 as tb1_H300102"
        sSql &= ",tb1.H300103 as tb1_H300103"
        sSql &= ",tb1.H300104 as tb1_H300104"
        sSql &= ",tb1.H300105 as tb1_H300105"
        sSql &= ",tb1.H300106 as tb1_H300106"
        sSql &= ",tb1.H300107 as tb1_H300107"
        sSql &= ",tb1.H300201 as tb1_H300201"
        sSql &= ",tb1.H300202 as tb1_H300202"
        sSql &= ",tb1.H300203 as tb1_H300203"
        sSql &= ",tb1.H300204 as tb1_H300204"
        sSql &= ",tb1.H300205 as tb1_H300205"
        sSql &= ",tb1.H300206 as tb1_H300206"
        sSql &= ",tb1.H300207 as tb1_H300207"
        sSql &= ",tb1.H300301 as tb1_H300301"
        sSql &= ",tb1.H300302 as tb1_H300302"
        sSql &= ",tb1.H300303 as tb1_H300303"
        sSql &= ",tb1.H300304 as tb1_H300304"
        sSql &= ",tb1.H300305 as tb1_H300305"
        sSql &= ",tb1.H300306 as tb1_H300306"
        sSql &= ",tb1.H300307 as tb1_H300307"
        sSql &= ",tb1.H300401 as tb1_H300401"
        sSql &= ",tb1.H300402 as tb1_H300402"
        sSql &= ",tb1.H300403 as tb1_H300403"
        sSql &= ",tb1.H300404 as tb1_H300404"
        sSql &= ",tb1.H300405 as tb1_H300405"
        sSql &= ",tb1.H300406 as tb1_H300406"
        sSql &= ",tb1.H300407 as tb1_H300407"
        sSql &= ",tb1.H304001 as tb1_H304001"
        sSql &= ",tb1.H304002 as tb1_H304002"
        sSql &= ",tb1.H304003 as tb1_H304003"
        sSql &= ",tb1.H304004 as tb1_H304004"
        sSql &= ",tb1.H304005 as tb1_H304005"
        sSql &= ",tb1.H304006 as tb1_H304006"
        sSql &= ",tb1.H304007 as tb1_H304007"
        sSql &= ",tb1.H304101 as tb1_H304101"
        sSql &= ",tb1.H304102 as tb1_H304102"
        sSql &= ",tb1.H304103 as tb1_H304103"
        sSql &= ",tb1.H304104 as tb1_H304104"
        sSql &= ",tb1.H304105 as tb1_H304105"
        sSql &= ",tb1.H304106 as tb1_H304106"
        sSql &= ",tb1.H304107 as tb1_H304107"
        sSql &= ",tb1.H304301 as tb1_H304301"
        sSql &= ",tb1.H304302 as tb1_H304302"
        sSql &= ",tb1.H304303 as tb1_H304303"
        sSql &= ",tb1.H304304 as tb1_H304304"
        sSql &= ",tb1.H304305 as tb1_H304305"
        sSql &= ",tb1.H304306 as tb1_H304306"
        sSql &= ",tb1.H304307 as tb1_H304307"
        sSql &= ",tb1.H304401 as tb1_H304401"
        sSql &= ",tb1.H304402 as tb1_H304402"
        sSql &= ",tb1.H304403 as tb1_H304403"
        sSql &= ",tb1.H304404 as tb1_H304404"
        sSql &= ",tb1.H304405 as tb1_H304405"
        sSql &= ",tb1.H304406 as tb1_H304406"
        sSql &= ",tb1.H304407 as tb1_H304407"
        sSql &= ",tb1.H304601 as tb1_H304601"
        sSql &= ",tb1.H304602 as tb1_H304602"
        sSql &= ",tb1.H304603 as tb1_H304603"
        sSql &= ",tb1.H304604 as tb1_H304604"
        sSql &= ",tb1.H304605 as tb1_H304605"
        sSql &= ",tb1.H304606 as tb1_H304606"
        sSql &= ",tb1.H304607 as tb1_H304607"
        sSql &= ",tb1.H304701 as tb1_H304701"
        sSql &= ",tb1.H304702 as tb1_H304702"
        sSql &= ",tb1.H304703 as tb1_H304703"
        sSql &= ",tb1.H304704 as tb1_H304704"
        sSql &= ",tb1.H304705 as tb1_H304705"
        sSql &= ",tb1.H304706 as tb1_H304706"
        sSql &= ",tb1.H304707 as tb1_H304707"
        sSql &= ",tb1.H304801 as tb1_H304801"
        sSql &= ",tb1.H304802 as tb1_H304802"
        sSql &= ",tb1.H304803 as tb1_H304803"
        sSql &= ",tb1.H304804 as tb1_H304804"
        sSql &= ",tb1.H304805 as tb1_H304805"
        sSql &= ",tb1.H304806 as tb1_H304806"
        sSql &= ",tb1.H304807 as tb1_H304807"
        sSql &= ",tb1.H304901 as tb1_H304901"
        sSql &= ",tb1.H304902 as tb1_H304902"
        sSql &= ",tb1.H304903 as tb1_H304903"
        sSql &= ",tb1.H304904 as tb1_H304904"
        sSql &= ",tb1.H304905 as tb1_H304905"
        sSql &= ",tb1.H304906 as tb1_H304906"
        sSql &= ",tb1.H304907 as tb1_H304907"
        sSql &= ",tb1.H3171 as tb1_H3171"
        sSql &= ",tb1.H3173 as tb1_H3173"
        sSql &= ",tb1.H3174 as tb1_H3174"
        sSql &= ",tb1.H3177 as tb1_H3177"
        sSql &= ",tb1.H3178 as tb1_H3178"
        sSql &= ",tb1.H3179 as tb1_H3179"
        sSql &= ",tb1.H3181 as tb1_H3181"
        sSql &= ",tb1.H3183 as tb1_H3183"
        sSql &= ",tb1.H3184 as tb1_H3184"
        sSql &= ",tb1.H3187 as tb1_H3187"
        sSql &= ",tb1.H3188 as tb1_H3188"
        sSql &= ",tb1.H3189 as tb1_H3189"
        sSql &= ",tb2.DIV as tb2_DIV"
        sSql &= ",tb2.H0001 as tb2_H0001"
        sSql &= ",tb2.H0002 as tb2_H0002"
        sSql &= ",tb2.H0003 as tb2_H0003"
        sSql &= ",tb2.H0004 as tb2_H0004"
        sSql &= ",tb2.H0040 as tb2_H0040"
        sSql &= ",tb2.H0042 as tb2_H0042"
        sSql &= ",tb2.H0044 as tb2_H0044"
        sSql &= ",tb2.H0047 as tb2_H0047"
        sSql &= ",tb2.H0048 as tb2_H0048"
        sSql &= " from HENY08032 as tb1"
        ' The join is on NENDO, TCD and HCD only, so each HENY08032 row is paired with every
        ' matching HENY08WK row and may receive several updates, one per work-table DIV.
        sSql &= " inner join HENY08WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        sSql &= " "
        sSql &= " where tb1.NENDO =  '" & FiscalYear & "' "
        sSql &= " and  tb1.TCD =  " & PrefectureNumber.ToString
        ' gikbn1 is embedded as a literal so the SQL itself picks the branch: with 0, only rows
        ' whose HCD equals InsurerNumber match; with 1, every insurer whose 保険者マスタ.SEL is 1
        ' matches; any other value matches nothing, so no update runs and True is returned.
        sSql &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))"

        sSql &= " and  tb1.NENDO = tb2.NENDO"
        sSql &= "  and  tb1.TCD = tb2.TCD"
        sSql &= "  and  tb1.HCD = tb2.HCD"
        ' Caps the work-table DIV at 7, the highest slot suffix named in the select list.
        sSql &= " and tb2.DIV <= 7"
        Try
            dr = _database.ExecuteSql2(sSql)
            If dr.HasRows Then

                Dim updstr As String
                '対象データあるか？
                While dr.Read

                    updstr = "UPDATE HENY08032 SET "

                    ' Every tb1 column is written back with the same row's own value, so in effect
                    ' only the DIV-suffixed columns change; text values go through `& ""` to
                    ' become strings and have single quotes doubled, while numeric values are
                    ' concatenated unquoted as they come.
                    updstr += " NENDO =  '" & Replace(dr("tb1_NENDO") & "", "'", "''") & "'"
                    updstr += ",TCD =  " & dr("tb1_TCD")
                    updstr += ",HCD =  " & dr("tb1_HCD")
                    updstr += ",DIV =  " & dr("tb1_DIV")
                    updstr += ",CHKKEY =  '" & Replace(dr("tb1_CHKKEY") & "", "'", "''") & "'"
                    updstr += ",H3021 =  " & dr("tb1_H3021")
                    updstr += ",H3023 =  " & dr("tb1_H3023")
                    updstr += ",H3031 =  " & dr("tb1_H3031")
                    updstr += ",H3033 =  " & dr("tb1_H3033")
                    ' Converted implicitly to Integer; a null DIV would fail here and surface
                    ' through the Catch with the method-name prefix.
                    Dim div As Integer = dr("tb2_DIV")
                    ' The work-table DIV picks the target slot by two-digit suffix, e.g. DIV 3
                    ' writes H300103 through H300403 and H304003 from H0001–H0004 and H0040.
                    updstr += ",H3001" & div.ToString("d2") & "='" & Replace(dr("tb2_H0001") & "", "'", "''") & "'"
                    updstr += ",H3002" & div.ToString("d2") & "='" & Replace(dr("tb2_H0002") & "", "'", "''") & "'"
                    updstr += ",H3003" & div.ToString("d2") & "='" & Replace(dr("tb2_H0003") & "", "'", "''") & "'"
                    updstr += ",H3004" & div.ToString("d2") & "='" & Replace(dr("tb2_H0004") & "", "'", "''") & "'"
                    updstr += ",H3040" & div.ToString("d2") & "='" & Replace(dr("tb2_H0040") & "", "'", "''") & "'"
                    ' The numeric slots are fed from shifted source columns: H0042 goes to
                    ' H3041xx, H0044 to H3043xx, H0047 to H3046xx and H0048 to H3047xx, all
                    ' unquoted.
                    updstr += ",H3041" & div.ToString("d2") & "=" & dr("tb2_H0042")
                    updstr += ",H3043" & div.ToString("d2") & "=" & dr("tb2_H0044")
                    updstr += ",H3046" & div.ToString("d2") & "=" & dr("tb2_H0047")
                    updstr += ",H3047" & div.ToString("d2") & "=" & dr("tb2_H0048")
                    updstr += ",H3171 =  " & dr("tb1_H3171")
                    updstr += ",H3173 =  " & dr("tb1_H3173")
                    updstr += ",H3174 =  " & dr("tb1_H3174")
                    updstr += ",H3177 =  " & dr("tb1_H3177")
                    updstr += ",H3178 =  " & dr("tb1_H3178")
                    updstr += ",H3179 =  " & dr("tb1_H3179")
                    updstr += ",H3181 =  " & dr("tb1_H3181")
                    updstr += ",H3183 =  " & dr("tb1_H3183")
                    updstr += ",H3184 =  " & dr("tb1_H3184")
                    updstr += ",H3187 =  " & dr("tb1_H3187")
                    updstr += ",H3188 =  " & dr("tb1_H3188")
                    updstr += ",H3189 =  " & dr("tb1_H3189")


                    ' PKSEQ targets exactly the HENY08032 row that was read; if two work rows
                    ' share the same DIV for that row, the one read later overwrites the earlier
                    ' values.
                    updstr += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each row's update is executed on its own as soon as it is built, so rows
                    ' handled before a failure have already been sent.
                    _database.ExecuteSql(updstr)
                End While

            End If
            '処理終了
            rtn = True

        Catch ex As Exception

            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception.
            Throw New Exception("H0703更32 " & ex.Message, ex)

        Finally

            ' Runs after success or failure, so the reader is released even when an update throws.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If

        End Try

        Return rtn

    End Function


End Class

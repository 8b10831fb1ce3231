' Recomputes the derived totals of selected HENY08032 rows and writes each row back. The query
' uses FiscalYear, PrefectureNumber and InsurerNumber, which are read when the SELECT is built, so
' they must hold their values before the call. For each row it adds the four counts found for the
' same year, prefecture and insurer in HENY08012 and HENY08022, sums six seven-column groups, and
' issues one UPDATE keyed on PKSEQ. Option Strict Off is what lets the Object values from the
' reader go straight into Decimal variables.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports iTextSharp.text.pdf
Imports iTextSharp.text

Partial Public Class ClsKousinH

    ''' <summary>
    ''' Category chooses the insurer scope. With 0 only the row for InsurerNumber is updated. With 1
    ''' every insurer whose 保険者マスタ SEL is 1 is updated. Any other value matches neither branch, so
    ''' nothing is updated and the function still returns True. The caller sees either True or an
    ''' exception, never False, because the Catch always rethrows.
    ''' </summary>
    Public Function H0703更43(Category As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before it disposes of it.
        Dim dataReader As OdbcDataReader = Nothing

        ' Stays False only until the loop completes; an exception leaves by the rethrow instead,
        ' so this value is never returned.
        H0703更43 = False


        ' The SELECT aliases every column with a tb1_ prefix, and the loop below reads the columns
        ' by those aliases, so a renamed alias here must also be renamed there.
        Dim strSql As String = "select "
        strSql += " " & "tb1.PKSEQ as tb1_PKSEQ"
        strSql += "," & "tb1.NENDO as tb1_NENDO"
        strSql += "," & "tb1.TUKI as tb1_TUKI"
        strSql += "," & "tb1.TCD as tb1_TCD"
        strSql += "," & "tb1.HCD as tb1_HCD"
        strSql += "," & "tb1.DIV as tb1_DIV"
        strSql += "," & "tb1.CHKKEY as tb1_CHKKEY"
        strSql += "," & "tb1.H4021 as tb1_H4021"
        strSql += "," & "tb1.H4023 as tb1_H4023"
        strSql += "," & "tb1.H4031 as tb1_H4031"
        strSql += "," & "tb1.H4033 as tb1_H4033"
        strSql += "," & "tb1.H404101 as tb1_H404101"
        strSql += "," & "tb1.H404102 as tb1_H404102"
        strSql += "," & "tb1.H404103 as tb1_H404103"
        strSql += "," & "tb1.H404104 as tb1_H404104"
        strSql += "," & "tb1.H404105 as tb1_H404105"
        strSql += "," & "tb1.H404106 as tb1_H404106"
        strSql += "," & "tb1.H404107 as tb1_H404107"
        strSql += "," & "tb1.H404301 as tb1_H404301"
        strSql += "," & "tb1.H404302 as tb1_H404302"
        strSql += "," & "tb1.H404303 as tb1_H404303"
        strSql += "," & "tb1.H404304 as tb1_H404304"
        strSql += "," & "tb1.H404305 as tb1_H404305"
        strSql += "," & "tb1.H404306 as tb1_H404306"
        strSql += "," & "tb1.H404307 as tb1_H404307"
        strSql += "," & "tb1.H404401 as tb1_H404401"
        strSql += "," & "tb1.H404402 as tb1_H404402"
        strSql += "," & "tb1.H404403 as tb1_H404403"
        strSql += "," & "tb1.H404404 as tb1_H404404"
        strSql += "," & "tb1.H404405 as tb1_H404405"
        strSql += "," & "tb1.H404406 as tb1_H404406"
        strSql += "," & "tb1.H404407 as tb1_H404407"
        strSql += "," & "tb1.H404601 as tb1_H404601"
        strSql += "," & "tb1.H404602 as tb1_H404602"
        strSql += "," & "tb1.H404603 as tb1_H404603"
        strSql += "," & "tb1.H404604 as tb1_H404604"
        strSql += "," & "tb1.H404605 as tb1_H404605"
        strSql += "," & "tb1.H404606 as tb1_H404606"
        strSql += "," & "tb1.H404607 as tb1_H404607"
        strSql += "," & "tb1.H404701 as tb1_H404701"
        strSql += "," & "tb1.H404702 as tb1_H404702"
        strSql += "," & "tb1.H404703 as tb1_H404703"
        strSql += "," & "tb1.H404704 as tb1_H404704"
        strSql += "," & "tb1.H404705 as tb1_H404705"
        strSql += "," & "tb1.H404706 as tb1_H404706"
        strSql += "," & "tb1.H404707 as tb1_H404707"
        strSql += "," & "tb1.H404801 as tb1_H404801"
        strSql += "," & "tb1.H404802 as tb1_H404802"
        strSql += "," & "tb1.H404803 as tb1_H404803"
        strSql += "," & "tb1.H404804 as tb1_H404804"
        strSql += "," & "tb1.H404805 as tb1_H404805"
        strSql += "," & "tb1.H404806 as tb1_H404806"
        strSql += "," & "tb1.H404807 as tb1_H404807"
        strSql += "," & "tb1.H404901 as tb1_H404901"
        strSql += "," & "tb1.H404902 as tb1_H404902"
        strSql += "," & "tb1.H404903 as tb1_H404903"
        strSql += "," & "tb1.H404904 as tb1_H404904"
        strSql += "," & "tb1.H404905 as tb1_H404905"
        strSql += "," & "tb1.H404906 as tb1_H404906"
        strSql += "," & "tb1.H404907 as tb1_H404907"
        strSql += "," & "tb1.H4171 as tb1_H4171"
        strSql += "," & "tb1.H4173 as tb1_H4173"
        strSql += "," & "tb1.H4174 as tb1_H4174"
        strSql += "," & "tb1.H4177 as tb1_H4177"
        strSql += "," & "tb1.H4178 as tb1_H4178"
        strSql += "," & "tb1.H4179 as tb1_H4179"
        strSql += "," & "tb1.H4181 as tb1_H4181"
        strSql += "," & "tb1.H4183 as tb1_H4183"
        strSql += "," & "tb1.H4184 as tb1_H4184"
        strSql += "," & "tb1.H4187 as tb1_H4187"
        strSql += "," & "tb1.H4188 as tb1_H4188"
        strSql += "," & "tb1.H4189 as tb1_H4189"
        strSql += " from " & "HENY08032 as tb1"
        ' FiscalYear goes in as a quoted string with its apostrophes doubled, while
        ' PrefectureNumber and InsurerNumber below go in unquoted as numbers.
        strSql += "  where tb1.NENDO = " & " '" & Replace(CStr(FiscalYear), "'", "''") & "' "
        ' Only rows of the prefecture in PrefectureNumber are updated, whatever the Category.
        strSql += " " & " and  tb1.TCD = " & " " & PrefectureNumber.ToString & " "
        ' Category is written into the SQL as a literal, which gives two branches. For Category 0
        ' the test becomes "HCD = InsurerNumber and 0 = 0" or "SEL = 1 and 0 = 1", so only the
        ' single insurer matches. For Category 1 the first branch becomes "1 = 0", which is false,
        ' so the per-row subquery on 保険者マスタ with the same TCD and HCD decides.
        strSql += " " & " and  ((tb1.HCD = " & " " & InsurerNumber.ToString & " " & " and  " & " " & Category.ToString & " " & "= 0)" _
                & " or ( (select SEL from 保険者マスタ" _
                & " where  TCD = tb1.TCD  and  HCD = tb1.HCD) " _
                & " = 1  and  " & " " & Category.ToString & "= 1))"

        ' This HCD range applies to both Category branches, so a single InsurerNumber outside 300
        ' to 887 selects nothing.
        strSql += " " & " and  tb1.HCD between 300 and 887 "

        ' Any failure, from the query, a column conversion or an UPDATE, goes to the Catch below.
        ' Rows already updated before the failure keep their new values, because each UPDATE runs
        ' on its own.
        Try

            ''SQL実行
            dataReader = _database.ExecuteSql2(strSql)

            ' If no row matches, the loop is skipped and the function still reports success.
            If dataReader.HasRows = True Then

                ' Each row is read, recomputed and written back before the next Read, so each
                ' UPDATE is sent while the reader is still open.
                While (dataReader.Read())

                    '変数の定義
                    '前期'後期'通年
                    Dim 被保険者数 As Decimal = Refer2("HENY08012", "H4021", _
                                  "NENDO = " & "'" & dataReader("tb1_NENDO") & "'" & " And " _
                                              & "TCD" & " = " & dataReader("tb1_TCD") & " And " _
                                              & "HCD" & " = " & dataReader("tb1_HCD"), "") _
                          + Refer2("HENY08022", "H4021", _
                                  "NENDO = " & "'" & dataReader("tb1_NENDO") & "'" & " And " _
                                              & "TCD" & " = " & dataReader("tb1_TCD") & " And " _
                                              & "HCD" & " = " & dataReader("tb1_HCD"), "")

                    ' Same pattern as 被保険者数: the same key is looked up in HENY08012 and in
                    ' HENY08022, and the two results are added. For example, 120 and 80 give H4023
                    ' = 200.
                    Dim 受診者数 As Decimal = Refer2("HENY08012", "H4023", _
                                  "NENDO = " & "'" & dataReader("tb1_NENDO") & "'" & " And " _
                                              & "TCD" & " = " & dataReader("tb1_TCD") & " And " _
                                              & "HCD" & " = " & dataReader("tb1_HCD"), "") _
                          + Refer2("HENY08022", "H4023", _
                                  "NENDO = " & "'" & dataReader("tb1_NENDO") & "'" & " And " _
                                              & "TCD" & " = " & dataReader("tb1_TCD") & " And " _
                                              & "HCD" & " = " & dataReader("tb1_HCD"), "")

                    ' The third of the four two-table sums, taken from column H4031.
                    Dim 対象人数 As Decimal = Refer2("HENY08012", "H4031", _
                                  "NENDO = " & "'" & dataReader("tb1_NENDO") & "'" & " And " _
                                              & "TCD" & " = " & dataReader("tb1_TCD") & " And " _
                                              & "HCD" & " = " & dataReader("tb1_HCD"), "") _
                          + Refer2("HENY08022", "H4031", _
                                  "NENDO = " & "'" & dataReader("tb1_NENDO") & "'" & " And " _
                                              & "TCD" & " = " & dataReader("tb1_TCD") & " And " _
                                              & "HCD" & " = " & dataReader("tb1_HCD"), "")

                    ' The fourth two-table sum, taken from column H4033; all four are written back
                    ' over the row's own H4021 to H4033.
                    Dim 受診人数 As Decimal = Refer2("HENY08012", "H4033", _
                                  "NENDO = " & "'" & dataReader("tb1_NENDO") & "'" & " And " _
                                              & "TCD" & " = " & dataReader("tb1_TCD") & " And " _
                                              & "HCD" & " = " & dataReader("tb1_HCD"), "") _
                          + Refer2("HENY08022", "H4033", _
                                  "NENDO = " & "'" & dataReader("tb1_NENDO") & "'" & " And " _
                                              & "TCD" & " = " & dataReader("tb1_TCD") & " And " _
                                              & "HCD" & " = " & dataReader("tb1_HCD"), "")


                    ''男 合計
                    Dim H404101 As Decimal = dataReader("tb1_H404101")
                    ' Assigning a reader value to Decimal converts it implicitly, so a NULL in any
                    ' of these 42 columns cannot convert and throws. The Catch then wraps that
                    ' exception.
                    Dim H404102 As Decimal = dataReader("tb1_H404102")
                    Dim H404103 As Decimal = dataReader("tb1_H404103")
                    Dim H404104 As Decimal = dataReader("tb1_H404104")
                    Dim H404105 As Decimal = dataReader("tb1_H404105")
                    Dim H404106 As Decimal = dataReader("tb1_H404106")
                    Dim H404107 As Decimal = dataReader("tb1_H404107")

                    ''女 合計
                    Dim H404301 As Decimal = dataReader("tb1_H404301")
                    Dim H404302 As Decimal = dataReader("tb1_H404302")
                    Dim H404303 As Decimal = dataReader("tb1_H404303")
                    Dim H404304 As Decimal = dataReader("tb1_H404304")
                    Dim H404305 As Decimal = dataReader("tb1_H404305")
                    Dim H404306 As Decimal = dataReader("tb1_H404306")
                    Dim H404307 As Decimal = dataReader("tb1_H404307")

                    ''受診 該当者数
                    Dim H404401 As Decimal = dataReader("tb1_H404401")
                    Dim H404402 As Decimal = dataReader("tb1_H404402")
                    Dim H404403 As Decimal = dataReader("tb1_H404403")
                    Dim H404404 As Decimal = dataReader("tb1_H404404")
                    Dim H404405 As Decimal = dataReader("tb1_H404405")
                    Dim H404406 As Decimal = dataReader("tb1_H404406")
                    Dim H404407 As Decimal = dataReader("tb1_H404407")

                    ''受診 受診者数
                    Dim H404701 As Decimal = dataReader("tb1_H404701")
                    Dim H404702 As Decimal = dataReader("tb1_H404702")
                    Dim H404703 As Decimal = dataReader("tb1_H404703")
                    Dim H404704 As Decimal = dataReader("tb1_H404704")
                    Dim H404705 As Decimal = dataReader("tb1_H404705")
                    Dim H404706 As Decimal = dataReader("tb1_H404706")
                    Dim H404707 As Decimal = dataReader("tb1_H404707")

                    ''非受診 対象人数
                    Dim H404801 As Decimal = dataReader("tb1_H404801")
                    Dim H404802 As Decimal = dataReader("tb1_H404802")
                    Dim H404803 As Decimal = dataReader("tb1_H404803")
                    Dim H404804 As Decimal = dataReader("tb1_H404804")
                    Dim H404805 As Decimal = dataReader("tb1_H404805")
                    Dim H404806 As Decimal = dataReader("tb1_H404806")
                    Dim H404807 As Decimal = dataReader("tb1_H404807")

                    ''非受診 受診人数
                    Dim H404901 As Decimal = dataReader("tb1_H404901")
                    Dim H404902 As Decimal = dataReader("tb1_H404902")
                    Dim H404903 As Decimal = dataReader("tb1_H404903")
                    Dim H404904 As Decimal = dataReader("tb1_H404904")
                    Dim H404905 As Decimal = dataReader("tb1_H404905")
                    Dim H404906 As Decimal = dataReader("tb1_H404906")
                    Dim H404907 As Decimal = dataReader("tb1_H404907")

                    ' 男 is the sum of the seven H40410x columns. For example, 1+2+3+4+5+6+7 gives
                    ' 28, which is stored in H4171 and also goes into H4181.
                    Dim 男 As Decimal = H404101 + H404102 + H404103 _
                                                   + H404104 + H404105 + H404106 _
                                                   + H404107

                    ' 女 is the sum of the seven H40430x columns; it is stored in H4173 and also
                    ' goes into H4183.
                    Dim 女 As Decimal = H404301 + H404302 + H404303 _
                                                   + H404304 + H404305 + H404306 _
                                                   + H404307

                    ' 合計 sums the H40470x group, not the 男 and 女 totals; it is stored in H4177 and
                    ' also goes into H4187.
                    Dim 合計 As Decimal = H404701 + H404702 + H404703 _
                                                   + H404704 + H404705 + H404706 _
                                                   + H404707

                    ''データ更新
                    strSql = "UPDATE HENY08032 SET "
                    ' The key and identifying columns are set to the values just read, so they
                    ' stay as they were; the row is located by PKSEQ alone.
                    strSql += " NENDO =  " & "'" & dataReader("tb1_NENDO") & "'"
                    strSql += "," & "TCD =  " & dataReader("tb1_TCD")
                    strSql += "," & "HCD =  " & dataReader("tb1_HCD")
                    strSql += "," & "DIV =  " & dataReader("tb1_DIV")
                    ' CHKKEY is the only text value taken from the row, so it is the only one here
                    ' whose apostrophes are doubled before quoting.
                    strSql += "," & "CHKKEY =  " & "'" & dataReader("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' These four columns are overwritten with the two-table sums, not with their
                    ' own stored values.
                    strSql += "," & "H4021 =  " & 被保険者数
                    strSql += "," & "H4023 =  " & 受診者数
                    strSql += "," & "H4031 =  " & 対象人数
                    strSql += "," & "H4033 =  " & 受診人数

                    strSql += "," & "H404101 =  " & H404101
                    strSql += "," & "H404102 =  " & H404102
                    strSql += "," & "H404103 =  " & H404103
                    strSql += "," & "H404104 =  " & H404104
                    strSql += "," & "H404105 =  " & H404105
                    strSql += "," & "H404106 =  " & H404106
                    strSql += "," & "H404107 =  " & H404107

                    strSql += "," & "H404301 =  " & H404301
                    strSql += "," & "H404302 =  " & H404302
                    strSql += "," & "H404303 =  " & H404303
                    strSql += "," & "H404304 =  " & H404304
                    strSql += "," & "H404305 =  " & H404305
                    strSql += "," & "H404306 =  " & H404306
                    strSql += "," & "H404307 =  " & H404307

                    strSql += "," & "H404401 =  " & H404401
                    strSql += "," & "H404402 =  " & H404402
                    strSql += "," & "H404403 =  " & H404403
                    strSql += "," & "H404404 =  " & H404404
                    strSql += "," & "H404405 =  " & H404405
                    strSql += "," & "H404406 =  " & H404406
                    strSql += "," & "H404407 =  " & H404407

                    ' The H40460x group is copied back unchanged and is not part of any total this
                    ' method computes.
                    strSql += "," & "H404601 =  " & dataReader("tb1_H404601")
                    strSql += "," & "H404602 =  " & dataReader("tb1_H404602")
                    strSql += "," & "H404603 =  " & dataReader("tb1_H404603")
                    strSql += "," & "H404604 =  " & dataReader("tb1_H404604")
                    strSql += "," & "H404605 =  " & dataReader("tb1_H404605")
                    strSql += "," & "H404606 =  " & dataReader("tb1_H404606")
                    strSql += "," & "H404607 =  " & dataReader("tb1_H404607")

                    strSql += "," & "H404701 =  " & H404701
                    strSql += "," & "H404702 =  " & H404702
                    strSql += "," & "H404703 =  " & H404703
                    strSql += "," & "H404704 =  " & H404704
                    strSql += "," & "H404705 =  " & H404705
                    strSql += "," & "H404706 =  " & H404706
                    strSql += "," & "H404707 =  " & H404707

                    strSql += "," & "H404801 =  " & H404801
                    strSql += "," & "H404802 =  " & H404802
                    strSql += "," & "H404803 =  " & H404803
                    strSql += "," & "H404804 =  " & H404804
                    strSql += "," & "H404805 =  " & H404805
                    strSql += "," & "H404806 =  " & H404806
                    strSql += "," & "H404807 =  " & H404807

                    strSql += "," & "H404901 =  " & H404901
                    strSql += "," & "H404902 =  " & H404902
                    strSql += "," & "H404903 =  " & H404903
                    strSql += "," & "H404904 =  " & H404904
                    strSql += "," & "H404905 =  " & H404905
                    strSql += "," & "H404906 =  " & H404906
                    strSql += "," & "H404907 =  " & H404907

                    strSql += "," & "H4171 =  " & 男
                    strSql += "," & "H4173 =  " & 女

                    ' In VB + binds tighter than &, so the seven values are added first and only
                    ' the total is appended. For example, 1 through 7 append "28", not the digits
                    ' one after another.
                    strSql += "," & "H4174 =  " & H404401 + H404402 + H404403 _
                                                + H404404 + H404405 + H404406 _
                                                + H404407

                    strSql += "," & "H4177 =  " & 合計

                    ' H4178 is the sum of the H40480x group, added up before it is appended, as
                    ' with H4174.
                    strSql += "," & "H4178 =  " & H404801 + H404802 + H404803 _
                                                + H404804 + H404805 + H404806 _
                                                + H404807

                    ' H4179 is the sum of the H40490x group, added up before it is appended.
                    strSql += "," & "H4179 =  " & H404901 + H404902 + H404903 _
                                                + H404904 + H404905 + H404906 _
                                        + H404907

                    ' H4181 adds a two-table sum, a second two-table sum and 男. For example, 被保険者数
                    ' 200, 対象人数 50 and 男 28 give 278.
                    strSql += "," & "H4181 =  " & 被保険者数 + 対象人数 + 男

                    ' H4183 has the same shape as H4181, but uses 受診者数, 受診人数 and 女.
                    strSql += "," & "H4183 =  " & 受診者数 + 受診人数 + 女

                    ' H4184, H4188 and H4189 are written back with their own stored values and are
                    ' not recomputed.
                    strSql += "," & "H4184 =  " & dataReader("tb1_H4184")
                    ' H4187 uses the same two lookup sums as H4183, but adds 合計 where H4183 adds
                    ' 女.
                    strSql += "," & "H4187 =  " & 受診者数 + 受診人数 + 合計
                    strSql += "," & "H4188 =  " & dataReader("tb1_H4188")
                    strSql += "," & "H4189 =  " & dataReader("tb1_H4189")

                    ' PKSEQ alone identifies the row, so each pass through the loop updates
                    ' exactly the row it just read.
                    strSql += " where PKSEQ = " & dataReader("tb1_PKSEQ") & ";"

                    ''更新時書込み
                    _database.ExecuteSql(strSql)

                End While

            End If

            '後処理
            H0703更43 = True

        Catch ex As Exception
            ' The message gets the method name as a prefix, and the original exception is kept as
            ' the inner exception for diagnosis.
            Throw New Exception("H0703更43 " + ex.Message, ex)
        Finally
            ' Runs on success and on failure alike, so the reader is released even when an UPDATE
            ' throws partway through.
            If dataReader IsNot Nothing Then
                dataReader.Dispose()
            End If
        End Try

    End Function

End Class

' Recalculates the 様式Z rows for the class's FiscalYear and PrefectureNumber, either for the single
' InsurerNumber or for every insurer flagged in 保険者マスタ. Each matched row is read, its figures are
' pulled again from the other 様式 tables through Refer2 with the same year, prefecture and insurer,
' and the row is rewritten by PKSEQ. Z019 is rebuilt as the total of the looked-up amounts plus
' several amounts kept from the row itself. Updates run one row at a time while the reader is
' still open, and the reader is disposed whether the loop finishes or fails.
Option Explicit On

Imports System.Data.Odbc
Imports System.Math

Partial Public Class ClsKousinC

    ''========================================================================================
    '''<summary>
    ''' 更新処理・様式Z(年度、都道府県、保険者)
    ''' </summary>
    Public Function 変0Z更(ByVal gikbn1 As Integer) As Boolean
        ' Reader over the selected 様式Z rows; declared outside the Try so the Finally block can
        ' dispose it.
        Dim dr As OdbcDataReader = Nothing
        ' Stays False until the whole loop finishes; any failure leaves the method by the rethrow,
        ' so a normal return is always True.
        Dim ret As Boolean = False

        ' Several of the selected columns are read back only as tb1_ aliases inside the loop; the
        ' rest are selected but not read.
        Dim sql As String = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.年度 as tb1_年度"
        sql += ",tb1.都道府県番号 as tb1_都道府県番号"
        sql += ",tb1.保険者番号 as tb1_保険者番号"
        sql += ",tb1.Z011 as tb1_Z011"
        sql += ",tb1.Z011A as tb1_Z011A"
        sql += ",tb1.Z011B as tb1_Z011B"
        sql += ",tb1.Z012 as tb1_Z012"
        sql += ",tb1.Z013 as tb1_Z013"
        sql += ",tb1.Z014 as tb1_Z014"
        sql += ",tb1.Z014A as tb1_Z014A"
        sql += ",tb1.Z015 as tb1_Z015"
        sql += ",tb1.Z016 as tb1_Z016"
        sql += ",tb1.Z017 as tb1_Z017"
        sql += ",tb1.Z019 as tb1_Z019"
        sql += ",tb1.Z026 as tb1_Z026"
        sql += ",tb1.Z033 as tb1_Z033"
        sql += ",tb1.Z053 as tb1_Z053"
        sql += ",tb1.Z068 as tb1_Z068"
        sql += ",tb1.Z089 as tb1_Z089"
        sql += ",tb1.Z034 as tb1_Z034"
        sql += ",tb1.Z055 as tb1_Z055"
        sql += ",tb1.Z051 as tb1_Z051"
        sql += ",tb1.Z057 as tb1_Z057"
        sql += ",tb1.Z054 as tb1_Z054"
        sql += ",tb1.Z062 as tb1_Z062"
        sql += ",tb1.Z061 as tb1_Z061"
        sql += ",tb1.Z064 as tb1_Z064"
        sql += ",tb1.Z065 as tb1_Z065"
        sql += ",tb1.Z067 as tb1_Z067"
        sql += ",tb1.Z058 as tb1_Z058"
        sql += ",tb1.Z071 as tb1_Z071"
        sql += ",tb1.Z072 as tb1_Z072"
        sql += ",tb1.Z069 as tb1_Z069"
        sql += ",tb1.Z078 as tb1_Z078"
        sql += ",tb1.Z079 as tb1_Z079"
        sql += ",tb1.Z081 as tb1_Z081"
        sql += ",tb1.Z083 as tb1_Z083"
        sql += ",tb1.Z084 as tb1_Z084"
        sql += ",tb1.Z085 as tb1_Z085"
        sql += ",tb1.Z086 as tb1_Z086"
        sql += ",tb1.Z037 as tb1_Z037"
        sql += ",tb1.Z075 as tb1_Z075"
        sql += ",tb1.Z076 as tb1_Z076"
        sql += ",tb1.Z090 as tb1_Z090"
        sql += ",tb1.Z901 as tb1_Z901"
        sql += ",tb1.Z902 as tb1_Z902"
        sql += ",tb1.Z903 as tb1_Z903"
        sql += ",tb1.Z077 as tb1_Z077"
        sql += ",tb1.入力フラグ01 as tb1_入力フラグ01"
        sql += ",tb1.省令8条 as tb1_省令8条"
        sql += ",tb1.Z077X as tb1_Z077X"
        sql += ",tb1.Z901X as tb1_Z901X"
        sql += ",tb1.Z902X as tb1_Z902X"
        sql += ",tb1.Z903X as tb1_Z903X"
        sql += ",tb1.Z102 as tb1_Z102"
        sql += ",tb1.Z103 as tb1_Z103"
        sql += ",tb1.Z104 as tb1_Z104"
        sql += " from 様式Z as tb1"
        ' gikbn1 is written into the SQL as a literal, so the database evaluates "0 = 0" or "1 =
        ' 1". With gikbn1 = 0 only the row for InsurerNumber matches. With 1, every insurer in the
        ' prefecture whose 保険者マスタ row (TCD, HCD) has SEL = 1 matches. With any other value both
        ' branches are false, so nothing is selected and the method still returns True.
        sql += "  where tb1.年度 =  '" & FiscalYear & "' " _
        & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString() & " " _
        & " and  (( " & gikbn1.ToString() & " = 0 " _
        & " and  tb1.保険者番号 =  " & InsurerNumber.ToString() & ") " _
        & " or  ( " & gikbn1.ToString() & "= 1 " _
        & " and   (select SEL from 保険者マスタ " _
        & "where  TCD = tb1.都道府県番号 " _
        & " and  HCD = tb1.保険者番号) " _
        & " = 1)) "
        Try
            dr = _database.ExecuteSql2(sql)

            ' With no matching rows the loop is skipped and nothing is updated.
            If dr.HasRows = True Then

                ' データが読めるとき
                While dr.Read

                    ' These reads convert the column object implicitly, so a DBNull in any of them
                    ' raises an exception that ends the whole run.
                    Dim y1 As Date = dr("tb1_年度")
                    Dim td As Decimal = dr("tb1_都道府県番号")
                    Dim hkc As Decimal = dr("tb1_保険者番号")
                    ' Z033, Z034 and Z055 are not refreshed by this method; their stored values
                    ' only feed the Z019 total.
                    Dim w1 As Decimal = dr("tb1_Z033")
                    Dim w2 As Decimal = dr("tb1_Z034")
                    Dim w3 As Decimal = dr("tb1_Z055")
                    ' Z901, Z902, Z903 and Z077 are likewise taken as stored and only added into
                    ' Z019.
                    Dim z901 As Decimal = dr("tb1_Z901")
                    Dim z902 As Decimal = dr("tb1_Z902")
                    Dim z903 As Decimal = dr("tb1_Z903")
                    Dim z077 As Decimal = dr("tb1_Z077")

                    ' Every lookup uses the current row's year, prefecture and insurer. The column
                    ' argument can be an expression, as with F024+O104 summing two columns of
                    ' 様式OF.
                    Dim z026 As Decimal = Refer2("様式OF", "F024+O104", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z053 As Decimal = Refer2("様式T", "T044", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z068 As Decimal = Refer2("様式AM", "A601", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z089 As Decimal = Refer2("様式AM2", "A601", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z051 As Decimal = Refer2("様式AC", "AC013", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z057 As Decimal = Refer2("様式AD", "AD023", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z054 As Decimal = Refer2("様式U", "A023", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z062 As Decimal = Refer2("様式AG", "A023", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z061 As Decimal = Refer2("様式AF", "A051", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z064 As Decimal = Refer2("様式AI", "A037", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z065 As Decimal = Refer2("様式AJ", "A023", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z067 As Decimal = Refer2("様式AL", "A104", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z058 As Decimal = Refer2("様式AE", "A031", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    ' Z071 adds column A012 from both 様式AR and 様式AR2.
                    Dim z071 As Decimal = Refer2("様式AR", "A012", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "") + Refer2("様式AR2", "A012", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z072 As Decimal = Refer2("様式AS", "A015", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    ' Z069 adds three tables, each with its own column: A051 of 様式AP, A081 of
                    ' 様式AP2 and A151 of 様式AP3.
                    Dim z069 As Decimal = Refer2("様式AP", "A051", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "") + Refer2("様式AP2", "A081", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "") + Refer2("様式AP3", "A151", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z078 As Decimal = Refer2("様式AT", "A012", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z079 As Decimal = Refer2("様式AU", "A012", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z081 As Decimal = Refer2("様式AW", "A012", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z083 As Decimal = Refer2("様式AY", "A033", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z084 As Decimal = Refer2("様式AZ", "A023", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z085 As Decimal = Refer2("様式BA", "A022", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z086 As Decimal = Refer2("様式BB", "A012", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z037 As Decimal = Refer2("様式Q", "Q023", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z075 As Decimal = Refer2("様式BE", "A013", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z076 As Decimal = Refer2("様式BF", "A111", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z090 As Decimal = Refer2("様式BG", "A013", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    ' The text columns fall back to an empty string when NULL, so the later
                    ' Replace and quoting always get a string.
                    Dim z0771 As String = If(IsDBNull(dr("tb1_Z077X")), "", dr("tb1_Z077X"))
                    Dim z9011 As String = If(IsDBNull(dr("tb1_Z901X")), "", dr("tb1_Z901X"))
                    Dim z9021 As String = If(IsDBNull(dr("tb1_Z902X")), "", dr("tb1_Z902X"))
                    Dim z9031 As String = If(IsDBNull(dr("tb1_Z903X")), "", dr("tb1_Z903X"))
                    Dim z102 As Decimal = Refer2("様式BJ", "A023", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z103 As Decimal = Refer2("様式BK", "A081", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim z104 As Decimal = Refer2("様式BL", "A051", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    Dim sql2 As String = "UPDATE 様式Z SET "
                    ' Z011 through Z015 are written straight from their lookups and do not take
                    ' part in the Z019 total.
                    sql2 += " Z011 =  " & Refer2("様式21", "Z105", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    sql2 += ",Z011A =  " & Refer2("様式032", "A091", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    sql2 += ",Z011B =  " & Refer2("様式33", "A023", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    sql2 += ",Z012 =  " & Refer2("様式22", "Z051", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    ' When 入力フラグ01 is 1, the stored Z013 is written back unchanged. Any other flag
                    ' value replaces it with C106 from 様式24.
                    sql2 += ",Z013 =  " & If(dr("tb1_入力フラグ01") <> 1,
                                         Refer2("様式24", "C106", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, ""),
                                         dr("tb1_Z013"))
                    sql2 += ",Z014 =  " & Refer2("様式26", "D104", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    sql2 += ",Z014A =  " & Refer2("様式31", "D104", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    sql2 += ",Z015 =  " & Refer2("様式27", "E162", "年度 = '" & y1 & "' And 都道府県番号 = " & td & " And 保険者番号 = " & hkc, "")
                    ' Z019 sums the refreshed lookups with the stored w1, w2, w3, Z901, Z902, Z903
                    ' and Z077. For example, if every lookup yields 0, Z033 is 100, Z901 is 5 and
                    ' the other stored values are 0, Z019 becomes 105. The Decimal sum is turned
                    ' into text with ToString before concatenation.
                    sql2 += ",Z019 =  " + (z026 + w1 + z053 + z068 + z089 + w2 + w3 +
                                    z051 + z057 + z054 + z062 + z061 + z064 + z065 + z067 + z058 + z071 + z072 + z069 +
                                    z078 + z079 + z081 + z083 + z084 + z085 + z086 + z075 + z076 + z090 +
                                    z102 + z103 + z104 + z037 +
                                    z901 + z902 + z903 + z077).ToString()
                    ' The individual lookup results are stored in their own columns, so each Zxxx
                    ' matches the figure that went into the Z019 total.
                    sql2 += ",Z026 =  " + (z026).ToString()
                    sql2 += ",Z053 =  " + (z053).ToString()
                    sql2 += ",Z068 =  " + (z068).ToString()
                    sql2 += ",Z089 =  " + (z089).ToString()
                    sql2 += ",Z051 =  " + (z051).ToString()
                    sql2 += ",Z057 =  " + (z057).ToString()
                    sql2 += ",Z054 =  " + (z054).ToString()
                    sql2 += ",Z062 =  " + (z062).ToString()
                    sql2 += ",Z061 =  " + (z061).ToString()
                    sql2 += ",Z064 =  " + (z064).ToString()
                    sql2 += ",Z065 =  " + (z065).ToString()
                    sql2 += ",Z067 =  " + (z067).ToString()
                    sql2 += ",Z058 =  " + (z058).ToString()
                    sql2 += ",Z071 =  " + (z071).ToString()
                    sql2 += ",Z072 =  " + (z072).ToString()
                    sql2 += ",Z069 =  " + (z069).ToString()
                    sql2 += ",Z078 =  " + (z078).ToString()
                    sql2 += ",Z079 =  " + (z079).ToString()
                    sql2 += ",Z081 =  " + (z081).ToString()
                    sql2 += ",Z083 =  " + (z083).ToString()
                    sql2 += ",Z084 =  " + (z084).ToString()
                    sql2 += ",Z085 =  " + (z085).ToString()
                    sql2 += ",Z086 =  " + (z086).ToString()
                    sql2 += ",Z037 =  " + (z037).ToString()
                    sql2 += ",Z075 =  " + (z075).ToString()
                    sql2 += ",Z076 =  " + (z076).ToString()
                    sql2 += ",Z090 =  " + (z090).ToString()
                    sql2 += ",Z102 =  " + (z102).ToString()
                    sql2 += ",Z103 =  " + (z103).ToString()
                    sql2 += ",Z104 =  " + (z104).ToString()
                    ' The flag is written back as read; the method itself never changes it.
                    sql2 += ",入力フラグ01 =  " & dr("tb1_入力フラグ01")
                    ' 省令8条 comes from column 変更 of 算定省令, matched on NENDO, TCD and HCD. Single
                    ' quotes are doubled so the value stays inside one SQL string literal.
                    sql2 += ",省令8条 =  " + "'" + Replace(Refer("算定省令", "変更", "NENDO = '" & y1 & "' And TCD = " & td & " And HCD = " & hkc, ""), "'", "''") + "'"
                    ' The text columns are rewritten with their own current values, quotes doubled
                    ' for the same reason.
                    sql2 += ",Z077X = '" + Replace(z0771, "'", "''") + "'"
                    sql2 += ",Z901X = '" + Replace(z9011, "'", "''") + "'"
                    sql2 += ",Z902X = '" + Replace(z9021, "'", "''") + "'"
                    sql2 += ",Z903X = '" + Replace(z9031, "'", "''") + "'"
                    ' PKSEQ ties the update to exactly the row just read from the reader.
                    sql2 += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each row is updated as soon as it is read, so rows already processed keep
                    ' their new values if a later row fails.
                    _database.ExecuteSql(sql2)

                End While

            End If

            ' Reached only after every selected row has been updated.
            ret = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception for callers.
            Throw New Exception("変0Z更 " + ex.Message, ex)
        Finally
            ' The reader is released on both the success and the failure path.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        Return ret
    End Function
End Class

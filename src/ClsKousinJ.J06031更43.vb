' Copies per-division amounts from the work table JISY07WK into the matching rows of JISY07032,
' using one UPDATE per joined row. The SELECT joins the two tables on year, prefecture and
' insurer, and each row is visited in turn. For each row it rewrites the key fields and the
' J4042xx, J4047xx and J4048xx columns with their current values. It then writes the eight
' work-table fields into the column group whose last two digits equal tb2.DIV. A single JISY07032
' row joined to several work rows is therefore updated several times, and each pass fills a
' different suffix. Scope comes from the gikbn1 argument together with FiscalYear,
' PrefectureNumber and InsurerNumber.
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    'J06031更43　事業者負担金額の下２桁を変更する  2022/08/18
    Function J06031更43(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose whatever reader was obtained,
        ' even when ExecuteSql2 or a later step throws.
        Dim dr As OdbcDataReader = Nothing
        ' Becomes True only after every row has been processed; because failures are rethrown
        ' rather than swallowed, a normal return always yields True.
        Dim flg As Boolean = False
        ' Builds the SELECT by concatenation; every tb1 and tb2 column gets a tb1_ or tb2_
        ' prefixed alias so the reader can address same-named columns (DIV, NENDO) from both
        ' tables unambiguously.
        Dim SQL = "select "
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"
        SQL = SQL & ",tb1.J400101 as tb1_J400101"
        SQL = SQL & ",tb1.J400102 as tb1_J400102"
        SQL = SQL & ",tb1.J400103 as tb1_J400103"
        SQL = SQL & ",tb1.J400104 as tb1_J400104"
        SQL = SQL & ",tb1.J400105 as tb1_J400105"
        SQL = SQL & ",tb1.J400106 as tb1_J400106"
        SQL = SQL & ",tb1.J400107 as tb1_J400107"
        SQL = SQL & ",tb1.J400201 as tb1_J400201"
        SQL = SQL & ",tb1.J400202 as tb1_J400202"
        SQL = SQL & ",tb1.J400203 as tb1_J400203"
        SQL = SQL & ",tb1.J400204 as tb1_J400204"
        SQL = SQL & ",tb1.J400205 as tb1_J400205"
        SQL = SQL & ",tb1.J400206 as tb1_J400206"
        SQL = SQL & ",tb1.J400207 as tb1_J400207"
        SQL = SQL & ",tb1.J400301 as tb1_J400301"
        SQL = SQL & ",tb1.J400302 as tb1_J400302"
        SQL = SQL & ",tb1.J400303 as tb1_J400303"
        SQL = SQL & ",tb1.J400304 as tb1_J400304"
        SQL = SQL & ",tb1.J400305 as tb1_J400305"
        SQL = SQL & ",tb1.J400306 as tb1_J400306"
        SQL = SQL & ",tb1.J400307 as tb1_J400307"
        SQL = SQL & ",tb1.J400401 as tb1_J400401"
        SQL = SQL & ",tb1.J400402 as tb1_J400402"
        SQL = SQL & ",tb1.J400403 as tb1_J400403"
        SQL = SQL & ",tb1.J400404 as tb1_J400404"
        SQL = SQL & ",tb1.J400405 as tb1_J400405"
        SQL = SQL & ",tb1.J400406 as tb1_J400406"
        SQL = SQL & ",tb1.J400407 as tb1_J400407"
        SQL = SQL & ",tb1.J404001 as tb1_J404001"
        SQL = SQL & ",tb1.J404002 as tb1_J404002"
        SQL = SQL & ",tb1.J404003 as tb1_J404003"
        SQL = SQL & ",tb1.J404004 as tb1_J404004"
        SQL = SQL & ",tb1.J404005 as tb1_J404005"
        SQL = SQL & ",tb1.J404006 as tb1_J404006"
        SQL = SQL & ",tb1.J404007 as tb1_J404007"
        SQL = SQL & ",tb1.J404101 as tb1_J404101"
        SQL = SQL & ",tb1.J404102 as tb1_J404102"
        SQL = SQL & ",tb1.J404103 as tb1_J404103"
        SQL = SQL & ",tb1.J404104 as tb1_J404104"
        SQL = SQL & ",tb1.J404105 as tb1_J404105"
        SQL = SQL & ",tb1.J404106 as tb1_J404106"
        SQL = SQL & ",tb1.J404107 as tb1_J404107"
        SQL = SQL & ",tb1.J404201 as tb1_J404201"
        SQL = SQL & ",tb1.J404202 as tb1_J404202"
        SQL = SQL & ",tb1.J404203 as tb1_J404203"
        SQL = SQL & ",tb1.J404204 as tb1_J404204"
        SQL = SQL & ",tb1.J404205 as tb1_J404205"
        SQL = SQL & ",tb1.J404206 as tb1_J404206"
        SQL = SQL & ",tb1.J404207 as tb1_J404207"
        SQL = SQL & ",tb1.J404401 as tb1_J404401"
        SQL = SQL & ",tb1.J404402 as tb1_J404402"
        SQL = SQL & ",tb1.J404403 as tb1_J404403"
        SQL = SQL & ",tb1.J404404 as tb1_J404404"
        SQL = SQL & ",tb1.J404405 as tb1_J404405"
        SQL = SQL & ",tb1.J404406 as tb1_J404406"
        SQL = SQL & ",tb1.J404407 as tb1_J404407"
        SQL = SQL & ",tb1.J404501 as tb1_J404501"
        SQL = SQL & ",tb1.J404502 as tb1_J404502"
        SQL = SQL & ",tb1.J404503 as tb1_J404503"
        SQL = SQL & ",tb1.J404504 as tb1_J404504"
        SQL = SQL & ",tb1.J404505 as tb1_J404505"
        SQL = SQL & ",tb1.J404506 as tb1_J404506"
        SQL = SQL & ",tb1.J404507 as tb1_J404507"
        SQL = SQL & ",tb1.J404701 as tb1_J404701"
        SQL = SQL & ",tb1.J404702 as tb1_J404702"
        SQL = SQL & ",tb1.J404703 as tb1_J404703"
        SQL = SQL & ",tb1.J404704 as tb1_J404704"
        SQL = SQL & ",tb1.J404705 as tb1_J404705"
        SQL = SQL & ",tb1.J404706 as tb1_J404706"
        SQL = SQL & ",tb1.J404707 as tb1_J404707"
        SQL = SQL & ",tb1.J404801 as tb1_J404801"
        SQL = SQL & ",tb1.J404802 as tb1_J404802"
        SQL = SQL & ",tb1.J404803 as tb1_J404803"
        SQL = SQL & ",tb1.J404804 as tb1_J404804"
        SQL = SQL & ",tb1.J404805 as tb1_J404805"
        SQL = SQL & ",tb1.J404806 as tb1_J404806"
        SQL = SQL & ",tb1.J404807 as tb1_J404807"
        ' The work table's DIV chooses which two-digit column suffix of JISY07032 receives the
        ' J0001 to J0045 values below.
        SQL = SQL & ",tb2.DIV as tb2_DIV"
        SQL = SQL & ",tb2.J0001 as tb2_J0001"
        SQL = SQL & ",tb2.J0002 as tb2_J0002"
        SQL = SQL & ",tb2.J0003 as tb2_J0003"
        SQL = SQL & ",tb2.J0004 as tb2_J0004"
        SQL = SQL & ",tb2.J0040 as tb2_J0040"
        SQL = SQL & ",tb2.J0041 as tb2_J0041"
        SQL = SQL & ",tb2.J0044 as tb2_J0044"
        SQL = SQL & ",tb2.J0045 as tb2_J0045"
        ' tb1 is the row being updated; tb2 supplies the per-division values, and one tb1 row may
        ' match up to several tb2 rows.
        SQL = SQL & " from JISY07032 as tb1"
        SQL = SQL & " inner join JISY07WK as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        ' The WHERE clause has two mutually exclusive branches selected by gikbn1. For example,
        ' with gikbn1 = 0 and InsurerNumber = 12, the text becomes "(tb1.HCD = 12 and 0 = 0) or
        ' (... = 1 and 0= 1)", so only insurer 12 is touched. With gikbn1 = 1, every insurer in
        ' the prefecture whose 保険者マスタ.SEL is 1 is included. Any other gikbn1 value makes both
        ' branches false, so nothing is updated and the function still returns True.
        SQL = SQL & " " & " where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0" & ")" & " or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)" & " " & " = 1 " & " and " & "  " & gikbn1.ToString & "= 1)) and" & " " & " tb1.NENDO = tb2.NENDO" & " " & " and " & " tb1.TCD = tb2.TCD" & " " & " and " & " tb1.HCD = tb2.HCD" & " " & " and " & " tb1.DIV = 00 and tb2.DIV <= 7"

        ' Reassigned on every row; they hold the three amounts written into the DV-suffixed J4041,
        ' J4044 and J4045 columns.
        Dim A, B, C As Decimal
        Dim DV As Integer

        Try

            ' The reader stays open while each UPDATE is executed inside the loop, so rows are
            ' processed strictly one at a time.
            dr = _database.ExecuteSql2(SQL) '取得SQL実行　２．ﾘｰﾀﾞｰ取得
            ' With no matching rows the loop is skipped and the function returns True without
            ' changes.
            If dr.HasRows = True Then '読込データ有り
                Do Until dr.Read = False
                    '金額
                    A = dr("tb2_J0041") '申請額
                    ' Only B is passed through _common.Round before being written; A and C are
                    ' copied as read from the work table.
                    B = _common.Round(dr("tb2_J0044"), 4, enmRoundType.ROUND_OFF) '本人支出額(小数点以下四捨五入) 
                    C = dr("tb2_J0045") '事業者負担額(小数点以下四捨五入)　　不具合№59 2022/04/22


                    'UPDATE
                    SQL = "UPDATE JISY07032" & " " & "SET"
                    '年度 
                    SQL = SQL & " " & " NENDO =  " & "'" & Replace(dr("tb1_NENDO") & "", "'", "''") & "'"
                    '都道府県番号
                    SQL = SQL & "," & "TCD =  " & dr("tb1_TCD")
                    '保険者番号
                    SQL = SQL & "," & "HCD =  " & dr("tb1_HCD")
                    '区分 
                    SQL = SQL & "," & "DIV =  " & dr("tb1_DIV")
                    '作成日付
                    SQL = SQL & "," & "CHKKEY =  '" & Replace(dr("tb1_CHKKEY") & "", "'", "''") & "'"

                    '国所州 日雇い退職　受給者異動区分 　　　　　　　　　　　　　　
                    SQL = SQL & "," & "J404201 =  " & dr("tb1_J404201")
                    '国所州 日雇い退職　受給者数
                    SQL = SQL & "," & "J404202 =  " & dr("tb1_J404202")
                    '国所州 日雇い退職　合計金額　
                    SQL = SQL & "," & "J404203 =  " & dr("tb1_J404203")
                    '国所州 日雇い退職　現　　　　　
                    SQL = SQL & "," & "J404204 =  " & dr("tb1_J404204")
                    '国所州 日雇い退職　小　計
                    SQL = SQL & "," & "J404205 =  " & dr("tb1_J404205")

                    '国所州 日雇い独自給付　受給者異動区分
                    SQL = SQL & "," & "J404206 =  " & dr("tb1_J404206")
                    '国所州 日雇い独自給付　受給者数
                    SQL = SQL & "," & "J404207 =  " & dr("tb1_J404207")

                    '国所州 日雇い特例　合計金額
                    SQL = SQL & "," & "J404701 =  " & dr("tb1_J404701")
                    '国所州 日雇い特例　一般（現金）
                    SQL = SQL & "," & "J404702 =  " & dr("tb1_J404702")
                    '国所州 日雇い特例　一般（見舞金券）
                    SQL = SQL & "," & "J404703 =  " & dr("tb1_J404703")
                    '国所州 日雇い特例　船員（現金）
                    SQL = SQL & "," & "J404704 =  " & dr("tb1_J404704")
                    '国所州 日雇い特例　船員（見舞金券）
                    SQL = SQL & "," & "J404705 =  " & dr("tb1_J404705")

                    '国所州 日雇い特例　月分合計金額
                    SQL = SQL & "," & "J404706 =  " & dr("tb1_J404706")

                    '国所州 日雇い特例　一般（現金） 2022/01/11
                    SQL = SQL & "," & "J404707 =  " & dr("tb1_J404707")

                    '国所州 滞納処分 　件　数
                    SQL = SQL & "," & "J404801 =  " & dr("tb1_J404801")
                    '国所州 滞納処分 　合計金額
                    SQL = SQL & "," & "J404802 =  " & dr("tb1_J404802")
                    '国所州 滞納処分 　一般（現金）
                    SQL = SQL & "," & "J404803 =  " & dr("tb1_J404803")
                    '国所州 滞納処分 　一般（見舞金券）
                    SQL = SQL & "," & "J404804 =  " & dr("tb1_J404804")
                    '国所州 滞納処分 　船員（現金）
                    SQL = SQL & "," & "J404805 =  " & dr("tb1_J404805")
                    '国所州 滞納処分 　船員（見舞金券）
                    SQL = SQL & "," & "J404806 =  " & dr("tb1_J404806")

                    '国所州 滞納処分 　小　計
                    SQL = SQL & "," & "J404807 =  " & dr("tb1_J404807")

                    ' DV is formatted with "d2", so a DIV of 3 targets J400103, J400203, J400303,
                    ' J400403, J404003, J404103, J404403 and J404503. The tb2.DIV <= 7 filter
                    ' keeps suffixes within the 01 to 07 columns selected above.
                    DV = dr("tb2_DIV")
                    ' Text fields are turned into strings with & "" and have single quotes doubled
                    ' before being wrapped in quotes, so embedded apostrophes do not end the SQL
                    ' literal.
                    SQL = SQL & "," & "J4001" & DV.ToString("d2") & "=" & "'" & Replace(dr("tb2_J0001") & "", "'", "''") & "'"
                    SQL = SQL & "," & "J4002" & DV.ToString("d2") & "=" & "'" & Replace(dr("tb2_J0002") & "", "'", "''") & "'"
                    SQL = SQL & "," & "J4003" & DV.ToString("d2") & "=" & "'" & Replace(dr("tb2_J0003") & "", "'", "''") & "'"
                    SQL = SQL & "," & "J4004" & DV.ToString("d2") & "=" & "'" & Replace(dr("tb2_J0004") & "", "'", "''") & "'"
                    SQL = SQL & "," & "J4040" & DV.ToString("d2") & "=" & "'" & Replace(dr("tb2_J0040") & "", "'", "''") & "'"
                    ' The decimal amounts are concatenated unquoted, so the resulting SQL is
                    ' numeric literals rather than strings.
                    SQL = SQL & "," & "J4041" & DV.ToString("d2") & "=" & A
                    SQL = SQL & "," & "J4044" & DV.ToString("d2") & "=" & B
                    SQL = SQL & "," & "J4045" & DV.ToString("d2") & "=" & C

                    ' PKSEQ identifies the tb1 row, so repeated passes for the same row from
                    ' different tb2 divisions all land on it and leave earlier suffixes untouched.
                    SQL = SQL & " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs on its own as soon as it is built; earlier rows remain
                    ' updated if a later row fails.
                    _database.ExecuteSql(SQL)

                Loop
            End If
            flg = True

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original as InnerException, so
            ' callers can see which update routine failed.
            Throw New Exception("J06031更43 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure; dr is Nothing only if ExecuteSql2 threw before
            ' returning a reader.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' Reached only when no exception escaped, so the caller sees True on completion.
        Return flg
    End Function

End Class

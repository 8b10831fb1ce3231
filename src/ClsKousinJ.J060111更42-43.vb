' Clears and then refills per-slot figures in JISY07012 rows with DIV 3 for the current
' FiscalYear, PrefectureNumber and insurer selection. J060111更42 selects the target rows and
' issues one UPDATE per row. Each UPDATE blanks the seven-slot text groups and zeroes the
' seven-slot numeric groups. J060111更43 joins the same rows to JISY07WK and writes each work row's
' values into the slot numbered by its DIV. Both methods share the class's _database, FiscalYear,
' PrefectureNumber and InsurerNumber and build the same insurer filter from gikbn1. 更43 only
' touches slots that have a work row, so calling 更42 first is what removes values left in the
' other slots.
Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Resets every slot column of the selected rows to empty text or 0. Any failure is rethrown
    ''' with the method name prefixed, and the reader is disposed in Finally.
    ''' </summary>
    Public Function J060111更42(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        ' ret only becomes True after the loop finishes, and that includes the case where no rows
        ' match. On an exception the method throws instead of returning False, so callers never
        ' see False.
        Dim ret As Boolean = False

        '*** データ取得SQL ***
        Dim sql As String = "select "
        ' Slot columns are a group code plus a two-digit slot from 01 to 07. For example, J404103
        ' is group J4041, slot 03. These are the same names 更43 builds with ToString("d2").
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.J400101 as tb1_J400101"
        sql += ",tb1.J400102 as tb1_J400102"
        sql += ",tb1.J400103 as tb1_J400103"
        sql += ",tb1.J400104 as tb1_J400104"
        sql += ",tb1.J400105 as tb1_J400105"
        sql += ",tb1.J400106 as tb1_J400106"
        sql += ",tb1.J400107 as tb1_J400107"
        sql += ",tb1.J400201 as tb1_J400201"
        sql += ",tb1.J400202 as tb1_J400202"
        sql += ",tb1.J400203 as tb1_J400203"
        sql += ",tb1.J400204 as tb1_J400204"
        sql += ",tb1.J400205 as tb1_J400205"
        sql += ",tb1.J400206 as tb1_J400206"
        sql += ",tb1.J400207 as tb1_J400207"
        sql += ",tb1.J400301 as tb1_J400301"
        sql += ",tb1.J400302 as tb1_J400302"
        sql += ",tb1.J400303 as tb1_J400303"
        sql += ",tb1.J400304 as tb1_J400304"
        sql += ",tb1.J400305 as tb1_J400305"
        sql += ",tb1.J400306 as tb1_J400306"
        sql += ",tb1.J400307 as tb1_J400307"
        sql += ",tb1.J400401 as tb1_J400401"
        sql += ",tb1.J400402 as tb1_J400402"
        sql += ",tb1.J400403 as tb1_J400403"
        sql += ",tb1.J400404 as tb1_J400404"
        sql += ",tb1.J400405 as tb1_J400405"
        sql += ",tb1.J400406 as tb1_J400406"
        sql += ",tb1.J400407 as tb1_J400407"
        sql += ",tb1.J404001 as tb1_J404001"
        sql += ",tb1.J404002 as tb1_J404002"
        sql += ",tb1.J404003 as tb1_J404003"
        sql += ",tb1.J404004 as tb1_J404004"
        sql += ",tb1.J404005 as tb1_J404005"
        sql += ",tb1.J404006 as tb1_J404006"
        sql += ",tb1.J404007 as tb1_J404007"
        sql += ",tb1.J404101 as tb1_J404101"
        sql += ",tb1.J404102 as tb1_J404102"
        sql += ",tb1.J404103 as tb1_J404103"
        sql += ",tb1.J404104 as tb1_J404104"
        sql += ",tb1.J404105 as tb1_J404105"
        sql += ",tb1.J404106 as tb1_J404106"
        sql += ",tb1.J404107 as tb1_J404107"
        sql += ",tb1.J404401 as tb1_J404401"
        sql += ",tb1.J404402 as tb1_J404402"
        sql += ",tb1.J404403 as tb1_J404403"
        sql += ",tb1.J404404 as tb1_J404404"
        sql += ",tb1.J404405 as tb1_J404405"
        sql += ",tb1.J404406 as tb1_J404406"
        sql += ",tb1.J404407 as tb1_J404407"
        sql += ",tb1.J404501 as tb1_J404501"
        sql += ",tb1.J404502 as tb1_J404502"
        sql += ",tb1.J404503 as tb1_J404503"
        sql += ",tb1.J404504 as tb1_J404504"
        sql += ",tb1.J404505 as tb1_J404505"
        sql += ",tb1.J404506 as tb1_J404506"
        sql += ",tb1.J404507 as tb1_J404507"
        sql += ",tb1.J434101 as tb1_J434101"
        sql += ",tb1.J434102 as tb1_J434102"
        sql += ",tb1.J434103 as tb1_J434103"
        sql += ",tb1.J434104 as tb1_J434104"
        sql += ",tb1.J434105 as tb1_J434105"
        sql += ",tb1.J434106 as tb1_J434106"
        sql += ",tb1.J434107 as tb1_J434107"
        sql += ",tb1.J434501 as tb1_J434501"
        sql += ",tb1.J434502 as tb1_J434502"
        sql += ",tb1.J434503 as tb1_J434503"
        sql += ",tb1.J434504 as tb1_J434504"
        sql += ",tb1.J434505 as tb1_J434505"
        sql += ",tb1.J434506 as tb1_J434506"
        sql += ",tb1.J434507 as tb1_J434507"
        sql += ",tb1.J464101 as tb1_J464101"
        sql += ",tb1.J464102 as tb1_J464102"
        sql += ",tb1.J464103 as tb1_J464103"
        sql += ",tb1.J464104 as tb1_J464104"
        sql += ",tb1.J464105 as tb1_J464105"
        sql += ",tb1.J464106 as tb1_J464106"
        sql += ",tb1.J464107 as tb1_J464107"
        sql += ",tb1.J464501 as tb1_J464501"
        sql += ",tb1.J464502 as tb1_J464502"
        sql += ",tb1.J464503 as tb1_J464503"
        sql += ",tb1.J464504 as tb1_J464504"
        sql += ",tb1.J464505 as tb1_J464505"
        sql += ",tb1.J464506 as tb1_J464506"
        sql += ",tb1.J464507 as tb1_J464507"
        sql += " from JISY07012 as tb1"

        ' gikbn1 is pasted in as a literal, so the database evaluates the branch. With 0 the
        ' clause reads 0 = 0, and only rows for InsurerNumber match. With 1 it takes every HCD
        ' whose 保険者マスタ row has SEL = 1. Any other value satisfies neither branch, so no rows are
        ' read and the method still returns True.
        sql += "  where tb1.NENDO = " & " '" & FiscalYear & "'" & _
                " " & " and " & _
                " " & "tb1.TCD = " & " " & PrefectureNumber.ToString() & " " & " and " & _
                " " & "((tb1.HCD = " & " " & InsurerNumber.ToString() & " " & " and   " & gikbn1.ToString & " = 0)" &
                " or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and   " & gikbn1.ToString & "= 1)) " & " and " & _
                " " & "tb1.DIV = 03 "

        Try

            ' The reader is stored in dr before anything else can fail, so Finally can dispose it
            ' on every path.
            dr = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped and no UPDATE is issued.
            If dr.HasRows = True Then

                Dim sqlu As String
                ' Each row gets its own UPDATE, issued while the reader is still open on the
                ' select result.
                While dr.Read

                    sqlu = "UPDATE JISY07012 SET "
                    ' NENDO, TCD, HCD, DIV and CHKKEY are written back with the values just read,
                    ' so the key columns keep their values. Text values pass through "" & to
                    ' become strings and have single quotes doubled. TCD, HCD and DIV are inserted
                    ' unquoted.
                    sqlu += " NENDO = " & " '" & ("" & dr.Item("tb1_NENDO")).Replace("'", "''") & "'"
                    sqlu += ",TCD = " & " " & dr.Item("tb1_TCD")
                    sqlu += ",HCD = " & " " & dr.Item("tb1_HCD")
                    sqlu += ",DIV = " & " " & dr.Item("tb1_DIV")
                    sqlu += ",CHKKEY = " & " '" & ("" & dr.Item("tb1_CHKKEY")).Replace("'", "''") & "'"
                    ' Text groups J4001 to J4004 and J4040 are set to an empty string for all
                    ' seven slots.
                    sqlu += ",J400101 = " & " ''"
                    sqlu += ",J400102 = " & " ''"
                    sqlu += ",J400103 = " & " ''"
                    sqlu += ",J400104 = " & " ''"
                    sqlu += ",J400105 = " & " ''"
                    sqlu += ",J400106 = " & " ''"
                    sqlu += ",J400107 = " & " ''"

                    sqlu += ",J400201 = " & " ''"
                    sqlu += ",J400202 = " & " ''"
                    sqlu += ",J400203 = " & " ''"
                    sqlu += ",J400204 = " & " ''"
                    sqlu += ",J400205 = " & " ''"
                    sqlu += ",J400206 = " & " ''"
                    sqlu += ",J400207 = " & " ''"

                    sqlu += ",J400301 = " & " ''"
                    sqlu += ",J400302 = " & " ''"
                    sqlu += ",J400303 = " & " ''"
                    sqlu += ",J400304 = " & " ''"
                    sqlu += ",J400305 = " & " ''"
                    sqlu += ",J400306 = " & " ''"
                    sqlu += ",J400307 = " & " ''"

                    sqlu += ",J400401 = " & " ''"
                    sqlu += ",J400402 = " & " ''"
                    sqlu += ",J400403 = " & " ''"
                    sqlu += ",J400404 = " & " ''"
                    sqlu += ",J400405 = " & " ''"
                    sqlu += ",J400406 = " & " ''"
                    sqlu += ",J400407 = " & " ''"

                    sqlu += ",J404001 = " & " ''"
                    sqlu += ",J404002 = " & " ''"
                    sqlu += ",J404003 = " & " ''"
                    sqlu += ",J404004 = " & " ''"
                    sqlu += ",J404005 = " & " ''"
                    sqlu += ",J404006 = " & " ''"
                    sqlu += ",J404007 = " & " ''"

                    ' Numeric groups J4041, J4044, J4045, J4341, J4345, J4641 and J4645 are set to
                    ' 0 for all seven slots. These are exactly the numeric columns 更43 fills.
                    sqlu += ",J404101 = " & " " & 0
                    sqlu += ",J404102 = " & " " & 0
                    sqlu += ",J404103 = " & " " & 0
                    sqlu += ",J404104 = " & " " & 0
                    sqlu += ",J404105 = " & " " & 0
                    sqlu += ",J404106 = " & " " & 0
                    sqlu += ",J404107 = " & " " & 0

                    sqlu += ",J404401 = " & " " & 0
                    sqlu += ",J404402 = " & " " & 0
                    sqlu += ",J404403 = " & " " & 0
                    sqlu += ",J404404 = " & " " & 0
                    sqlu += ",J404405 = " & " " & 0
                    sqlu += ",J404406 = " & " " & 0
                    sqlu += ",J404407 = " & " " & 0

                    sqlu += ",J404501 = " & " " & 0
                    sqlu += ",J404502 = " & " " & 0
                    sqlu += ",J404503 = " & " " & 0
                    sqlu += ",J404504 = " & " " & 0
                    sqlu += ",J404505 = " & " " & 0
                    sqlu += ",J404506 = " & " " & 0
                    sqlu += ",J404507 = " & " " & 0

                    sqlu += ",J434101 = " & " " & 0
                    sqlu += ",J434102 = " & " " & 0
                    sqlu += ",J434103 = " & " " & 0
                    sqlu += ",J434104 = " & " " & 0
                    sqlu += ",J434105 = " & " " & 0
                    sqlu += ",J434106 = " & " " & 0
                    sqlu += ",J434107 = " & " " & 0

                    sqlu += ",J434501 = " & " " & 0
                    sqlu += ",J434502 = " & " " & 0
                    sqlu += ",J434503 = " & " " & 0
                    sqlu += ",J434504 = " & " " & 0
                    sqlu += ",J434505 = " & " " & 0
                    sqlu += ",J434506 = " & " " & 0
                    sqlu += ",J434507 = " & " " & 0

                    sqlu += ",J464101 = " & " " & 0
                    sqlu += ",J464102 = " & " " & 0
                    sqlu += ",J464103 = " & " " & 0
                    sqlu += ",J464104 = " & " " & 0
                    sqlu += ",J464105 = " & " " & 0
                    sqlu += ",J464106 = " & " " & 0
                    sqlu += ",J464107 = " & " " & 0

                    sqlu += ",J464501 = " & " " & 0
                    sqlu += ",J464502 = " & " " & 0
                    sqlu += ",J464503 = " & " " & 0
                    sqlu += ",J464504 = " & " " & 0
                    sqlu += ",J464505 = " & " " & 0
                    sqlu += ",J464506 = " & " " & 0
                    sqlu += ",J464507 = " & " " & 0

                    ' PKSEQ limits the UPDATE to the single row that was just read.
                    sqlu += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(sqlu)
                End While

            End If
            ret = True
            Return ret
        Catch ex As Exception
            Throw New Exception("J060111更42 " & ex.Message, ex)
        Finally
            ' This runs on success and on failure, so the reader is released even when an UPDATE
            ' throws.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function
    ''' <summary>
    ''' Fills slots from JISY07WK for the same rows 更42 cleared. The join can yield several work
    ''' rows for one JISY07012 row, so the same PKSEQ may be updated several times. Each of those
    ''' UPDATEs touches only the slot named by that work row's DIV. Returns True on completion and
    ''' rethrows failures with the method name prefixed.
    ''' </summary>
    Public Function J060111更43(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim ret As Boolean = False

        '*** データ取得SQL ***
        Dim sql As String = "select "
        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.DIV as tb1_DIV"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.J400101 as tb1_J400101"
        sql += ",tb1.J400102 as tb1_J400102"
        sql += ",tb1.J400103 as tb1_J400103"
        sql += ",tb1.J400104 as tb1_J400104"
        sql += ",tb1.J400105 as tb1_J400105"
        sql += ",tb1.J400106 as tb1_J400106"
        sql += ",tb1.J400107 as tb1_J400107"
        sql += ",tb1.J400201 as tb1_J400201"
        sql += ",tb1.J400202 as tb1_J400202"
        sql += ",tb1.J400203 as tb1_J400203"
        sql += ",tb1.J400204 as tb1_J400204"
        sql += ",tb1.J400205 as tb1_J400205"
        sql += ",tb1.J400206 as tb1_J400206"
        sql += ",tb1.J400207 as tb1_J400207"
        sql += ",tb1.J400301 as tb1_J400301"
        sql += ",tb1.J400302 as tb1_J400302"
        sql += ",tb1.J400303 as tb1_J400303"
        sql += ",tb1.J400304 as tb1_J400304"
        sql += ",tb1.J400305 as tb1_J400305"
        sql += ",tb1.J400306 as tb1_J400306"
        sql += ",tb1.J400307 as tb1_J400307"
        sql += ",tb1.J400401 as tb1_J400401"
        sql += ",tb1.J400402 as tb1_J400402"
        sql += ",tb1.J400403 as tb1_J400403"
        sql += ",tb1.J400404 as tb1_J400404"
        sql += ",tb1.J400405 as tb1_J400405"
        sql += ",tb1.J400406 as tb1_J400406"
        sql += ",tb1.J400407 as tb1_J400407"
        sql += ",tb1.J404001 as tb1_J404001"
        sql += ",tb1.J404002 as tb1_J404002"
        sql += ",tb1.J404003 as tb1_J404003"
        sql += ",tb1.J404004 as tb1_J404004"
        sql += ",tb1.J404005 as tb1_J404005"
        sql += ",tb1.J404006 as tb1_J404006"
        sql += ",tb1.J404007 as tb1_J404007"
        sql += ",tb1.J404101 as tb1_J404101"
        sql += ",tb1.J404102 as tb1_J404102"
        sql += ",tb1.J404103 as tb1_J404103"
        sql += ",tb1.J404104 as tb1_J404104"
        sql += ",tb1.J404105 as tb1_J404105"
        sql += ",tb1.J404106 as tb1_J404106"
        sql += ",tb1.J404107 as tb1_J404107"
        sql += ",tb1.J404401 as tb1_J404401"
        sql += ",tb1.J404402 as tb1_J404402"
        sql += ",tb1.J404403 as tb1_J404403"
        sql += ",tb1.J404404 as tb1_J404404"
        sql += ",tb1.J404405 as tb1_J404405"
        sql += ",tb1.J404406 as tb1_J404406"
        sql += ",tb1.J404407 as tb1_J404407"
        sql += ",tb1.J404501 as tb1_J404501"
        sql += ",tb1.J404502 as tb1_J404502"
        sql += ",tb1.J404503 as tb1_J404503"
        sql += ",tb1.J404504 as tb1_J404504"
        sql += ",tb1.J404505 as tb1_J404505"
        sql += ",tb1.J404506 as tb1_J404506"
        sql += ",tb1.J404507 as tb1_J404507"
        sql += ",tb1.J434101 as tb1_J434101"
        sql += ",tb1.J434102 as tb1_J434102"
        sql += ",tb1.J434103 as tb1_J434103"
        sql += ",tb1.J434104 as tb1_J434104"
        sql += ",tb1.J434105 as tb1_J434105"
        sql += ",tb1.J434106 as tb1_J434106"
        sql += ",tb1.J434107 as tb1_J434107"
        sql += ",tb1.J434501 as tb1_J434501"
        sql += ",tb1.J434502 as tb1_J434502"
        sql += ",tb1.J434503 as tb1_J434503"
        sql += ",tb1.J434504 as tb1_J434504"
        sql += ",tb1.J434505 as tb1_J434505"
        sql += ",tb1.J434506 as tb1_J434506"
        sql += ",tb1.J434507 as tb1_J434507"
        sql += ",tb1.J464101 as tb1_J464101"
        sql += ",tb1.J464102 as tb1_J464102"
        sql += ",tb1.J464103 as tb1_J464103"
        sql += ",tb1.J464104 as tb1_J464104"
        sql += ",tb1.J464105 as tb1_J464105"
        sql += ",tb1.J464106 as tb1_J464106"
        sql += ",tb1.J464107 as tb1_J464107"
        sql += ",tb1.J464501 as tb1_J464501"
        sql += ",tb1.J464502 as tb1_J464502"
        sql += ",tb1.J464503 as tb1_J464503"
        sql += ",tb1.J464504 as tb1_J464504"
        sql += ",tb1.J464505 as tb1_J464505"
        sql += ",tb1.J464506 as tb1_J464506"
        sql += ",tb1.J464507 as tb1_J464507"
        ' tb2.DIV chooses the target slot. J0001 to J0004 and J0040 are copied as text, and J0041,
        ' J0044, J0341 and J0641 feed the numeric slots.
        sql += ",tb2.DIV as tb2_DIV"
        sql += ",tb2.J0001 as tb2_J0001"
        sql += ",tb2.J0002 as tb2_J0002"
        sql += ",tb2.J0003 as tb2_J0003"
        sql += ",tb2.J0004 as tb2_J0004"
        sql += ",tb2.J0040 as tb2_J0040"
        sql += ",tb2.J0041 as tb2_J0041"
        sql += ",tb2.J0044 as tb2_J0044"
        sql += ",tb2.J0341 as tb2_J0341"
        sql += ",tb2.J0641 as tb2_J0641"
        sql += " from JISY07012 as tb1"
        ' Pairs each target row with the work rows for the same NENDO, TCD and HCD. A target row
        ' with no work row is not returned, so it keeps whatever 更42 left.
        sql += " inner join JISY07WK as tb2" & " on " & "tb1.NENDO = " & " tb2.NENDO" & " and " & "tb1.TCD = " & " tb2.TCD" & " and " & "tb1.HCD = " & " tb2.HCD"

        ' The insurer filter is the same as in 更42 and is driven by gikbn1 the same way. tb2.DIV
        ' <= 7 stops the slot number from going past 07, the last slot selected above.
        sql += "  where tb1.NENDO = " & " '" & FiscalYear & "'" & _
                " " & " and " & _
                " " & "tb1.TCD = " & " " & PrefectureNumber.ToString() & " " & " and " & _
                " " & "((tb1.HCD = " & " " & InsurerNumber.ToString() & " " & " and   " & gikbn1.ToString & " = 0)" &
                " or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and   " & gikbn1.ToString & "= 1))" & " and " & _
                " " & "tb1.NENDO = tb2.NENDO " & " and " & _
                " " & "tb1.TCD = tb2.TCD " & " and " & _
                " " & "tb1.HCD = tb2.HCD " & " and " & _
                " " & "tb1.DIV = 03 and tb2.DIV <= 7"

        Try

            ' As in 更42, the reader is kept in dr so Finally can dispose it.
            dr = _database.ExecuteSql2(sql)
            If dr.HasRows = True Then

                ' These are Decimal, so the products below are computed in decimal arithmetic.
                Dim wm_J0041 As Decimal
                Dim wm_J0044 As Decimal
                Dim wm_J0341 As Decimal
                Dim wm_J0641 As Decimal
                Dim sqlu As String
                While dr.Read

                    ' The numeric values are assigned straight from the reader. A null in one of
                    ' these columns fails the conversion and ends the run through the Catch.
                    wm_J0041 = dr.Item("tb2_J0041")
                    ' The rate is rounded to 4 decimal places with ROUND_OFF before use. The
                    ' stored J4044 slot and every product below therefore use the same rounded
                    ' rate.
                    wm_J0044 = _common.Round(dr.Item("tb2_J0044"), 4, enmRoundType.ROUND_OFF)
                    wm_J0341 = dr.Item("tb2_J0341")
                    wm_J0641 = dr.Item("tb2_J0641")

                    sqlu = "UPDATE JISY07012 SET "
                    sqlu += " NENDO = " & " '" & ("" & dr.Item("tb1_NENDO")).Replace("'", "''") & "'"
                    sqlu += ",TCD = " & " " & dr.Item("tb1_TCD")
                    sqlu += ",HCD = " & " " & dr.Item("tb1_HCD")
                    sqlu += ",DIV = " & " " & dr.Item("tb1_DIV")
                    sqlu += ",CHKKEY = " & " '" & ("" & dr.Item("tb1_CHKKEY")).Replace("'", "''") & "'"

                    ' ToString("d2") pads the slot to two digits. For example, DIV 3 gives "03",
                    ' so ",J4041" & "03" targets column J404103.
                    Dim idxDIV As Integer = dr.Item("tb2_DIV")
                    ' Text columns are quoted with single quotes doubled, the same way as the key
                    ' columns above.
                    sqlu += ",J4001" & idxDIV.ToString("d2") & "='" & ("" & dr.Item("tb2_J0001")).Replace("'", "''") & "'"
                    sqlu += ",J4002" & idxDIV.ToString("d2") & "='" & ("" & dr.Item("tb2_J0002")).Replace("'", "''") & "'"
                    sqlu += ",J4003" & idxDIV.ToString("d2") & "='" & ("" & dr.Item("tb2_J0003")).Replace("'", "''") & "'"
                    sqlu += ",J4004" & idxDIV.ToString("d2") & "='" & ("" & dr.Item("tb2_J0004")).Replace("'", "''") & "'"

                    sqlu += ",J4040" & idxDIV.ToString("d2") & "='" & ("" & dr.Item("tb2_J0040")).Replace("'", "''") & "'"
                    sqlu += ",J4041" & idxDIV.ToString("d2") & "=" & wm_J0041            '入院：決定　日数(10^0)
                    sqlu += ",J4044" & idxDIV.ToString("d2") & "=" & wm_J0044            '入院：決定　出現率(10^-3)
                    ' Worked example: J0041 = 12 and a rounded rate of 0.8333 give 12 × 0.8333 =
                    ' 9.9996. Rounding that to 0 places in ROUND_DOWN mode gives 9 for this slot.
                    sqlu += ",J4045" & idxDIV.ToString("d2") & "=" & _common.Round(wm_J0041 * wm_J0044, 0, enmRoundType.ROUND_DOWN) '入院：決定　実日数(10^0)

                    sqlu += ",J4341" & idxDIV.ToString("d2") & "=" & wm_J0341            '入院外：決定　件数(10^0)
                    ' The outpatient count uses the same rounded rate from J0044 as the inpatient
                    ' days. The product is rounded down to a whole number on its own.
                    sqlu += ",J4345" & idxDIV.ToString("d2") & "=" & _common.Round(wm_J0341 * wm_J0044, 0, enmRoundType.ROUND_DOWN) '入院外：決定　実件数(10^0)

                    sqlu += ",J4641" & idxDIV.ToString("d2") & "=" & wm_J0641            'COPD：決定　件数(10^0)
                    ' The COPD count is handled the same way, with its own product and its own
                    ' rounding down.
                    sqlu += ",J4645" & idxDIV.ToString("d2") & "=" & _common.Round(wm_J0641 * wm_J0044, 0, enmRoundType.ROUND_DOWN) 'COPD：決定　実件数(10^0)
                    ' Each UPDATE sets only the chosen slot besides rewriting the keys. Updates of
                    ' one PKSEQ for different DIVs therefore add up rather than overwrite each
                    ' other.
                    sqlu += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"

                    ' One UPDATE runs per joined row. A failure stops the loop partway and
                    ' surfaces through the Catch.
                    _database.ExecuteSql(sqlu)
                End While

            End If
            ret = True
            Return ret
        Catch ex As Exception
            ' The inner exception is kept, so the original error stays available to callers.
            Throw New Exception("J060111更43 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function
End Class

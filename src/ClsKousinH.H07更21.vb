' Rebuilds the HENY08WK work table from HENY09F21 for the current FiscalYear and PrefectureNumber.
' It first empties the work table, then reads the qualifying source rows. Each row is copied into
' HENY08WK with one computed amount, and the other amount columns are zeroed. The shared _database
' object runs every statement, and Refer2 looks up the paired row.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    'H07更*************************************************************************************
    '機能：ＨＥＮ差更新
    '引数：gikbn1
    '戻値：TRUE=正常終了、False=異常終了
    '**********************************************************************************
    Function H07更21(ByVal gikbn1 As Integer) As Boolean
        Dim w_sel As String
        Dim dr As OdbcDataReader = Nothing

        Dim INSSQL As String

        Dim RtnCode As Boolean = False

        ' The delete runs before the Try block, so a failure here reaches the caller without the
        ' "H07更21" prefix added below.
        _database.ExecuteSql("Delete From HENY08WK")

        w_sel = "select "
        w_sel &= " tb1.NENDO as tb1_NENDO"
        w_sel &= ",tb1.TUKI as tb1_TUKI"
        w_sel &= ",tb1.TCD as tb1_TCD"
        w_sel &= ",tb1.HCD as tb1_HCD"
        w_sel &= ",tb1.DIV as tb1_DIV"
        w_sel &= ",tb1.CHKKEY as tb1_CHKKEY"
        w_sel &= ",tb1.H0001 as tb1_H0001"
        w_sel &= ",tb1.H0002 as tb1_H0002"
        w_sel &= ",tb1.H0003 as tb1_H0003"
        w_sel &= ",tb1.H0004 as tb1_H0004"
        w_sel &= ",tb1.H0010 as tb1_H0010"
        w_sel &= ",tb1.H0011 as tb1_H0011"
        w_sel &= ",tb1.H0014 as tb1_H0014"
        w_sel &= ",tb1.H0017 as tb1_H0017"

        w_sel &= " from HENY09F21 as tb1"

        w_sel &= "  where tb1.NENDO =  '" & FiscalYear & "'"                             '年度
        w_sel &= "  and  tb1.TCD =  " & PrefectureNumber.ToString

        ' gikbn1 switches the insurer filter: 0 keeps only InsurerNumber, 1 keeps every insurer
        ' whose 保険者マスタ SEL is 1, and any other value matches nothing.
        w_sel &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString
        w_sel &= "  and   " & gikbn1.ToString & " = 0) or ( "
        w_sel &= "(select SEL from 保険者マスタ where "
        w_sel &= " TCD = tb1.TCD "
        w_sel &= " and  HCD = tb1.HCD) "
        w_sel &= " = 1 "
        w_sel &= " and   " & gikbn1.ToString & "= 1))"

        w_sel &= "  and  tb1.H0010<>''"
        ' Only DIV 01 to 30 rows are read; each is paired with the row at DIV+30, so DIV 5 pairs
        ' with DIV 35.
        w_sel &= "  and  tb1.HCD between 001 and 299"
        w_sel &= "  and  tb1.DIV between 01 and 30"
        ' A row is kept when either its own H0011 or its paired row's H0011 is nonzero.
        w_sel &= "  and  (tb1.H0011<>0" & " or ("
        w_sel &= " (select H0011 from HENY09F21 where "
        w_sel &= " NENDO = tb1.NENDO "
        w_sel &= " and  TCD = tb1.TCD "
        w_sel &= " and  HCD = tb1.HCD "
        w_sel &= " and  DIV = tb1.DIV+30) <>0)) "

        Try
            dr = _database.ExecuteSql2(w_sel)

            If dr.HasRows Then
                Do While dr.Read()
                    INSSQL = "insert into HENY08WK("
                    INSSQL &= "  NENDO"
                    INSSQL &= " ,TUKI"
                    INSSQL &= " ,TCD"
                    INSSQL &= " ,HCD"
                    INSSQL &= " ,DIV"
                    INSSQL &= " ,CHKKEY"
                    INSSQL &= " ,H0001"
                    INSSQL &= " ,H0002"
                    INSSQL &= " ,H0003"
                    INSSQL &= " ,H0004"
                    INSSQL &= " ,H0040"
                    INSSQL &= " ,H0042"
                    INSSQL &= " ,H0043"
                    INSSQL &= " ,H0044"
                    INSSQL &= " ,H0045"
                    INSSQL &= " ,H0047"
                    INSSQL &= " ,H0048"
                    INSSQL &= ")"

                    INSSQL &= " values("
                    INSSQL &= " '" & Replace(dr("tb1_NENDO") & "", "'", "''") & "'"
                    ' TUKI is always written as null, whatever the source month holds.
                    INSSQL &= ",null"
                    INSSQL &= "," & dr("tb1_TCD").ToString
                    INSSQL &= "," & dr("tb1_HCD").ToString
                    INSSQL &= ",'" & Replace(dr("tb1_DIV") & "", "'", "''") & "'"
                    INSSQL &= ",'" & Replace(dr("tb1_CHKKEY") & "", "'", "''") & "'"
                    INSSQL &= ",'" & Replace(dr("tb1_H0001") & "", "'", "''") & "'"
                    INSSQL &= ",'" & Replace(dr("tb1_H0002") & "", "'", "''") & "'"
                    INSSQL &= ",'" & Replace(dr("tb1_H0003") & "", "'", "''") & "'"
                    INSSQL &= ",'" & Replace(dr("tb1_H0004") & "", "'", "''") & "'"
                    INSSQL &= ",'" & Replace(dr("tb1_H0010") & "", "'", "''") & "'"
                    ' H0040 is this row's H0011 minus H0014, plus the same difference from the
                    ' DIV+30 row read through Refer2; with 100 and 30 here and a paired result of
                    ' 20, the value written is 90.
                    INSSQL &= "," & (dr("tb1_H0011") - dr("tb1_H0014") + Refer2("HENY09F21", "H0011-H0014", "NENDO = '" & Replace(dr("tb1_NENDO") & "", "'", "''") & "'" & " And " & "TCD" & " = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "DIV" & " = " & dr("tb1_DIV") + 30, "") + 0)
                    INSSQL &= ",0"
                    INSSQL &= ",0"
                    INSSQL &= ",0"
                    ' H0017 is forced to a number by adding 0, then written as quoted text into
                    ' H0048.
                    INSSQL &= ",'" & (dr("tb1_H0017") + 0) & "'"
                    INSSQL &= ",0"
                    INSSQL &= ");"

                    ' Each insert runs while the reader is still open, one statement per source
                    ' row.
                    _database.ExecuteSql(INSSQL)
                Loop
            End If


            RtnCode = True

        Catch ex As Exception
            ' A failed read or insert is rethrown with the method name prefixed and the original
            ' kept as the inner exception, so the method never returns False; callers see either
            ' True or an exception.
            Throw New Exception("H07更21 " & ex.Message, ex)
        Finally
            ' The reader is disposed even when an insert throws partway through.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        Return RtnCode
    End Function

End Class

' Copies one fiscal year's figures from GETUB0 and GETUB02 into matching JISNB rows for a single
' TCD/HCD pair. A join query reads the source values together with each JISNB row's PKSEQ. For
' each row, Refer2 totals T141 over the twelve TUKI months of that year. That total is subtracted
' from the first two copied figures only. Each row is then written back to JISNB by a separate
' UPDATE.
Option Explicit On
Imports System.Data.Odbc

Partial Public Class ClsKousin更新


    Public Function 実更B1転() As Boolean
        ' The reader starts as Nothing so the Finally block can tell whether the query ever opened
        ' one.
        Dim reader As OdbcDataReader = Nothing
        実更B1転 = False

        ' Every column is aliased with its table prefix, and the update loop reads values back
        ' only by these aliases, so a renamed alias must be changed in both places.
        Dim Sql As String = "select "

        Sql = Sql & " tb1.PKSEQ as tb1_PKSEQ"
        Sql = Sql & ",tb1.TCD as tb1_TCD"
        Sql = Sql & ",tb1.HCD as tb1_HCD"
        Sql = Sql & ",tb1.J0011 as tb1_J0011"
        Sql = Sql & ",tb1.J0012 as tb1_J0012"
        Sql = Sql & ",tb1.J0013 as tb1_J0013"
        Sql = Sql & ",tb1.J0014 as tb1_J0014"
        Sql = Sql & ",tb1.J0015 as tb1_J0015"
        Sql = Sql & ",tb1.J0021 as tb1_J0021"
        Sql = Sql & ",tb1.J0022 as tb1_J0022"
        Sql = Sql & ",tb1.J0023 as tb1_J0023"
        Sql = Sql & ",tb1.J0024 as tb1_J0024"
        Sql = Sql & ",tb1.J0025 as tb1_J0025"
        Sql = Sql & ",tb1.J0031 as tb1_J0031"
        Sql = Sql & ",tb1.J0032 as tb1_J0032"
        Sql = Sql & ",tb1.J0033 as tb1_J0033"
        Sql = Sql & ",tb1.J0034 as tb1_J0034"
        Sql = Sql & ",tb1.J0035 as tb1_J0035"
        Sql = Sql & ",tb1.J0041 as tb1_J0041"
        Sql = Sql & ",tb1.J0042 as tb1_J0042"
        Sql = Sql & ",tb1.J0043 as tb1_J0043"
        Sql = Sql & ",tb1.J0044 as tb1_J0044"
        Sql = Sql & ",tb1.J0045 as tb1_J0045"
        Sql = Sql & ",tb1.J0091 as tb1_J0091"
        Sql = Sql & ",tb1.J0092 as tb1_J0092"
        Sql = Sql & ",tb1.J0093 as tb1_J0093"
        Sql = Sql & ",tb1.J0094 as tb1_J0094"
        Sql = Sql & ",tb1.J0095 as tb1_J0095"
        Sql = Sql & ",tb2.G0B114 as tb2_G0B114"
        Sql = Sql & ",tb2.G0B115 as tb2_G0B115"
        Sql = Sql & ",tb2.G0B116 as tb2_G0B116"
        Sql = Sql & ",tb2.G0B117 as tb2_G0B117"
        Sql = Sql & ",tb2.G0B118 as tb2_G0B118"
        Sql = Sql & ",tb2.G0B124 as tb2_G0B124"
        Sql = Sql & ",tb2.G0B125 as tb2_G0B125"
        Sql = Sql & ",tb2.G0B126 as tb2_G0B126"
        Sql = Sql & ",tb2.G0B127 as tb2_G0B127"
        Sql = Sql & ",tb2.G0B128 as tb2_G0B128"
        Sql = Sql & ",tb2.G0B134 as tb2_G0B134"
        Sql = Sql & ",tb2.G0B135 as tb2_G0B135"
        Sql = Sql & ",tb2.G0B136 as tb2_G0B136"
        Sql = Sql & ",tb2.G0B137 as tb2_G0B137"
        Sql = Sql & ",tb2.G0B138 as tb2_G0B138"
        Sql = Sql & ",tb2.G0B159 as tb2_G0B159"
        Sql = Sql & ",tb2.G0B160 as tb2_G0B160"
        Sql = Sql & ",tb2.G0B161 as tb2_G0B161"
        Sql = Sql & ",tb2.G0B162 as tb2_G0B162"
        Sql = Sql & ",tb2.G0B163 as tb2_G0B163"
        Sql = Sql & ",tb3.G0B278 as tb3_G0B278"
        Sql = Sql & ",tb3.G0B279 as tb3_G0B279"
        Sql = Sql & ",tb3.G0B280 as tb3_G0B280"
        Sql = Sql & ",tb3.G0B281 as tb3_G0B281"
        Sql = Sql & ",tb3.G0B282 as tb3_G0B282"

        Sql = Sql & " from JISNB as tb1"
        ' Both joins match on NENDO, TCD and HCD, so each JISNB row pairs only with source rows
        ' for the same year, TCD and HCD.
        Sql = Sql & " inner join GETUB0 as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"
        Sql = Sql & " inner join GETUB02 as tb3 on tb1.NENDO =  tb3.NENDO and tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD"

        ' The HCD range test applies on top of the equality test, so an InsurerNumber outside 1 to
        ' 299 (for example 300) selects nothing. TUKI is pinned to May 1 of the following year; a
        ' FiscalYear in 2020 selects the 2021/05/01 snapshot.
        Sql = Sql & " where tb1.NENDO = '" & FiscalYear & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.HCD between 001 and 299 and tb2.NENDO = tb3.NENDO and tb2.TCD = tb3.TCD and tb2.HCD = tb3.HCD and tb2.TUKI = '" & DateAdd("yyyy", 1, FiscalYear).ToString("yyyy") & "/05/01' and tb2.TUKI = tb3.TUKI"

        Sql = Sql & ";"

        Try
            Dim 食事差額 As Decimal
            Dim s期開始 As Date
            Dim s期終了 As Date
            reader = _database.ExecuteSql2(Sql, -1)
            ' With no matching rows nothing is updated, yet the method still returns True.
            If reader.HasRows Then
                While reader.Read()
                    ' The window runs from June 1 of the fiscal year to May 1 of the next. For
                    ' 2020 that is 2020/06/01 to 2021/05/01, and both ends are inclusive in the
                    ' Refer2 filter.
                    s期開始 = FiscalYear.ToString.Substring(0, 4) & "/06/01"
                    s期終了 = DateAdd("yyyy", 1, FiscalYear).ToString.Substring(0, 4) & "/05/01"
                    食事差額 = Refer2("食事差額", "sum(T141)", "TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 0 And TUKI >= '" & s期開始 & "' And TUKI <= '" & s期終了 & "'", "")

                    Sql = "UPDATE JISNB SET "
                    ' Only J0011 and J0012 are reduced by the T141 total. For example, G0B114 =
                    ' 50000 and a total of 1200 give J0011 = 48800; every other column is copied
                    ' unchanged.
                    Sql += " J0011 =  " & (reader("tb2_G0B114") - 食事差額)
                    Sql += ",J0012 =  " & (reader("tb2_G0B115") - 食事差額)
                    Sql += ",J0013 =  " & reader("tb2_G0B116")
                    Sql += ",J0014 =  " & reader("tb2_G0B117")
                    Sql += ",J0015 =  " & reader("tb2_G0B118")
                    Sql += ",J0021 =  " & reader("tb2_G0B124")
                    Sql += ",J0022 =  " & reader("tb2_G0B125")
                    Sql += ",J0023 =  " & reader("tb2_G0B126")
                    Sql += ",J0024 =  " & reader("tb2_G0B127")
                    Sql += ",J0025 =  " & reader("tb2_G0B128")
                    Sql += ",J0031 =  " & reader("tb2_G0B134")
                    Sql += ",J0032 =  " & reader("tb2_G0B135")
                    Sql += ",J0033 =  " & reader("tb2_G0B136")
                    Sql += ",J0034 =  " & reader("tb2_G0B137")
                    Sql += ",J0035 =  " & reader("tb2_G0B138")
                    Sql += ",J0041 =  " & reader("tb2_G0B159")
                    Sql += ",J0042 =  " & reader("tb2_G0B160")
                    Sql += ",J0043 =  " & reader("tb2_G0B161")
                    Sql += ",J0044 =  " & reader("tb2_G0B162")
                    Sql += ",J0045 =  " & reader("tb2_G0B163")
                    Sql += ",J0091 =  " & reader("tb3_G0B278")
                    Sql += ",J0092 =  " & reader("tb3_G0B279")
                    Sql += ",J0093 =  " & reader("tb3_G0B280")
                    Sql += ",J0094 =  " & reader("tb3_G0B281")
                    Sql += ",J0095 =  " & reader("tb3_G0B282")
                    ' PKSEQ identifies the single JISNB row that this source row came from.
                    Sql += " where PKSEQ = " & reader("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(Sql, -1)
                End While
            End If
            実更B1転 = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("実更B1転 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure, but only if the query got far
            ' enough to return one.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

    End Function

End Class

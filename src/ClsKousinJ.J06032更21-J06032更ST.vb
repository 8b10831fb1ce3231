' Builds a work table of per-insurer amounts for one fiscal year, then numbers its rows. J06032更21
' empties JISY07WK and refills it from JISY08F21C rows of the current FiscalYear and
' PrefectureNumber. For each row it adds the matching amounts from the DIV+18 partner row and from
' JISY09F21A, and scales them by the row's J0017. J06032更ST then reads JISY07WK back and
' overwrites DIV with a running rank per TCD/HCD, so it has to run after J06032更21 has filled the
' table. Both methods use the shared _database and rethrow failures with their own name prefixed.
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    '変数設定

    Public Function J06032更21(gikbn1 As Integer) As Boolean

        ' gikbn1 sets the insurer scope in the SQL. With 0 only InsurerNumber is kept, and with 1
        ' every insurer whose 保険者マスタ SEL is 1 is kept. Any other value makes both branches false,
        ' so no rows are selected.
        Dim dr As OdbcDataReader = Nothing
        Dim flg As Boolean = False

        '支給一時ワーク削除
        _database.ExecuteSql("Delete From JISY07WK")

        ' The work table has already been emptied above, so each call rebuilds JISY07WK from
        ' scratch rather than adding to an earlier run.
        Dim sSQL As String
        sSQL = "select "
        sSQL &= " tb1.NENDO as tb1_NENDO"
        sSQL &= ",tb1.TUKI as tb1_TUKI"
        sSQL &= ",tb1.TCD as tb1_TCD"
        sSQL &= ",tb1.HCD as tb1_HCD"
        sSQL &= ",tb1.DIV as tb1_DIV"
        sSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        sSQL &= ",tb1.J0001 as tb1_J0001"
        sSQL &= ",tb1.J0002 as tb1_J0002"
        sSQL &= ",tb1.J0003 as tb1_J0003"
        sSQL &= ",tb1.J0004 as tb1_J0004"
        sSQL &= ",tb1.J0010 as tb1_J0010"
        sSQL &= ",tb1.J0011 as tb1_J0011"
        sSQL &= ",tb1.J0014 as tb1_J0014"
        sSQL &= ",tb1.J0017 as tb1_J0017"
        sSQL &= " from JISY08F21C as tb1"
        sSQL &= " " & " where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and "
        sSQL &= " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" & " or " &
                   "( (select SEL from 保険者マスタ where  TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)  = 1 " & " and  " & " " & gikbn1.ToString & "= 1))" & " and "
        ' Only DIV 1 to 18 rows are selected here. The DIV+18 rows (19 to 36) are not rows of
        ' their own but are folded into their partner below.
        sSQL &= " tb1.J0010<>'' " & " and " & " tb1.HCD between 300 and 887 " & " and " & " tb1.DIV between 01 and 18 "
        sSQL &= " and "
        ' A row is kept when J0011 is nonzero in any of four places: the row itself, its DIV+18
        ' partner in JISY08F21C, or the JISY09F21A rows at the same DIV or at DIV+18.
        sSQL &= " (tb1.J0011<>0 " &
                " or " &
                " ( (select J0011 from JISY08F21C where  NENDO = tb1.NENDO " & " and " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD " & " and " & " DIV = tb1.DIV+18)" &
                " <>0) " &
                " or " &
                "  (select J0011 from JISY09F21A where " & " NENDO = tb1.NENDO " & " and " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD " & " and " & " DIV = tb1.DIV)" &
                " <>0 " &
                " or " &
                "  (select J0011 from JISY09F21A where " & " NENDO = tb1.NENDO " & " and " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD " & " and " & " DIV = tb1.DIV+18)" &
                " <>0) "

        Try
            dr = _database.ExecuteSql2(sSQL)

            Dim sSQL2 As String
            If dr.HasRows Then
                While dr.Read
                    ' ﾍｲｾｲD001 is J0011 minus J0014 of this row plus the same difference from its
                    ' DIV+18 row in JISY08F21C. ﾍｲｾｲD002 is that difference from the DIV and
                    ' DIV+18 rows of JISY09F21A.
                    Dim ﾍｲｾｲD001 As Decimal


                    ﾍｲｾｲD001 = dr.Item("tb1_J0011") - dr.Item("tb1_J0014") +
                               Refer2("JISY08F21C", "J0011-J0014", "NENDO = '" & Replace(dr.Item("tb1_NENDO") & "", "'", "''") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV") + 18, "") + 0
                    Dim ﾍｲｾｲD002 As Decimal
                    ﾍｲｾｲD002 = Refer2("JISY09F21A", "J0011-J0014", "NENDO = '" & Replace(dr.Item("tb1_NENDO") & "", "'", "''") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV"), "") +
                               Refer2("JISY09F21A", "J0011-J0014", "NENDO = '" & Replace(dr.Item("tb1_NENDO") & "", "'", "''") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD") & " And " & "DIV" & " = " & dr.Item("tb1_DIV") + 18, "") + 0
                    Dim ﾍｲｾｲD01 As Decimal
                    ﾍｲｾｲD01 = ﾍｲｾｲD001 + ﾍｲｾｲD002

                    Dim D0017 As Decimal
                    D0017 = dr.Item("tb1_J0017") + 0

                    ' Each part is scaled and rounded with ROUND_DOWN at 0 places before the two
                    ' are added. For example, with parts of 450 and 30 and a J0017 of 1.25, this
                    ' gives 562 + 37 = 599, whereas scaling the total of 480 would give 600.
                    Dim ﾌﾞｯｶD001 As Decimal
                    Dim ﾌﾞｯｶD002 As Decimal
                    ﾌﾞｯｶD001 = _common.Round(ﾍｲｾｲD001 * D0017, 0, enmRoundType.ROUND_DOWN)
                    ﾌﾞｯｶD002 = _common.Round(ﾍｲｾｲD002 * D0017, 0, enmRoundType.ROUND_DOWN)

                    Dim ﾌﾞｯｶD01 As Decimal
                    ﾌﾞｯｶD01 = ﾌﾞｯｶD001 + ﾌﾞｯｶD002

                    ' J0040 receives J0010, J0041 the combined difference, J0042 a fixed 0, J0044
                    ' the J0017 factor and J0045 the scaled sum. DIV keeps the source DIV until
                    ' J06032更ST renumbers it.
                    sSQL2 = "insert into JISY07WK("
                    sSQL2 &= "  NENDO"
                    sSQL2 &= " ,TUKI"
                    sSQL2 &= " ,TCD"
                    sSQL2 &= " ,HCD"
                    sSQL2 &= " ,DIV"
                    sSQL2 &= " ,CHKKEY"
                    sSQL2 &= " ,J0001"
                    sSQL2 &= " ,J0002"
                    sSQL2 &= " ,J0003"
                    sSQL2 &= " ,J0004"
                    sSQL2 &= " ,J0040"
                    sSQL2 &= " ,J0041"
                    sSQL2 &= " ,J0042"
                    sSQL2 &= " ,J0044"
                    sSQL2 &= " ,J0045"
                    sSQL2 &= ")"
                    sSQL2 &= " values("
                    sSQL2 &= " " & "'" & Replace(dr.Item("tb1_NENDO") & "", "'", "''") & "'"
                    ' A null TUKI is written as SQL null. Text values are quoted with any
                    ' apostrophes doubled so they stay inside the literal.
                    sSQL2 &= "," & IIf(IsDBNull(dr.Item("tb1_TUKI")) = True, "null", "'" & Replace(dr.Item("tb1_TUKI") & "", "'", "''") & "'")
                    sSQL2 &= "," & dr.Item("tb1_TCD").ToString
                    sSQL2 &= "," & dr.Item("tb1_HCD").ToString
                    sSQL2 &= "," & "'" & Replace(dr.Item("tb1_DIV") & "", "'", "''") & "'"
                    sSQL2 &= "," & "'" & Replace(dr.Item("tb1_CHKKEY") & "", "'", "''") & "'"
                    sSQL2 &= "," & "'" & Replace(dr.Item("tb1_J0001") & "", "'", "''") & "'"
                    sSQL2 &= "," & "'" & Replace(dr.Item("tb1_J0002") & "", "'", "''") & "'"
                    sSQL2 &= "," & "'" & Replace(dr.Item("tb1_J0003") & "", "'", "''") & "'"
                    sSQL2 &= "," & "'" & Replace(dr.Item("tb1_J0004") & "", "'", "''") & "'"
                    sSQL2 &= "," & "'" & Replace(dr.Item("tb1_J0010") & "", "'", "''") & "'"
                    sSQL2 &= "," & "'" & ﾍｲｾｲD01 & "'"
                    sSQL2 &= "," & "0"
                    sSQL2 &= "," & "'" & dr.Item("tb1_J0017") + 0 & "'"
                    sSQL2 &= "," & "'" & ﾌﾞｯｶD01 & "'"
                    sSQL2 &= ");"

                    _database.ExecuteSql(sSQL2)
                End While
            End If

            ' The method returns True only after every row is inserted; any failure is rethrown
            ' with the method name prefixed instead. The Finally block disposes the reader on both
            ' paths.
            flg = True
            Return flg
        Catch ex As Exception
            Throw New Exception("J06032更21 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function

    Public Function J06032更ST() As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim flg As Boolean = False

        Dim sSQL As String
        Dim sSQL2 As String
        Dim xcode_key1 As Integer = 0
        Dim xcode_key2 As Integer = 0
        Dim i As Integer = 0

        sSQL = "select "
        sSQL &= " tb1.NENDO as tb1_NENDO"
        sSQL &= ",tb1.TUKI as tb1_TUKI"
        sSQL &= ",tb1.TCD as tb1_TCD"
        sSQL &= ",tb1.HCD as tb1_HCD"
        sSQL &= ",tb1.DIV as tb1_DIV"
        sSQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        sSQL &= ",tb1.J0001 as tb1_J0001"
        sSQL &= ",tb1.J0002 as tb1_J0002"
        sSQL &= ",tb1.J0003 as tb1_J0003"
        sSQL &= ",tb1.J0004 as tb1_J0004"
        sSQL &= ",tb1.J0040 as tb1_J0040"
        sSQL &= ",tb1.J0041 as tb1_J0041"
        sSQL &= ",tb1.J0042 as tb1_J0042"
        sSQL &= ",tb1.J0044 as tb1_J0044"
        sSQL &= ",tb1.J0045 as tb1_J0045"
        sSQL &= " from JISY07WK as tb1"
        ' This order drives the numbering: within each HCD, the row with the largest J0041 comes
        ' first, and ties are broken by J0001.
        sSQL &= " order by tb1.HCD,tb1.J0041 desc,tb1.J0001;"

        Try

            dr = _database.ExecuteSql2(sSQL)

            If dr.HasRows Then
                While dr.Read
                    ' The counter restarts at 1 whenever TCD or HCD changes from the previous row.
                    ' For example, rows for HCD 301 with J0041 900 and 500, followed by HCD 302,
                    ' get DIV 1, 2 and then 1.
                    If xcode_key1 <> dr.Item("tb1_TCD") Or xcode_key2 <> dr.Item("tb1_HCD") Then
                        xcode_key1 = dr.Item("tb1_TCD")
                        xcode_key2 = dr.Item("tb1_HCD")
                        i = 1
                    Else
                        i = i + 1
                    End If

                    sSQL2 = "UPDATE JISY07WK SET "
                    sSQL2 &= " DIV = " & " " & i & ""
                    ' The update matches on CHKKEY alone, so it relies on CHKKEY identifying a
                    ' single row of the work table.
                    sSQL2 &= " where CHKKEY ='" & Replace(dr.Item("tb1_CHKKEY") & "", "'", "''") & "';"
                    _database.ExecuteSql(sSQL2)


                End While
            End If

            ' J06032更ST likewise returns True only on success and rethrows any failure with its
            ' name prefixed. The reader is disposed in Finally whether the method returns or
            ' throws.
            flg = True
            Return flg
        Catch ex As Exception
            Throw New Exception("J06032更ST " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

    End Function

End Class

' Recalculates and seeds records in the 高額療養 and 高介合算 tables for one month and one TCD/HCD pair,
' taken from the class's YearMonth, PrefectureCode and InsurerNumber values. 高額療養一更 rebuilds every
' DIV=1 row of 高額療養. Each is rebuilt from that month's DIV=0 row minus the DIV 2–4 rows, and the
' results, running totals and '×' check marks are written back by PKSEQ. 高介合算前 adds a blank 高介合算
' row for the requested DIV only when one does not already exist. Both read through
' _database.ExecuteSql2, write through _database.ExecuteSql, return True on success and rethrow
' any failure wrapped with the method's name.
Partial Public Class ClsKousin月年

    '高額療養一更
    Function 高額療養一更() As Boolean
        ' Declared outside the Try so the Finally block can dispose the reader whether or not the
        ' query succeeds.
        Dim RecData As Odbc.OdbcDataReader = Nothing
        高額療養一更 = False 'ﾘﾀｰﾝ値初期化
        Dim SqlTxt As String = ""
        SqlTxt += "select "
        SqlTxt += " tb1.PKSEQ as tb1_PKSEQ"
        SqlTxt += ",tb1.T11 as tb1_T11"
        SqlTxt += ",tb1.TUKI as tb1_TUKI"
        SqlTxt += ",tb1.TCD as tb1_TCD"
        SqlTxt += ",tb1.HCD as tb1_HCD"
        SqlTxt += ",tb1.T12 as tb1_T12"
        SqlTxt += ",tb1.T13 as tb1_T13"
        SqlTxt += ",tb1.T14 as tb1_T14"
        SqlTxt += ",tb1.T15 as tb1_T15"
        SqlTxt += ",tb1.T16 as tb1_T16"
        SqlTxt += ",tb1.T17 as tb1_T17"
        SqlTxt += ",tb1.CHK01 as tb1_CHK01"
        SqlTxt += ",tb1.CHK02 as tb1_CHK02"
        SqlTxt += ",tb1.T151 as tb1_T151"
        SqlTxt += ",tb1.T152 as tb1_T152"
        SqlTxt += ",tb1.T112 as tb1_T112"
        SqlTxt += ",tb1.T122 as tb1_T122"
        SqlTxt += ",tb1.T132 as tb1_T132"
        SqlTxt += ",tb1.T142 as tb1_T142"
        SqlTxt += ",tb1.T153 as tb1_T153"
        SqlTxt += ",tb1.T113 as tb1_T113"
        SqlTxt += ",tb1.T123 as tb1_T123"
        SqlTxt += ",tb1.T133 as tb1_T133"
        SqlTxt += ",tb1.T143 as tb1_T143"
        SqlTxt += ",tb1.T154 as tb1_T154"
        SqlTxt += ",tb1.T114 as tb1_T114"
        SqlTxt += ",tb1.T124 as tb1_T124"
        SqlTxt += ",tb1.T134 as tb1_T134"
        SqlTxt += ",tb1.T144 as tb1_T144"
        SqlTxt += ",tb1.T155 as tb1_T155"
        SqlTxt += ",tb1.T115 as tb1_T115"
        SqlTxt += ",tb1.T125 as tb1_T125"
        SqlTxt += ",tb1.T135 as tb1_T135"
        SqlTxt += ",tb1.T145 as tb1_T145"
        SqlTxt += ",tb1.T156 as tb1_T156"
        SqlTxt += ",tb1.T116 as tb1_T116"
        SqlTxt += ",tb1.T126 as tb1_T126"
        SqlTxt += ",tb1.T136 as tb1_T136"
        SqlTxt += ",tb1.T146 as tb1_T146"
        SqlTxt += ",tb1.T157 as tb1_T157"
        SqlTxt += ",tb1.T117 as tb1_T117"
        SqlTxt += ",tb1.T127 as tb1_T127"
        SqlTxt += ",tb1.T137 as tb1_T137"
        SqlTxt += ",tb1.T147 as tb1_T147"
        SqlTxt += ",tb1.CHK29 as tb1_CHK29"
        SqlTxt += ",tb1.CHK30 as tb1_CHK30"
        SqlTxt += " from 高額療養 as tb1"
        ' Only DIV=1 rows for this month and TCD/HCD are recalculated; TUKI is compared as quoted
        ' text while TCD and HCD are concatenated as bare numbers.
        SqlTxt += " where tb1.TUKI = '" & YearMonth & "'" _
             & " and tb1.TCD = " & PrefectureCode.ToString _
             & " and tb1.HCD = " & InsurerNumber.ToString _
             & " and tb1.DIV = 1" '1:入力
        SqlTxt += ";"

        Try
            RecData = _database.ExecuteSql2(SqlTxt)

            ' With no matching rows the loop is skipped, nothing is updated and the function still
            ' returns True.
            If RecData.HasRows Then
                While RecData.Read
                    ' Each DIV=1 row reads the DIV=0 row's T12–T17 for the same TUKI, TCD and HCD,
                    ' with one Refer2 query per column.
                    Dim v_T12 = Refer2("高額療養", "T12", "TUKI = '" & RecData("tb1_TUKI") & "' And TCD = " & RecData("tb1_TCD") & " And HCD = " & RecData("tb1_HCD") & " And DIV = 0", "")
                    Dim v_T13 = Refer2("高額療養", "T13", "TUKI = '" & RecData("tb1_TUKI") & "' And TCD = " & RecData("tb1_TCD") & " And HCD = " & RecData("tb1_HCD") & " And DIV = 0", "")
                    Dim v_T14 = Refer2("高額療養", "T14", "TUKI = '" & RecData("tb1_TUKI") & "' And TCD = " & RecData("tb1_TCD") & " And HCD = " & RecData("tb1_HCD") & " And DIV = 0", "")
                    Dim v_T15 = Refer2("高額療養", "T15", "TUKI = '" & RecData("tb1_TUKI") & "' And TCD = " & RecData("tb1_TCD") & " And HCD = " & RecData("tb1_HCD") & " And DIV = 0", "")
                    Dim v_T16 = Refer2("高額療養", "T16", "TUKI = '" & RecData("tb1_TUKI") & "' And TCD = " & RecData("tb1_TCD") & " And HCD = " & RecData("tb1_HCD") & " And DIV = 0", "")
                    Dim v_T17 = Refer2("高額療養", "T17", "TUKI = '" & RecData("tb1_TUKI") & "' And TCD = " & RecData("tb1_TCD") & " And HCD = " & RecData("tb1_HCD") & " And DIV = 0", "")
                    ' Totals of the same six columns over every DIV 2, 3 and 4 row of that month
                    ' and TCD/HCD.
                    Dim v_S12 = Refer2("高額療養", "sum(T12)", "TUKI = '" & RecData("tb1_TUKI") & "' And TCD = " & RecData("tb1_TCD") & " And HCD = " & RecData("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    Dim v_S13 = Refer2("高額療養", "sum(T13)", "TUKI = '" & RecData("tb1_TUKI") & "' And TCD = " & RecData("tb1_TCD") & " And HCD = " & RecData("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    Dim v_S14 = Refer2("高額療養", "sum(T14)", "TUKI = '" & RecData("tb1_TUKI") & "' And TCD = " & RecData("tb1_TCD") & " And HCD = " & RecData("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    Dim v_S15 = Refer2("高額療養", "sum(T15)", "TUKI = '" & RecData("tb1_TUKI") & "' And TCD = " & RecData("tb1_TCD") & " And HCD = " & RecData("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    Dim v_S16 = Refer2("高額療養", "sum(T16)", "TUKI = '" & RecData("tb1_TUKI") & "' And TCD = " & RecData("tb1_TCD") & " And HCD = " & RecData("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    Dim v_S17 = Refer2("高額療養", "sum(T17)", "TUKI = '" & RecData("tb1_TUKI") & "' And TCD = " & RecData("tb1_TCD") & " And HCD = " & RecData("tb1_HCD") & " And DIV >= 2 And DIV <= 4", "")
                    ' Each y value is the DIV=0 amount less the DIV 2–4 total; for example, T12 of
                    ' 1000 with DIV 2–4 rows summing to 300 gives v_y12 = 700.
                    Dim v_y12 = v_T12 - v_S12
                    Dim v_y13 = v_T13 - v_S13
                    Dim v_y14 = v_T14 - v_S14
                    Dim v_y15 = v_T15 - v_S15
                    Dim v_y16 = v_T16 - v_S16
                    Dim v_y17 = v_T17 - v_S17

                    ' Each g value adds four columns already stored on this DIV=1 row to the
                    ' matching y value, so v_g12 = v_y12 + T112 + T122 + T132 + T142.
                    Dim v_g12 As Decimal = v_y12 + RecData("tb1_T112") + RecData("tb1_T122") + RecData("tb1_T132") + RecData("tb1_T142")
                    Dim v_g13 As Decimal = v_y13 + RecData("tb1_T113") + RecData("tb1_T123") + RecData("tb1_T133") + RecData("tb1_T143")
                    Dim v_g14 As Decimal = v_y14 + RecData("tb1_T114") + RecData("tb1_T124") + RecData("tb1_T134") + RecData("tb1_T144")
                    Dim v_g15 As Decimal = v_y15 + RecData("tb1_T115") + RecData("tb1_T125") + RecData("tb1_T135") + RecData("tb1_T145")
                    Dim v_g16 As Decimal = v_y16 + RecData("tb1_T116") + RecData("tb1_T126") + RecData("tb1_T136") + RecData("tb1_T146")
                    Dim v_g17 As Decimal = v_y17 + RecData("tb1_T117") + RecData("tb1_T127") + RecData("tb1_T137") + RecData("tb1_T147")
                    Dim SqlTxt_UPDATE As String = "UPDATE 高額療養 SET "
                    ' Concatenation binds looser than subtraction, so the difference is computed
                    ' first; v_y12 = 700 and v_y13 = 200 store T11 = 500.
                    SqlTxt_UPDATE += " T11 =  " & v_y12 - v_y13
                    SqlTxt_UPDATE += ",T12 =  " & v_y12
                    SqlTxt_UPDATE += ",T13 =  " & v_y13
                    SqlTxt_UPDATE += ",T14 =  " & v_y14
                    SqlTxt_UPDATE += ",T15 =  " & v_y15
                    SqlTxt_UPDATE += ",T16 =  " & v_y16
                    SqlTxt_UPDATE += ",T17 =  " & v_y17
                    ' CHK01 gets '×' when v_y12 differs from v_y14 − v_y15 and is blank otherwise;
                    ' v_y12 = 700, v_y14 = 900 and v_y15 = 200 leave it blank, while v_y15 = 150
                    ' marks it. CHK02 checks v_y13 against v_y16 − v_y17 the same way.
                    SqlTxt_UPDATE += ",CHK01 =  '" & If(v_y12 - (v_y14 - v_y15) <> 0, "×", "") & "'"
                    SqlTxt_UPDATE += ",CHK02 =  '" & If(v_y13 - (v_y16 - v_y17) <> 0, "×", "") & "'"
                    ' The g values follow the same layout in T151–T157, and CHK29 and CHK30 apply
                    ' the same two checks to them.
                    SqlTxt_UPDATE += ",T151 =  " & v_g12 - v_g13
                    SqlTxt_UPDATE += ",T152 =  " & v_g12
                    SqlTxt_UPDATE += ",T153 =  " & v_g13
                    SqlTxt_UPDATE += ",T154 =  " & v_g14
                    SqlTxt_UPDATE += ",T155 =  " & v_g15
                    SqlTxt_UPDATE += ",T156 =  " & v_g16
                    SqlTxt_UPDATE += ",T157 =  " & v_g17
                    SqlTxt_UPDATE += ",CHK29 =  '" & If(v_g12 - (v_g14 - v_g15) <> 0, "×", "") & "'"
                    SqlTxt_UPDATE += ",CHK30 =  '" & If(v_g13 - (v_g16 - v_g17) <> 0, "×", "") & "'"


                    ' The update is keyed on the PKSEQ of the row just read, so each selected
                    ' DIV=1 row is rewritten once and the DIV 0 and 2–4 rows are left untouched.
                    SqlTxt_UPDATE += " where PKSEQ = " & RecData("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(SqlTxt_UPDATE)
                End While

            End If


            高額療養一更 = True 'ﾘﾀｰﾝ値設定
        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner exception, so the caller sees a throw rather than a False result.
            Throw New Exception("高額療養一更 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, releasing the reader opened by ExecuteSql2.
            If RecData IsNot Nothing Then
                RecData.Dispose()
            End If
        End Try

        Return 高額療養一更

    End Function

    '高介合算前
    Function 高介合算前(ByVal gDIV As Integer) As Boolean
        Dim RecData As Odbc.OdbcDataReader = Nothing
        高介合算前 = False 'ﾘﾀｰﾝ値初期化
        Dim SqlTxt As String = ""
        SqlTxt += "select "
        SqlTxt += " tb1.TCD as tb1_TCD"
        SqlTxt += ",tb1.HCD as tb1_HCD"
        SqlTxt += " from 保険者マスタ as tb1"
        ' The master row for the current TCD/HCD is the source of the values inserted below.
        SqlTxt += " where tb1.TCD = " & PrefectureCode & " and tb1.HCD = " & InsurerNumber
        ' The NOT EXISTS guard yields the master row only while no 高介合算 row exists for this month,
        ' TCD/HCD and gDIV, so repeated calls with the same gDIV insert nothing.
        SqlTxt += " and NOT EXISTS(select TUKI from 高介合算 where TUKI = '" & YearMonth & "' and TCD = tb1.TCD and HCD = tb1.HCD and DIV = " & gDIV & ")"
        SqlTxt += ";"
        Try
            RecData = _database.ExecuteSql2(SqlTxt)
            If RecData.HasRows Then
                While RecData.Read
                    Dim SqlTxt_INSERT As String = "insert into 高介合算("
                    SqlTxt_INSERT += "  NENDO"
                    SqlTxt_INSERT += " ,TUKI"
                    SqlTxt_INSERT += " ,TCD"
                    SqlTxt_INSERT += " ,HCD"
                    SqlTxt_INSERT += " ,DIV"
                    ' Format(I, "00") zero-pads the number, producing the column names CHK01
                    ' through CHK30.
                    For I As Integer = 1 To 30
                        SqlTxt_INSERT += ",CHK" & Format(I, "00")
                    Next
                    SqlTxt_INSERT += " ,SEL"
                    SqlTxt_INSERT += " ,CDATE"
                    SqlTxt_INSERT += ")"
                    SqlTxt_INSERT += " values("
                    ' The values must follow the column order above: NENDO, TUKI, TCD, HCD, DIV,
                    ' the thirty CHK columns, SEL, then CDATE.
                    SqlTxt_INSERT += " '" & FiscalYear & "'"
                    SqlTxt_INSERT += ",'" & YearMonth & "'"
                    SqlTxt_INSERT &= "," & RecData("tb1_TCD") 'TCD
                    SqlTxt_INSERT &= "," & RecData("tb1_HCD") 'HCD
                    SqlTxt_INSERT += "," & gDIV 'DIV

                    ' Supplies one empty string for each of the thirty CHK columns; this count
                    ' must match the column loop or the insert's column and value counts diverge.
                    For i As Integer = 1 To 30
                        SqlTxt_INSERT += ",''"
                    Next
                    SqlTxt_INSERT += "," & 0
                    ' CDATE is stored as text holding the current date in yyyy/MM/dd form.
                    SqlTxt_INSERT += ",'" & Now.ToString("yyyy/MM/dd") & "'"
                    SqlTxt_INSERT += ");"


                    _database.ExecuteSql(SqlTxt_INSERT)

                End While

            End If

            高介合算前 = True 'ﾘﾀｰﾝ値設定
        Catch ex As Exception
            ' The failure is wrapped with the method name in the same way as in 高額療養一更, keeping
            ' the original as the inner exception.
            Throw New Exception("高介合算前 " & ex.Message, ex)
        Finally
            If RecData IsNot Nothing Then
                RecData.Dispose()
            End If
        End Try

        Return 高介合算前

    End Function

End Class

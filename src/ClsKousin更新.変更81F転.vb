Imports System.Data.Odbc
Partial Public Class ClsKousin更新
    ''' <summary>
    ''' Refreshes each HENY09F11 line from the 附表分解F row whose SEQ equals the line's DIV and whose
    ''' own DIV is 01, plus a name and a rate looked up by the joined codes. Returns True or throws
    ''' with the method name prefixed.
    ''' </summary>
    Public Function 変更81F転() As Boolean
        Dim resul As OdbcDataReader = Nothing
        Dim ret As Boolean = False
        Dim sq As String = "select "   'select内必須
        sq += " tb1.PKSEQ as tb1_PKSEQ"
        sq += ",tb1.NENDO as tb1_NENDO"     '年度列番号()
        sq += ",tb1.TCD as tb1_TCD"
        sq += ",tb1.HCD as tb1_HCD"
        sq += ",tb1.H0001 as tb1_H0001"    '"事業名②(DIV=①の大CDNo)"
        sq += ",tb1.H0002 as tb1_H0002"    '"事業名②(DIV=①の中CDNo)"
        sq += ",tb1.H0003 as tb1_H0003"    '"事業名②(DIV=①の小CDNo)"
        sq += ",tb1.H0004 as tb1_H0004"    '事業CDの更新桁　1001～9999(当該年度)
        sq += ",tb1.H0010 as tb1_H0010"    '事業名②(DIV=①の中小名称)
        sq += ",tb1.H0011 as tb1_H0011"    '前年度　完成金額(DIV=①の対象年度前年度末出来高累計額)
        sq += ",tb1.H0012 as tb1_H0012"    '当該年度　完成金額(DIV=①の当該年度中完成金額)
        sq += ",tb1.H0013 as tb1_H0013"    '事業費
        sq += ",tb1.H0014 as tb1_H0014"    '出来高率A
        sq += ",tb1.H0015 as tb1_H0015"    '出来高額A(DIV=①の総事業費)
        sq += ",tb1.H0016 as tb1_H0016"    '出来高額B(DIV=①の対象年度前年度末現在出来高累計額)
        sq += ",tb1.H0017 as tb1_H0017"    '調整率B（マースター取得　NENDO = @NENDO And 区分 = 1 And CD = @CD)
        sq += ",tb1.H0018 as tb1_H0018"    '割掛額（本工事負担額）
        sq += ",tb1.H0019 as tb1_H0019"    '出来高額2
        sq += ",tb1.H0161 as tb1_H0161"    '中計速算用種目CD
        sq += ",tb2.大CD as tb2_大CD"
        sq += ",tb2.中CD as tb2_中CD"
        sq += ",tb2.小CD as tb2_小CD"
        sq += ",tb2.F0001 as tb2_F0001"    '前年度末出来高額	DIV = 01
        sq += ",tb2.F0002 as tb2_F0002"    '当該年度中完成（++）	DIV = 01
        sq += ",tb2.F0003 as tb2_F0003"    '事業費	DIV = 01
        sq += ",tb2.F0005 as tb2_F0005"    '前年度末出来高額	DIV = 01
        sq += ",tb2.F0006 as tb2_F0006"    '総事業費（++）	DIV = 01
        sq += " from HENY09F11 as tb1"
        ' The inner join drops lines with no such breakdown row, so those lines are left
        ' unchanged.
        sq += " inner join 附表分解F as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD = tb2.HCD and tb1.DIV = tb2.SEQ"
        ' FiscalYear is a Date concatenated into quotes, so the literal is its default string
        ' form.
        sq += " where tb1.NENDO = '" & FiscalYear & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb2.DIV = 01"
        sq += ";"
        Try
            resul = _database.ExecuteSql2(sq, -1)
            If resul.HasRows Then
                Dim sdynamic As String = ""
                While resul.Read
                    Dim 年度yyyy As DateTime = resul("tb1_NENDO")
                    ' sCD is the three codes joined, e.g. "01", "02", "05" give "010205"; it keys
                    ' both 附表事業名 lookups below.
                    Dim sCD As String = resul("tb2_大CD") & resul("tb2_中CD") & resul("tb2_小CD")

                    sdynamic = "UPDATE HENY09F11 SET "
                    ' H0001 gets the joined code and H0002 to H0004 get 大CD, 中CD and 小CD; single
                    ' quotes are doubled so a quote in a code does not end the literal.
                    sdynamic += " H0001 =  '" & Replace(resul("tb2_大CD") & resul("tb2_中CD") & resul("tb2_小CD"), "'", "''") & "'"  '事業名②(DIV=①の大CDNo)
                    sdynamic += ",H0002 =  '" & Replace(resul("tb2_大CD").ToString(), "'", "''") & "'"    '事業名②(DIV=①の中CDNo)
                    sdynamic += ",H0003 =  '" & Replace(resul("tb2_中CD").ToString(), "'", "''") & "'"    '事業名②(DIV=①の小CDNo)
                    sdynamic += ",H0004 =  '" & Replace(resul("tb2_小CD").ToString(), "'", "''") & "'"    '事業名②(DIV=①の小CDNo)
                    sdynamic += ",H0010 =  '" & Replace(Refer("附表事業名", "中名称", "NENDO = '" & 年度yyyy & "' And 区分 = 1 And CD = '" & sCD & "'", ""), "'", "''") & "'"    '仮"事業名②(DIV=①の中小名称)
                    ' Amounts are concatenated without quotes, so their text goes into the SQL as
                    ' numeric literals.
                    sdynamic += ",H0011 =  " & resul("tb2_F0001")   '"前年度　完成金額(DIV=①の対象年度前年度末出来高累計額)
                    sdynamic += ",H0012 =  " & resul("tb2_F0002")   '"当該年度　完成金額(DIV=①の当該年度中完成金額)
                    sdynamic += ",H0013 =  " & resul("tb2_F0003")   '"事業費
                    ' H0014 and H0161 are set to 0 on every line, whatever the breakdown row
                    ' holds.
                    sdynamic += ",H0014 =  " & 0   '"出来高率A
                    sdynamic += ",H0015 =  " & resul("tb2_F0005")    '"出来高額A(DIV=①の総事業費)
                    sdynamic += ",H0016 =  " & resul("tb2_F0006")   '"出来高額B(DIV=①の対象年度前年度末現在出来高累計額)
                    ' H0017 takes 調整率 with the same condition as the name lookup, written
                    ' unquoted.
                    sdynamic += ",H0017 =  " & Refer2("附表事業名", "調整率", "NENDO = '" & 年度yyyy & "' And 区分 = 1 And CD = '" & sCD & "'", "")   '"調整率B
                    sdynamic += ",H0161 =  " & 0     '"中計速算用種目CD
                    sdynamic += " where PKSEQ = " & resul("tb1_PKSEQ") & ";"
                    ' Each line is updated by its own PKSEQ while the reader stays open.
                    _database.ExecuteSql(sdynamic, -1)
                End While
            End If
            ' True also when the join matched no line.
            ret = True
        Catch ex As Exception
            Throw New Exception("変更81F転 " & ex.Message, ex)
        Finally
            ' Disposed on success and on failure alike.
            If resul IsNot Nothing Then resul.Dispose()
        End Try
        Return ret
    End Function
End Class

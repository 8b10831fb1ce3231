Imports System.Data.Odbc

Partial Public Class ClsKousin更新

    ''' <summary>
    ''' 地域単位 在宅療養指導料２：様式Y11 の DIV 1, 7, 5 の行へ、Y207/Y208/Y211/Y212 は 算出表B の
    ''' T11/T12/T14/T15 から、３～９行目（Y3xx～Y9xx）は 表Ｙ分解F の SEQ 1～7 から転記する
    ''' （変表Y転014 の DIV 4 版、変表Y転02 の 様式Y12 版にあたる）。
    ''' </summary>
    Public Function 変表Y転01() As Boolean
        Dim dt As OdbcDataReader = Nothing
        変表Y転01 = False

        Dim strSQL As String = "select "

        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.年度 as tb1_年度"
        strSQL &= ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL &= ",tb1.保険者番号 as tb1_保険者番号"
        strSQL &= ",tb1.DIV as tb1_DIV"

        strSQL &= " from 様式Y11 as tb1"
        ' The ? markers are bound by position to FiscalYear, PrefectureNumber and InsurerNumber,
        ' in the order they are passed to ExecuteSql2 below.
        strSQL &= " where tb1.年度 = ? and " _
                   & "tb1.都道府県番号 = ? and " _
                   & "tb1.保険者番号 = ? and " _
                   & "tb1.DIV in(1,7,5)"

        strSQL &= ";"

        Try
            dt = _database.ExecuteSql2(strSQL, -1, FiscalYear, PrefectureNumber, InsurerNumber)
            If dt.HasRows = True Then
                Do While dt.Read
                    ' The filter is built from the row just read. 更DIV takes that row's own DIV,
                    ' so rows with DIV 1, 7 and 5 each draw from their own 算出表B and 表Ｙ分解F rows.
                    Dim wKey As String = "NENDO = '" & dt("tb1_年度") & "' And TCD = " & dt("tb1_都道府県番号") & " And HCD = " & dt("tb1_保険者番号") & " And 更DIV = " & dt("tb1_DIV")
                    Dim strSQLx As String = "UPDATE 様式Y11 SET "
                    ' This list holds the values for the UPDATE's ? markers. The order of the Add
                    ' calls must match the order of the markers in the SET text, and PKSEQ is
                    ' added last.
                    Dim 値 As New List(Of Object)

                    strSQLx &= " Y207 =  ?" : 値.Add(Refer2("算出表B", "T11", wKey, ""))
                    strSQLx &= ",Y208 =  ?" : 値.Add(Refer2("算出表B", "T12", wKey, ""))
                    ' Y210 is written as literal text with no marker, so no value is added and the
                    ' list stays aligned. It becomes 0 on every run.
                    strSQLx &= ",Y210 =  " & CStr(0)
                    strSQLx &= ",Y211 =  ?" : 値.Add(Refer2("算出表B", "T14", wKey, ""))
                    strSQLx &= ",Y212 =  ?" : 値.Add(Refer2("算出表B", "T15", wKey, ""))
                    ' SEQ n fills row n+2: SEQ 1 fills Y300..Y312, SEQ 7 fills Y900..Y912.
                    For wSEQ As Integer = 1 To 7
                        Dim wY As String = ",Y" & (wSEQ + 2)
                        Dim wCond As String = "SEQ = " & wSEQ & " And " & wKey
                        ' This column alone is read through Refer instead of Refer2. Because it is
                        ' sent as a parameter, its quotes need no doubling.
                        strSQLx &= wY & "00 =  ?" : 値.Add(Refer("表Ｙ分解F", "Y300", wCond, ""))
                        strSQLx &= wY & "01 =  ?" : 値.Add(Refer2("表Ｙ分解F", "Y301", wCond, ""))
                        strSQLx &= wY & "02 =  ?" : 値.Add(Refer2("表Ｙ分解F", "Y302", wCond, ""))
                        strSQLx &= wY & "06 =  ?" : 値.Add(Refer2("表Ｙ分解F", "Y306", wCond, ""))
                        strSQLx &= wY & "07 =  ?" : 値.Add(Refer2("表Ｙ分解F", "Y307", wCond, ""))
                        strSQLx &= wY & "08 =  ?" : 値.Add(Refer2("表Ｙ分解F", "Y308", wCond, ""))
                        ' This field is zeroed the same way as Y210, again without a value in the
                        ' list.
                        strSQLx &= wY & "10 =  " & CStr(0)
                        strSQLx &= wY & "11 =  ?" : 値.Add(Refer2("表Ｙ分解F", "Y311", wCond, ""))
                        strSQLx &= wY & "12 =  ?" : 値.Add(Refer2("表Ｙ分解F", "Y312", wCond, ""))
                    Next

                    ' PKSEQ limits the UPDATE to the row the reader is on.
                    strSQLx += " where PKSEQ = ?;"
                    値.Add(dt("tb1_PKSEQ"))
                    ' The UPDATE runs immediately for each row. If a later row fails, nothing here
                    ' rolls back rows already written.
                    _database.ExecuteSql(strSQLx, -1, 値.ToArray())
                Loop
            End If
            変表Y転01 = True
        Catch ex As Exception
            Throw New Exception("変表Y転01 " & ex.Message, ex)
        Finally
            If dt IsNot Nothing Then dt.Dispose()
        End Try
    End Function

End Class

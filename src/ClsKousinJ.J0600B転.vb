' Copies twelve amount columns from HENY08002 into the matching rows of JISY07001C for one fiscal
' year and prefecture. One SELECT joins the two tables on NENDO, TCD and HCD and filters insurers
' according to gikbn1. Each returned row then drives its own UPDATE of JISY07001C, keyed by that
' row's PKSEQ. FiscalYear, PrefectureNumber, InsurerNumber and _database belong to the rest of the
' partial class. Any failure is rethrown with the method name prefixed.
Imports System.Web.HttpContext
Imports System.Data.Odbc
Imports System.Math
Imports System.DBNull

Partial Public Class ClsKousinJ

#Region "保険者負担情報個別表データ追加 J0600B転"
    '************************************************************************************************
    '* メソッド名     ：個別表データ追加
    '* 
    '* 構文           ：J0600B転()
    '*
    '* 機能　　　　　　：指定された場合情報都別表データを基に保険者負担情報個別表を更新する
    '* 
    '* 　　　　　　　41                　　 42                  	      43                      
    '*  J5241	高額長期共同事業負担額	J5252	審査共同事業負担額	J5211	共同事業業務委託費
    '*	44			
    '*	J5212	一部負担払戻し金	
    '*	51			
    '*	J5321	糖度高額医療負担額	
    '*	52			
    '*	J5322	糖度共同事業納付金	
    '*	53			
    '*	J5331	社保調整金	
    '*	54			
    '*	J5332	資格無し訂正金	
    '*	57			
    '*	J5301	退職者給付拠出金	
    '*	58			
    '*	J5302	退職者給付交付金	
    '*	511			
    '*	J5311	介護大拠出金	
    '*	512			
    '*	J5312	前期高齢者納付金	
    '*
    '*
    Public Function J0600B転(ByVal gikbn1 As Integer) As Boolean
        Dim myOdbcReader As OdbcDataReader = Nothing

        Dim strSelect As String = ""
        ' Set to True only after the loop finishes. Errors leave through the Catch, so a caller
        ' gets either True or an exception.
        Dim flag As Boolean = False
        strSelect = "select "
        ' tb1_PKSEQ is the key that each UPDATE in the loop targets.
        strSelect = strSelect & " tb1.PKSEQ as tb1_PKSEQ"
        strSelect = strSelect & ",tb2.PKSEQ as tb2_PKSEQ"
        strSelect = strSelect & ",tb1.J5241 as tb1_J5241"
        strSelect = strSelect & ",tb1.J5252 as tb1_J5252"
        strSelect = strSelect & ",tb1.J5211 as tb1_J5211"
        strSelect = strSelect & ",tb1.J5212 as tb1_J5212"
        strSelect = strSelect & ",tb1.J5321 as tb1_J5321"
        strSelect = strSelect & ",tb1.J5322 as tb1_J5322"
        strSelect = strSelect & ",tb1.J5331 as tb1_J5331"
        strSelect = strSelect & ",tb1.J5332 as tb1_J5332"
        strSelect = strSelect & ",tb1.J5301 as tb1_J5301"
        strSelect = strSelect & ",tb1.J5302 as tb1_J5302"
        strSelect = strSelect & ",tb1.J5311 as tb1_J5311"
        strSelect = strSelect & ",tb1.J5312 as tb1_J5312"
        ' These H columns are the sources, and the loop reads them back by their tb2_ aliases.
        strSelect = strSelect & ",tb2.H5241 as tb2_H5241"
        strSelect = strSelect & ",tb2.H5252 as tb2_H5252"
        strSelect = strSelect & ",tb2.H5211 as tb2_H5211"
        strSelect = strSelect & ",tb2.H5272 as tb2_H5272"
        strSelect = strSelect & ",tb2.H5291 as tb2_H5291"
        strSelect = strSelect & ",tb2.H5292 as tb2_H5292"
        strSelect = strSelect & ",tb2.H5321 as tb2_H5321"
        strSelect = strSelect & ",tb2.H5322 as tb2_H5322"
        strSelect = strSelect & ",tb2.H5301 as tb2_H5301"
        strSelect = strSelect & ",tb2.H5302 as tb2_H5302"
        strSelect = strSelect & ",tb2.H5311 as tb2_H5311"
        strSelect = strSelect & ",tb2.H5312 as tb2_H5312"

        strSelect = strSelect & " from JISY07001C as tb1"
        strSelect = strSelect & " inner join HENY08002 as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD"

        ' gikbn1 is compared inside the SQL text itself. With 0, only the row whose HCD equals
        ' InsurerNumber qualifies. With 1, the InsurerNumber test is ignored ("1 = 0" is false),
        ' and every insurer whose 保険者マスタ SEL is 1 qualifies. With any other value, both branches
        ' are false, no rows come back, and the method still returns True.
        strSelect = strSelect & "  where tb1.NENDO =  '" & FiscalYear & "'" _
                                        & "  and  tb1.TCD =  " & PrefectureNumber.ToString & "" _
                                        & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "" _
                                        & "  and   " + gikbn1.ToString + " = 0)" _
                                        & " or ( (select SEL from 保険者マスタ where " _
                                        & " TCD = tb1.TCD " _
                                        & " and  HCD = tb1.HCD)  = 1 " _
                                        & " and   " + gikbn1.ToString + "= 1))" _
                                        & "  and  tb1.HCD between 001 and 299" _
                                        & " and  tb1.NENDO = tb2.NENDO " _
                                        & " and  tb1.TCD = tb2.TCD " _
                                        & " and  tb1.HCD = tb2.HCD"

        Try
            Dim strSQL2 As String

            'SQL文の実行
            myOdbcReader = _database.ExecuteSql2(strSelect)

            'SQL文のヘッダー部分の編集
            If (myOdbcReader.HasRows) Then
                ' Each UPDATE runs as soon as its row is read, so rows updated before a failing
                ' one are not undone here.
                While myOdbcReader.Read()
                    strSQL2 = "UPDATE JISY07001C SET "

                    strSQL2 += " J5241 =  " & myOdbcReader.Item("tb2_H5241")
                    strSQL2 += ",J5252 =  " & myOdbcReader.Item("tb2_H5252")
                    strSQL2 += ",J5211 =  " & myOdbcReader.Item("tb2_H5211")
                    ' The source codes do not all match the target codes. J5212 takes H5272, J5321
                    ' and J5322 take H5291 and H5292, and J5331 and J5332 take H5321 and H5322.
                    ' Keep this pairing when adding columns.
                    strSQL2 += ",J5212 =  " & myOdbcReader.Item("tb2_H5272")
                    strSQL2 += ",J5321 =  " & myOdbcReader.Item("tb2_H5291")
                    strSQL2 += ",J5322 =  " & myOdbcReader.Item("tb2_H5292")
                    strSQL2 += ",J5331 =  " & myOdbcReader.Item("tb2_H5321")
                    strSQL2 += ",J5332 =  " & myOdbcReader.Item("tb2_H5322")
                    strSQL2 += ",J5301 =  " & myOdbcReader.Item("tb2_H5301")
                    strSQL2 += ",J5302 =  " & myOdbcReader.Item("tb2_H5302")
                    strSQL2 += ",J5311 =  " & myOdbcReader.Item("tb2_H5311")
                    strSQL2 += ",J5312 =  " & myOdbcReader.Item("tb2_H5312")

                    ' PKSEQ alone identifies the target row, so every amount column in that row is
                    ' overwritten.
                    strSQL2 += " where PKSEQ = " & myOdbcReader.Item("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(strSQL2)

                End While
            End If

            flag = True
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the method name is
            ' prefixed to its message.
            Throw New Exception("J0600B転 " & ex.Message, ex)
        Finally
            ' Runs on both the success and the failure path, so the reader is always disposed.
            If myOdbcReader IsNot Nothing Then myOdbcReader.Dispose()
        End Try

        Return flag

    End Function
#End Region


End Class

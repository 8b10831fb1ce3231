' Clears the entry fields of selected JISY07011 rows by reading each matching row and then issuing
' one UPDATE for it keyed by PKSEQ. Rows are chosen by FiscalYear, PrefectureNumber and DIV 06,
' and gikbn1 picks between a single insurer (InsurerNumber) and every insurer flagged SEL = 1 in
' 保険者マスタ. For each row, the J1001xx through J1004xx and J1040xx columns become empty strings, and
' the J1041xx, J1044xx, J1045xx, J1341xx, J1345xx, J1641xx and J1645xx columns become 0. The key
' columns are written back with the values just read. Both statements are built by string
' concatenation and run through _database, and the reader stays open while the updates run. Option
' Strict Off is needed here because reader fields of type Object are joined into SQL text with &.
Option Strict Off
Imports System.Data.Odbc
Partial Public Class ClsKousinJ

#Region "受診者情報"
    'JISY07011を更新するための関数
    Public Function J060112更12(gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose it even when the query itself
        ' throws.
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        ' Rebuilt from scratch on every loop pass, so no SET text carries over from one row to the
        ' next.
        Dim updsql As String

        ' Any exception is rethrown by the Catch below, so a caller only ever sees True or an
        ' exception, never this False.
        J060112更12 = False

        '受診者情報から該当データを探す
        sql = "select "
        ' PKSEQ is the only column the WHERE of each UPDATE uses. NENDO, TCD, HCD, DIV and CHKKEY
        ' are read so the UPDATE can write them back unchanged.
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.J100101 as tb1_J100101"
        sql &= ",tb1.J100102 as tb1_J100102"
        sql &= ",tb1.J100103 as tb1_J100103"
        sql &= ",tb1.J100104 as tb1_J100104"
        sql &= ",tb1.J100105 as tb1_J100105"
        sql &= ",tb1.J100106 as tb1_J100106"
        sql &= ",tb1.J100107 as tb1_J100107"
        sql &= ",tb1.J100108 as tb1_J100108"
        sql &= ",tb1.J100109 as tb1_J100109"
        sql &= ",tb1.J100201 as tb1_J100201"
        sql &= ",tb1.J100202 as tb1_J100202"
        sql &= ",tb1.J100203 as tb1_J100203"
        sql &= ",tb1.J100204 as tb1_J100204"
        sql &= ",tb1.J100205 as tb1_J100205"
        sql &= ",tb1.J100206 as tb1_J100206"
        sql &= ",tb1.J100207 as tb1_J100207"
        sql &= ",tb1.J100208 as tb1_J100208"
        sql &= ",tb1.J100209 as tb1_J100209"
        sql &= ",tb1.J100301 as tb1_J100301"
        sql &= ",tb1.J100302 as tb1_J100302"
        sql &= ",tb1.J100303 as tb1_J100303"
        sql &= ",tb1.J100304 as tb1_J100304"
        sql &= ",tb1.J100305 as tb1_J100305"
        sql &= ",tb1.J100306 as tb1_J100306"
        sql &= ",tb1.J100307 as tb1_J100307"
        sql &= ",tb1.J100308 as tb1_J100308"
        sql &= ",tb1.J100309 as tb1_J100309"
        sql &= ",tb1.J100401 as tb1_J100401"
        sql &= ",tb1.J100402 as tb1_J100402"
        sql &= ",tb1.J100403 as tb1_J100403"
        sql &= ",tb1.J100404 as tb1_J100404"
        sql &= ",tb1.J100405 as tb1_J100405"
        sql &= ",tb1.J100406 as tb1_J100406"
        sql &= ",tb1.J100407 as tb1_J100407"
        sql &= ",tb1.J100408 as tb1_J100408"
        sql &= ",tb1.J100409 as tb1_J100409"
        sql &= ",tb1.J104001 as tb1_J104001"
        sql &= ",tb1.J104002 as tb1_J104002"
        sql &= ",tb1.J104003 as tb1_J104003"
        sql &= ",tb1.J104004 as tb1_J104004"
        sql &= ",tb1.J104005 as tb1_J104005"
        sql &= ",tb1.J104006 as tb1_J104006"
        sql &= ",tb1.J104007 as tb1_J104007"
        sql &= ",tb1.J104008 as tb1_J104008"
        sql &= ",tb1.J104009 as tb1_J104009"
        sql &= ",tb1.J104101 as tb1_J104101"
        sql &= ",tb1.J104102 as tb1_J104102"
        sql &= ",tb1.J104103 as tb1_J104103"
        sql &= ",tb1.J104104 as tb1_J104104"
        sql &= ",tb1.J104105 as tb1_J104105"
        sql &= ",tb1.J104106 as tb1_J104106"
        sql &= ",tb1.J104107 as tb1_J104107"
        sql &= ",tb1.J104108 as tb1_J104108"
        sql &= ",tb1.J104109 as tb1_J104109"
        sql &= ",tb1.J104401 as tb1_J104401"
        sql &= ",tb1.J104402 as tb1_J104402"
        sql &= ",tb1.J104403 as tb1_J104403"
        sql &= ",tb1.J104404 as tb1_J104404"
        sql &= ",tb1.J104405 as tb1_J104405"
        sql &= ",tb1.J104406 as tb1_J104406"
        sql &= ",tb1.J104407 as tb1_J104407"
        sql &= ",tb1.J104408 as tb1_J104408"
        sql &= ",tb1.J104409 as tb1_J104409"
        sql &= ",tb1.J104501 as tb1_J104501"
        sql &= ",tb1.J104502 as tb1_J104502"
        sql &= ",tb1.J104503 as tb1_J104503"
        sql &= ",tb1.J104504 as tb1_J104504"
        sql &= ",tb1.J104505 as tb1_J104505"
        sql &= ",tb1.J104506 as tb1_J104506"
        sql &= ",tb1.J104507 as tb1_J104507"
        sql &= ",tb1.J104508 as tb1_J104508"
        sql &= ",tb1.J104509 as tb1_J104509"
        sql &= ",tb1.J134101 as tb1_J134101"
        sql &= ",tb1.J134102 as tb1_J134102"
        sql &= ",tb1.J134103 as tb1_J134103"
        sql &= ",tb1.J134104 as tb1_J134104"
        sql &= ",tb1.J134105 as tb1_J134105"
        sql &= ",tb1.J134106 as tb1_J134106"
        sql &= ",tb1.J134107 as tb1_J134107"
        sql &= ",tb1.J134108 as tb1_J134108"
        sql &= ",tb1.J134109 as tb1_J134109"
        sql &= ",tb1.J134501 as tb1_J134501"
        sql &= ",tb1.J134502 as tb1_J134502"
        sql &= ",tb1.J134503 as tb1_J134503"
        sql &= ",tb1.J134504 as tb1_J134504"
        sql &= ",tb1.J134505 as tb1_J134505"
        sql &= ",tb1.J134506 as tb1_J134506"
        sql &= ",tb1.J134507 as tb1_J134507"
        sql &= ",tb1.J134508 as tb1_J134508"
        sql &= ",tb1.J134509 as tb1_J134509"
        sql &= ",tb1.J164101 as tb1_J164101"
        sql &= ",tb1.J164102 as tb1_J164102"
        sql &= ",tb1.J164103 as tb1_J164103"
        sql &= ",tb1.J164104 as tb1_J164104"
        sql &= ",tb1.J164105 as tb1_J164105"
        sql &= ",tb1.J164106 as tb1_J164106"
        sql &= ",tb1.J164107 as tb1_J164107"
        sql &= ",tb1.J164108 as tb1_J164108"
        sql &= ",tb1.J164109 as tb1_J164109"
        sql &= ",tb1.J164501 as tb1_J164501"
        sql &= ",tb1.J164502 as tb1_J164502"
        sql &= ",tb1.J164503 as tb1_J164503"
        sql &= ",tb1.J164504 as tb1_J164504"
        sql &= ",tb1.J164505 as tb1_J164505"
        sql &= ",tb1.J164506 as tb1_J164506"
        sql &= ",tb1.J164507 as tb1_J164507"
        sql &= ",tb1.J164508 as tb1_J164508"
        sql &= ",tb1.J164509 as tb1_J164509"
        ' Every column reads from this one table, which is also the table the loop updates.
        sql &= " from JISY07011 as tb1"
        ' FiscalYear is compared as a quoted string literal, while the prefecture and insurer
        ' numbers below go in as bare numbers.
        sql &= "  where tb1.NENDO =  '" & FiscalYear & "' "
        ' The clause after this one chooses insurers by gikbn1. With 0, only rows whose HCD equals
        ' InsurerNumber match. With 1, it matches rows whose TCD/HCD pair has SEL = 1 in 保険者マスタ,
        ' possibly several insurers. Any other value satisfies neither branch, so nothing is
        ' selected and the method still returns True.
        sql &= " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " "
        '全ての保険者を抽出対象にすると同じ団体内に複数の保険者があった場合重複する恐れあり
        sql &= " and  (" & "(tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0" & ")" & " or (" & " " & "(select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)" & "  = 1" & "  and   " & gikbn1.ToString & "= 1))"
        ' DIV is compared with the numeric literal 06, so only division-06 rows are ever cleared
        ' by this method.
        sql &= "  and " & " tb1.DIV = 06" & " "

        Try
            ' The reader this returns must stay readable while ExecuteSql runs each UPDATE inside
            ' the loop below.
            dr = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped and the method still reports success.
            If dr.HasRows = True Then
                ' Each matched row gets its own UPDATE, so N matching rows mean N separate
                ' statements with no shared transaction in this method.
                While dr.Read()
                    ' The statement is rebuilt in full for each row from that row's own values.
                    updsql = "UPDATE JISY07011 SET "

                    ' Single quotes in the read value are doubled so it stays one SQL string
                    ' literal; for example, a value A'B is written as 'A''B'.
                    updsql += " NENDO =  " & "'" & Replace(dr!tb1_NENDO.ToString(), "'", "''") & "'"
                    ' TCD, HCD and DIV are joined in unquoted as read, so their text must already
                    ' be valid numeric SQL.
                    updsql += ",TCD =  " & dr!tb1_TCD
                    updsql += ",HCD =  " & dr!tb1_HCD
                    updsql += ",DIV =  " & dr!tb1_DIV
                    ' CHKKEY is written back with the same quote doubling as NENDO.
                    updsql += ",CHKKEY =  " & "'" & Replace(dr!tb1_CHKKEY.ToString(), "'", "''") & "'"
                    ' Every column from J100101 through J104009 is set to an empty string literal
                    ' rather than NULL.
                    updsql += ",J100101 =  " & "''"
                    updsql += ",J100102 =  " & "''"
                    updsql += ",J100103 =  " & "''"
                    updsql += ",J100104 =  " & "''"
                    updsql += ",J100105 =  " & "''"
                    updsql += ",J100106 =  " & "''"
                    updsql += ",J100107 =  " & "''"
                    updsql += ",J100108 =  " & "''"
                    updsql += ",J100109 =  " & "''"
                    updsql += ",J100201 =  " & "''"
                    updsql += ",J100202 =  " & "''"
                    updsql += ",J100203 =  " & "''"
                    updsql += ",J100204 =  " & "''"
                    updsql += ",J100205 =  " & "''"
                    updsql += ",J100206 =  " & "''"
                    updsql += ",J100207 =  " & "''"
                    updsql += ",J100208 =  " & "''"
                    updsql += ",J100209 =  " & "''"
                    updsql += ",J100301 =  " & "''"
                    updsql += ",J100302 =  " & "''"
                    updsql += ",J100303 =  " & "''"
                    updsql += ",J100304 =  " & "''"
                    updsql += ",J100305 =  " & "''"
                    updsql += ",J100306 =  " & "''"
                    updsql += ",J100307 =  " & "''"
                    updsql += ",J100308 =  " & "''"
                    updsql += ",J100309 =  " & "''"
                    updsql += ",J100401 =  " & "''"
                    updsql += ",J100402 =  " & "''"
                    updsql += ",J100403 =  " & "''"
                    updsql += ",J100404 =  " & "''"
                    updsql += ",J100405 =  " & "''"
                    updsql += ",J100406 =  " & "''"
                    updsql += ",J100407 =  " & "''"
                    updsql += ",J100408 =  " & "''"
                    updsql += ",J100409 =  " & "''"
                    updsql += ",J104001 =  " & "''"
                    updsql += ",J104002 =  " & "''"
                    updsql += ",J104003 =  " & "''"
                    updsql += ",J104004 =  " & "''"
                    updsql += ",J104005 =  " & "''"
                    updsql += ",J104006 =  " & "''"
                    updsql += ",J104007 =  " & "''"
                    updsql += ",J104008 =  " & "''"
                    updsql += ",J104009 =  " & "''"
                    ' From here to the end of the list, every column is set to the number 0
                    ' instead of an empty string.
                    updsql += ",J104101 =  " & 0
                    updsql += ",J104102 =  " & 0
                    updsql += ",J104103 =  " & 0
                    updsql += ",J104104 =  " & 0
                    updsql += ",J104105 =  " & 0
                    updsql += ",J104106 =  " & 0
                    updsql += ",J104107 =  " & 0
                    updsql += ",J104108 =  " & 0
                    updsql += ",J104109 =  " & 0
                    updsql += ",J104401 =  " & 0
                    updsql += ",J104402 =  " & 0
                    updsql += ",J104403 =  " & 0
                    updsql += ",J104404 =  " & 0
                    updsql += ",J104405 =  " & 0
                    updsql += ",J104406 =  " & 0
                    updsql += ",J104407 =  " & 0
                    updsql += ",J104408 =  " & 0
                    updsql += ",J104409 =  " & 0
                    updsql += ",J104501 =  " & 0
                    updsql += ",J104502 =  " & 0
                    updsql += ",J104503 =  " & 0
                    updsql += ",J104504 =  " & 0
                    updsql += ",J104505 =  " & 0
                    updsql += ",J104506 =  " & 0
                    updsql += ",J104507 =  " & 0
                    updsql += ",J104508 =  " & 0
                    updsql += ",J104509 =  " & 0
                    updsql += ",J134101 =  " & 0
                    updsql += ",J134102 =  " & 0
                    updsql += ",J134103 =  " & 0
                    updsql += ",J134104 =  " & 0
                    updsql += ",J134105 =  " & 0
                    updsql += ",J134106 =  " & 0
                    updsql += ",J134107 =  " & 0
                    updsql += ",J134108 =  " & 0
                    updsql += ",J134109 =  " & 0
                    updsql += ",J134501 =  " & 0
                    updsql += ",J134502 =  " & 0
                    updsql += ",J134503 =  " & 0
                    updsql += ",J134504 =  " & 0
                    updsql += ",J134505 =  " & 0
                    updsql += ",J134506 =  " & 0
                    updsql += ",J134507 =  " & 0
                    updsql += ",J134508 =  " & 0
                    updsql += ",J134509 =  " & 0
                    updsql += ",J164101 =  " & 0
                    updsql += ",J164102 =  " & 0
                    updsql += ",J164103 =  " & 0
                    updsql += ",J164104 =  " & 0
                    updsql += ",J164105 =  " & 0
                    updsql += ",J164106 =  " & 0
                    updsql += ",J164107 =  " & 0
                    updsql += ",J164108 =  " & 0
                    updsql += ",J164109 =  " & 0
                    updsql += ",J164501 =  " & 0
                    updsql += ",J164502 =  " & 0
                    updsql += ",J164503 =  " & 0
                    updsql += ",J164504 =  " & 0
                    updsql += ",J164505 =  " & 0
                    updsql += ",J164506 =  " & 0
                    updsql += ",J164507 =  " & 0
                    updsql += ",J164508 =  " & 0
                    updsql += ",J164509 =  " & 0

                    ' The trailing semicolon ends the single statement, and PKSEQ keeps each
                    ' UPDATE limited to the row just read.
                    updsql += " where PKSEQ = " & dr!tb1_PKSEQ & ";"
                    ' Runs at once, before the next row is read, so a failure partway leaves
                    ' earlier rows already cleared.
                    _database.ExecuteSql(updsql)
                End While
            End If
            ' Reached only after every matching row has been updated, or at once when none
            ' matched.
            J060112更12 = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException, so the failing step can still be traced.
            Throw New Exception("J060112更12 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, closing the reader that was opened for the SELECT.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

#End Region
End Class

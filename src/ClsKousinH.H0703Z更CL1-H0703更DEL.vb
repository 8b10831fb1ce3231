' Rewrites converted-data rows in HENY08031A, numbers the work rows in HENY08WK and empties
' HENY08WK2. These are three separate Boolean routines on the partial class. Each builds its SQL
' by string concatenation and runs it through the shared _database object: ExecuteSql2 returns an
' OdbcDataReader for a SELECT, and ExecuteSql runs each UPDATE or DELETE. H0703Z更CL1 and H0703更ST
' both read a set of rows and then issue one UPDATE per row read, keyed by a column taken from
' that row. Any failure is rethrown with the routine's name in front of the message. Option Strict
' Off lets reader values be compared with and assigned to Integer variables through late binding.
Option Strict Off
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO
Imports System.Environment

Partial Public Class ClsKousinH
    '''''''''''''''''''''''''''''''''''
    '　変換データを更新               '
    '　戻り値：Ｔｒｕｅ（成功）        　'
    '''''''''''''''''''''''''''''''''''
    Public Function H0703Z更CL1(gikbn1 As Integer) As Boolean

        ' Declared before the Try so that the Finally block can dispose the reader only when
        ' ExecuteSql2 actually returned one.
        Dim dbread As OdbcDataReader = Nothing
        ' The function name acts as the return value and stays False until every row is updated.
        ' Because the Catch rethrows, a failure reaches the caller as an exception rather than as
        ' a False result.
        H0703Z更CL1 = False
        Dim psSQL As String = "select "
        ' PKSEQ is read so that each UPDATE can target exactly the row it came from.
        psSQL = psSQL + " tb1.PKSEQ as tb1_PKSEQ"
        psSQL = psSQL + ",tb1.NENDO as tb1_NENDO"
        psSQL = psSQL + ",tb1.TUKI as tb1_TUKI"
        psSQL = psSQL + ",tb1.TCD as tb1_TCD"
        psSQL = psSQL + ",tb1.HCD as tb1_HCD"
        psSQL = psSQL + ",tb1.DIV as tb1_DIV"

        ' Columns come in groups of nine. The H2001 to H2004 and H2040 groups are later set to
        ' empty strings, and H2041, H2043, H2046 and H2047 are set to zero. H2044, H2048 and H2049
        ' are written back with the values read here.
        psSQL = psSQL + ",tb1.H200101 as tb1_H200101"
        psSQL = psSQL + ",tb1.H200102 as tb1_H200102"
        psSQL = psSQL + ",tb1.H200103 as tb1_H200103"
        psSQL = psSQL + ",tb1.H200104 as tb1_H200104"
        psSQL = psSQL + ",tb1.H200105 as tb1_H200105"
        psSQL = psSQL + ",tb1.H200106 as tb1_H200106"
        psSQL = psSQL + ",tb1.H200107 as tb1_H200107"
        psSQL = psSQL + ",tb1.H200108 as tb1_H200108"
        psSQL = psSQL + ",tb1.H200109 as tb1_H200109"
        psSQL = psSQL + ",tb1.H200201 as tb1_H200201"
        psSQL = psSQL + ",tb1.H200202 as tb1_H200202"
        psSQL = psSQL + ",tb1.H200203 as tb1_H200203"
        psSQL = psSQL + ",tb1.H200204 as tb1_H200204"
        psSQL = psSQL + ",tb1.H200205 as tb1_H200205"
        psSQL = psSQL + ",tb1.H200206 as tb1_H200206"
        psSQL = psSQL + ",tb1.H200207 as tb1_H200207"
        psSQL = psSQL + ",tb1.H200208 as tb1_H200208"
        psSQL = psSQL + ",tb1.H200209 as tb1_H200209"
        psSQL = psSQL + ",tb1.H200301 as tb1_H200301"
        psSQL = psSQL + ",tb1.H200302 as tb1_H200302"
        psSQL = psSQL + ",tb1.H200303 as tb1_H200303"
        psSQL = psSQL + ",tb1.H200304 as tb1_H200304"
        psSQL = psSQL + ",tb1.H200305 as tb1_H200305"
        psSQL = psSQL + ",tb1.H200306 as tb1_H200306"
        psSQL = psSQL + ",tb1.H200307 as tb1_H200307"
        psSQL = psSQL + ",tb1.H200308 as tb1_H200308"
        psSQL = psSQL + ",tb1.H200309 as tb1_H200309"
        psSQL = psSQL + ",tb1.H200401 as tb1_H200401"
        psSQL = psSQL + ",tb1.H200402 as tb1_H200402"
        psSQL = psSQL + ",tb1.H200403 as tb1_H200403"
        psSQL = psSQL + ",tb1.H200404 as tb1_H200404"
        psSQL = psSQL + ",tb1.H200405 as tb1_H200405"
        psSQL = psSQL + ",tb1.H200406 as tb1_H200406"
        psSQL = psSQL + ",tb1.H200407 as tb1_H200407"
        psSQL = psSQL + ",tb1.H200408 as tb1_H200408"
        psSQL = psSQL + ",tb1.H200409 as tb1_H200409"
        psSQL = psSQL + ",tb1.H204001 as tb1_H204001"
        psSQL = psSQL + ",tb1.H204002 as tb1_H204002"
        psSQL = psSQL + ",tb1.H204003 as tb1_H204003"
        psSQL = psSQL + ",tb1.H204004 as tb1_H204004"
        psSQL = psSQL + ",tb1.H204005 as tb1_H204005"
        psSQL = psSQL + ",tb1.H204006 as tb1_H204006"
        psSQL = psSQL + ",tb1.H204007 as tb1_H204007"
        psSQL = psSQL + ",tb1.H204008 as tb1_H204008"
        psSQL = psSQL + ",tb1.H204009 as tb1_H204009"
        psSQL = psSQL + ",tb1.H204101 as tb1_H204101"
        psSQL = psSQL + ",tb1.H204102 as tb1_H204102"
        psSQL = psSQL + ",tb1.H204103 as tb1_H204103"
        psSQL = psSQL + ",tb1.H204104 as tb1_H204104"
        psSQL = psSQL + ",tb1.H204105 as tb1_H204105"
        psSQL = psSQL + ",tb1.H204106 as tb1_H204106"
        psSQL = psSQL + ",tb1.H204107 as tb1_H204107"
        psSQL = psSQL + ",tb1.H204108 as tb1_H204108"
        psSQL = psSQL + ",tb1.H204109 as tb1_H204109"
        psSQL = psSQL + ",tb1.H204301 as tb1_H204301"
        psSQL = psSQL + ",tb1.H204302 as tb1_H204302"
        psSQL = psSQL + ",tb1.H204303 as tb1_H204303"
        psSQL = psSQL + ",tb1.H204304 as tb1_H204304"
        psSQL = psSQL + ",tb1.H204305 as tb1_H204305"
        psSQL = psSQL + ",tb1.H204306 as tb1_H204306"
        psSQL = psSQL + ",tb1.H204307 as tb1_H204307"
        psSQL = psSQL + ",tb1.H204308 as tb1_H204308"
        psSQL = psSQL + ",tb1.H204309 as tb1_H204309"
        psSQL = psSQL + ",tb1.H204401 as tb1_H204401"
        psSQL = psSQL + ",tb1.H204402 as tb1_H204402"
        psSQL = psSQL + ",tb1.H204403 as tb1_H204403"
        psSQL = psSQL + ",tb1.H204404 as tb1_H204404"
        psSQL = psSQL + ",tb1.H204405 as tb1_H204405"
        psSQL = psSQL + ",tb1.H204406 as tb1_H204406"
        psSQL = psSQL + ",tb1.H204407 as tb1_H204407"
        psSQL = psSQL + ",tb1.H204408 as tb1_H204408"
        psSQL = psSQL + ",tb1.H204409 as tb1_H204409"
        psSQL = psSQL + ",tb1.H204601 as tb1_H204601"
        psSQL = psSQL + ",tb1.H204602 as tb1_H204602"
        psSQL = psSQL + ",tb1.H204603 as tb1_H204603"
        psSQL = psSQL + ",tb1.H204604 as tb1_H204604"
        psSQL = psSQL + ",tb1.H204605 as tb1_H204605"
        psSQL = psSQL + ",tb1.H204606 as tb1_H204606"
        psSQL = psSQL + ",tb1.H204607 as tb1_H204607"
        psSQL = psSQL + ",tb1.H204608 as tb1_H204608"
        psSQL = psSQL + ",tb1.H204609 as tb1_H204609"
        psSQL = psSQL + ",tb1.H204701 as tb1_H204701"
        psSQL = psSQL + ",tb1.H204702 as tb1_H204702"
        psSQL = psSQL + ",tb1.H204703 as tb1_H204703"
        psSQL = psSQL + ",tb1.H204704 as tb1_H204704"
        psSQL = psSQL + ",tb1.H204705 as tb1_H204705"
        psSQL = psSQL + ",tb1.H204706 as tb1_H204706"
        psSQL = psSQL + ",tb1.H204707 as tb1_H204707"
        psSQL = psSQL + ",tb1.H204708 as tb1_H204708"
        psSQL = psSQL + ",tb1.H204709 as tb1_H204709"
        psSQL = psSQL + ",tb1.H204801 as tb1_H204801"
        psSQL = psSQL + ",tb1.H204802 as tb1_H204802"
        psSQL = psSQL + ",tb1.H204803 as tb1_H204803"
        psSQL = psSQL + ",tb1.H204804 as tb1_H204804"
        psSQL = psSQL + ",tb1.H204805 as tb1_H204805"
        psSQL = psSQL + ",tb1.H204806 as tb1_H204806"
        psSQL = psSQL + ",tb1.H204807 as tb1_H204807"
        psSQL = psSQL + ",tb1.H204808 as tb1_H204808"
        psSQL = psSQL + ",tb1.H204809 as tb1_H204809"
        psSQL = psSQL + ",tb1.H204901 as tb1_H204901"
        psSQL = psSQL + ",tb1.H204902 as tb1_H204902"
        psSQL = psSQL + ",tb1.H204903 as tb1_H204903"
        psSQL = psSQL + ",tb1.H204904 as tb1_H204904"
        psSQL = psSQL + ",tb1.H204905 as tb1_H204905"
        psSQL = psSQL + ",tb1.H204906 as tb1_H204906"
        psSQL = psSQL + ",tb1.H204907 as tb1_H204907"
        psSQL = psSQL + ",tb1.H204908 as tb1_H204908"
        psSQL = psSQL + ",tb1.H204909 as tb1_H204909"

        ' The table read here is the same table the loop updates, so each row is rewritten in
        ' place.
        psSQL = psSQL + " from HENY08031A as tb1"
        ' When gikbn1 is 0, only rows whose HCD equals InsurerNumber match. When it is 1, rows
        ' match whose insurer has SEL = 1 in 保険者マスタ for the same TCD and HCD. Any other gikbn1
        ' value matches neither branch, so no rows are read and the method still returns True.
        ' FiscalYear is quoted as text, while PrefectureNumber and InsurerNumber are inserted as
        ' bare numbers.
        psSQL = psSQL + "  where tb1.NENDO =  '" & FiscalYear & "'" & "  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  " & _
            "((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or " & _
            "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) "

        Try
            ' The reader stays open while each row's UPDATE is sent through ExecuteSql inside the
            ' loop.
            dbread = _database.ExecuteSql2(psSQL)

            ' With no matching rows the loop is skipped and the method goes straight to returning
            ' True.
            If dbread.HasRows Then '読込〜


                Dim psSQL2 As String
                While dbread.Read() = True

                    '保険者別明細集計表　の更新処理
                    psSQL2 = "UPDATE HENY08031A SET "

                    ' NENDO, TCD, HCD and DIV are set to the values just read, so the row's
                    ' identifying columns keep their current contents. NENDO is quoted as text and
                    ' the other three are concatenated unquoted.
                    psSQL2 += " NENDO =  '" & dbread("tb1_NENDO") & "'"
                    psSQL2 += ",TCD =  " & dbread("tb1_TCD")
                    psSQL2 += ",HCD =  " & dbread("tb1_HCD")
                    psSQL2 += ",DIV =  " & dbread("tb1_DIV")

                    '被保険者情報

                    psSQL2 += ",H200101 =  " & "'" & "'"
                    ' From H200101 above down to H204009, each column is set to the empty string
                    ' literal.
                    psSQL2 += ",H200102 =  " & "'" & "'"
                    psSQL2 += ",H200103 =  " & "'" & "'"
                    psSQL2 += ",H200104 =  " & "'" & "'"
                    psSQL2 += ",H200105 =  " & "'" & "'"
                    psSQL2 += ",H200106 =  " & "'" & "'"
                    psSQL2 += ",H200107 =  " & "'" & "'"
                    psSQL2 += ",H200108 =  " & "'" & "'"
                    psSQL2 += ",H200109 =  " & "'" & "'"
                    psSQL2 += ",H200201 =  " & "'" & "'"
                    psSQL2 += ",H200202 =  " & "'" & "'"
                    psSQL2 += ",H200203 =  " & "'" & "'"
                    psSQL2 += ",H200204 =  " & "'" & "'"
                    psSQL2 += ",H200205 =  " & "'" & "'"
                    psSQL2 += ",H200206 =  " & "'" & "'"
                    psSQL2 += ",H200207 =  " & "'" & "'"
                    psSQL2 += ",H200208 =  " & "'" & "'"
                    psSQL2 += ",H200209 =  " & "'" & "'"
                    psSQL2 += ",H200301 =  " & "'" & "'"
                    psSQL2 += ",H200302 =  " & "'" & "'"
                    psSQL2 += ",H200303 =  " & "'" & "'"
                    psSQL2 += ",H200304 =  " & "'" & "'"
                    psSQL2 += ",H200305 =  " & "'" & "'"
                    psSQL2 += ",H200306 =  " & "'" & "'"
                    psSQL2 += ",H200307 =  " & "'" & "'"
                    psSQL2 += ",H200308 =  " & "'" & "'"
                    psSQL2 += ",H200309 =  " & "'" & "'"
                    psSQL2 += ",H200401 =  " & "'" & "'"
                    psSQL2 += ",H200402 =  " & "'" & "'"
                    psSQL2 += ",H200403 =  " & "'" & "'"
                    psSQL2 += ",H200404 =  " & "'" & "'"
                    psSQL2 += ",H200405 =  " & "'" & "'"
                    psSQL2 += ",H200406 =  " & "'" & "'"
                    psSQL2 += ",H200407 =  " & "'" & "'"
                    psSQL2 += ",H200408 =  " & "'" & "'"
                    psSQL2 += ",H200409 =  " & "'" & "'"
                    psSQL2 += ",H204001 =  " & "'" & "'"
                    psSQL2 += ",H204002 =  " & "'" & "'"
                    psSQL2 += ",H204003 =  " & "'" & "'"
                    psSQL2 += ",H204004 =  " & "'" & "'"
                    psSQL2 += ",H204005 =  " & "'" & "'"
                    psSQL2 += ",H204006 =  " & "'" & "'"
                    psSQL2 += ",H204007 =  " & "'" & "'"
                    psSQL2 += ",H204008 =  " & "'" & "'"
                    psSQL2 += ",H204009 =  " & "'" & "'"
                    ' The H2041 and H2043 groups are zeroed, while the other numeric groups are
                    ' handled below.
                    psSQL2 += ",H204101 =  " & 0
                    psSQL2 += ",H204102 =  " & 0
                    psSQL2 += ",H204103 =  " & 0
                    psSQL2 += ",H204104 =  " & 0
                    psSQL2 += ",H204105 =  " & 0
                    psSQL2 += ",H204106 =  " & 0
                    psSQL2 += ",H204107 =  " & 0
                    psSQL2 += ",H204108 =  " & 0
                    psSQL2 += ",H204109 =  " & 0
                    psSQL2 += ",H204301 =  " & 0
                    psSQL2 += ",H204302 =  " & 0
                    psSQL2 += ",H204303 =  " & 0
                    psSQL2 += ",H204304 =  " & 0
                    psSQL2 += ",H204305 =  " & 0
                    psSQL2 += ",H204306 =  " & 0
                    psSQL2 += ",H204307 =  " & 0
                    psSQL2 += ",H204308 =  " & 0
                    psSQL2 += ",H204309 =  " & 0
                    ' The H2044 group is written back with its own values. They are concatenated
                    ' without quotes, so the column contents must be valid numeric literals for
                    ' the statement to parse.
                    psSQL2 += ",H204401 =  " & dbread("tb1_H204401")
                    psSQL2 += ",H204402 =  " & dbread("tb1_H204402")
                    psSQL2 += ",H204403 =  " & dbread("tb1_H204403")
                    psSQL2 += ",H204404 =  " & dbread("tb1_H204404")
                    psSQL2 += ",H204405 =  " & dbread("tb1_H204405")
                    psSQL2 += ",H204406 =  " & dbread("tb1_H204406")
                    psSQL2 += ",H204407 =  " & dbread("tb1_H204407")
                    psSQL2 += ",H204408 =  " & dbread("tb1_H204408")
                    psSQL2 += ",H204409 =  " & dbread("tb1_H204409")
                    ' The H2046 and H2047 groups are zeroed.
                    psSQL2 += ",H204601 =  " & 0
                    psSQL2 += ",H204602 =  " & 0
                    psSQL2 += ",H204603 =  " & 0
                    psSQL2 += ",H204604 =  " & 0
                    psSQL2 += ",H204605 =  " & 0
                    psSQL2 += ",H204606 =  " & 0
                    psSQL2 += ",H204607 =  " & 0
                    psSQL2 += ",H204608 =  " & 0
                    psSQL2 += ",H204609 =  " & 0
                    psSQL2 += ",H204701 =  " & 0
                    psSQL2 += ",H204702 =  " & 0
                    psSQL2 += ",H204703 =  " & 0
                    psSQL2 += ",H204704 =  " & 0
                    psSQL2 += ",H204705 =  " & 0
                    psSQL2 += ",H204706 =  " & 0
                    psSQL2 += ",H204707 =  " & 0
                    psSQL2 += ",H204708 =  " & 0
                    psSQL2 += ",H204709 =  " & 0
                    ' The H2048 and H2049 groups are written back unchanged, just like H2044.
                    psSQL2 += ",H204801 =  " & dbread("tb1_H204801")
                    psSQL2 += ",H204802 =  " & dbread("tb1_H204802")
                    psSQL2 += ",H204803 =  " & dbread("tb1_H204803")
                    psSQL2 += ",H204804 =  " & dbread("tb1_H204804")
                    psSQL2 += ",H204805 =  " & dbread("tb1_H204805")
                    psSQL2 += ",H204806 =  " & dbread("tb1_H204806")
                    psSQL2 += ",H204807 =  " & dbread("tb1_H204807")
                    psSQL2 += ",H204808 =  " & dbread("tb1_H204808")
                    psSQL2 += ",H204809 =  " & dbread("tb1_H204809")
                    psSQL2 += ",H204901 =  " & dbread("tb1_H204901")
                    psSQL2 += ",H204902 =  " & dbread("tb1_H204902")
                    psSQL2 += ",H204903 =  " & dbread("tb1_H204903")
                    psSQL2 += ",H204904 =  " & dbread("tb1_H204904")
                    psSQL2 += ",H204905 =  " & dbread("tb1_H204905")
                    psSQL2 += ",H204906 =  " & dbread("tb1_H204906")
                    psSQL2 += ",H204907 =  " & dbread("tb1_H204907")
                    psSQL2 += ",H204908 =  " & dbread("tb1_H204908")
                    psSQL2 += ",H204909 =  " & dbread("tb1_H204909")
                    ' PKSEQ comes from the same row, so each statement touches only the row just
                    ' read.
                    psSQL2 += " where PKSEQ = " & dbread("tb1_PKSEQ") & ";"

                    ' One statement runs per row, and this method opens no transaction of its own.
                    ' If a later row fails, the rows already updated stay as ExecuteSql left them.
                    _database.ExecuteSql(psSQL2) 'update

                End While
            End If

            ' This line is reached only after the reader is exhausted, meaning every matching row
            ' has been updated.
            H0703Z更CL1 = True

        Catch ex As Exception
            ' The message is prefixed with the routine name and the original exception is kept as
            ' the inner exception.
            Throw New Exception("H0703Z更CL1 " & ex.Message, ex)
        Finally
            ' This runs on both success and failure, so the reader is released even when an UPDATE
            ' throws.
            If dbread IsNot Nothing Then dbread.Dispose()
        End Try

        Exit Function
    End Function

    ''''''''''''''''''''''''''''''''''
    '　データＳＴ作成               '
    '　戻り値：Ｔｒｕｅ（成功）     '
    ''''''''''''''''''''''''''''''''''
    Public Function H0703更ST() As Boolean

        ' The reader is set to Nothing first so the Finally block can tell whether ExecuteSql2
        ' ever returned one.
        Dim dbread As OdbcDataReader = Nothing
        Dim psSQL As String
        Dim psSQL2 As String
        H0703更ST = False

        ' iHCD holds the last HCD seen and idiv the running counter within that HCD. Both start at
        ' 0, so the first row always gets DIV 1. If its HCD differs from 0 it takes the reset
        ' branch; if it equals 0 it takes the increment branch, and 0 + 1 is still 1.
        Dim iHCD As Integer = 0
        Dim idiv As Integer = 0


        '変更値足し込み
        psSQL = "select "
        psSQL = psSQL + " tb1.NENDO as tb1_NENDO"
        psSQL = psSQL + ",tb1.TCD as tb1_TCD"
        psSQL = psSQL + ",tb1.HCD as tb1_HCD"
        psSQL = psSQL + ",tb1.DIV as tb1_DIV"
        psSQL = psSQL + ",tb1.GYO as tb1_GYO"
        ' CHKKEY is the key the UPDATE uses to find the row again.
        psSQL = psSQL + ",tb1.CHKKEY as tb1_CHKKEY"

        psSQL = psSQL + " from HENY08WK as tb1"
        ' This ordering decides which DIV each row receives: HCD first, then H0042 descending,
        ' then H0001, H0047 and GYO. Changing it renumbers the rows, and the grouping in the loop
        ' relies on equal HCDs being adjacent.
        psSQL = psSQL + " order by tb1.HCD,tb1.H0042 desc,tb1.H0001,tb1.H0047,tb1.GYO;"


        Try
            dbread = _database.ExecuteSql2(psSQL)

            If dbread.HasRows Then '読込〜

                While dbread.Read() = True

                    ' The comparison is late-bound because Option Strict is Off. For example, rows
                    ' read with HCD 5, 5, 7, 7, 7 get DIV 1, 2, 1, 2, 3.
                    If iHCD <> dbread("tb1_HCD") Then
                        iHCD = dbread("tb1_HCD")
                        idiv = 1
                    Else
                        idiv = idiv + 1
                    End If

                    'データ更新
                    psSQL2 = "UPDATE HENY08WK SET "
                    ' Only DIV is changed, and the value is the counter computed above.
                    psSQL2 += " DIV =  " & idiv
                    ' Single quotes in CHKKEY are doubled so that the key stays one SQL string
                    ' literal. If several rows share a CHKKEY, each of their updates hits all of
                    ' them, and the last number assigned remains.
                    psSQL2 += " where CHKKEY ='" & dbread("tb1_CHKKEY").ToString.Replace("'", "''") & "';"

                    ' The update is issued while the reader over HENY08WK is still open on that
                    ' same table.
                    _database.ExecuteSql(psSQL2) 'update

                End While
            End If

            ' Set only after every work row has been given its DIV.
            H0703更ST = True

        Catch ex As Exception
            ' Wraps the error with the routine name and keeps the original as the inner exception.
            Throw New Exception("H0703更ST " & ex.Message, ex)
        Finally
            ' Runs whether or not an UPDATE failed, so the reader is always released once it was
            ' created.
            If dbread IsNot Nothing Then dbread.Dispose()
        End Try

        Exit Function

    End Function

    ''''''''''''''''''''''''''''''''''
    '　明細データＤＥＬ作成〜       '
    '　戻り値：Ｔｒｕｅ（成功）     '
    ''''''''''''''''''''''''''''''''''
    Public Function H0703更DEL() As Boolean
        ' This routine stays False until the delete has run, and a failure throws instead of
        ' returning.
        H0703更DEL = False
        Dim psSQL As String

        'データクリア
        psSQL = "  Delete From HENY08WK2 as tb1 "
        ' The statement has no WHERE clause, so every row of HENY08WK2 is removed each time the
        ' routine runs.
        Try
            _database.ExecuteSql(psSQL) 'delete

            ' Only a completed delete returns True.
            H0703更DEL = True

        Catch ex As Exception
            ' No reader is opened here, so there is nothing to dispose and no Finally block is
            ' needed.
            Throw New Exception("H0703更DEL " & ex.Message, ex)
        End Try

    End Function

End Class

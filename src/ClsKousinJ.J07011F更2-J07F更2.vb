Imports System.Data.Odbc
Partial Public Class ClsKousinJ

    '　　 ' 機能      : J07011F更新処理２（JISY08F121 明細 DIV 01～60 を 15 行ずつ 4 区分に集計し JISY08F122 へ）
    '　　 ' 返り値    : True=正常
    '　　 ' 引数      : gikbn1 ＝ 0:指定保険者 1:選択保険者
    Public Function J07011F更2(ByVal gikbn1 As Integer) As Boolean
        ' Only this wrapper passes True for pJ0161, so only JISY08F122 gets J1311 and J2311, and
        ' the other three updates never set those columns.
        Return J07F更2("J07011F更2", "JISY08F121", "JISY08F122", 15, True, gikbn1)
    End Function

    '　　 ' 機能      : J07021F更新処理２（JISY08F221 → JISY08F222）
    Public Function J07021F更2(ByVal gikbn1 As Integer) As Boolean
        Return J07F更2("J07021F更2", "JISY08F221", "JISY08F222", 15, False, gikbn1)
    End Function

    '　　 ' 機能      : J07031F更新処理２（JISY08F31 明細 DIV 01～36 を 9 行ずつ 4 区分に集計し JISY08F32 へ）
    Public Function J07031F更2(ByVal gikbn1 As Integer) As Boolean
        Return J07F更2("J07031F更2", "JISY08F31", "JISY08F32", 9, False, gikbn1)
    End Function

    '　　 ' 機能      : J07041F更新処理２（JISY08F41 → JISY08F42）
    Public Function J07041F更2(ByVal gikbn1 As Integer) As Boolean
        Return J07F更2("J07041F更2", "JISY08F41", "JISY08F42", 9, False, gikbn1)
    End Function

    '//合計表(DIV 00)の行ごとに、区分 n(1～4) の明細 J0011～J0016・J0018・J0019 の合計を
    '//Jn501～Jn509 へ（7 番目の J0017 は対象事業の率のため合計しない）。
    '//pJ0161 = True のときは区分 1・2 の J0161 合計を J1311・J2311 へ。
    Private Function J07F更2(ByVal pName As String, ByVal pMeisai As String, ByVal pGoukei As String,
                             ByVal pGyo As Integer, ByVal pJ0161 As Boolean, ByVal gikbn1 As Integer) As Boolean

        Dim rc As OdbcDataReader = Nothing
        J07F更2 = False

        'SQL文の編集
        Dim strSQL As String = "select "
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & " from " & pGoukei & " as tb1"
        ' gikbn1 = 0 limits the run to InsurerNumber. gikbn1 = 1 takes every insurer whose
        ' 保険者マスタ.SEL is 1 (the same filter as J070x1F更1).
        strSQL = strSQL & " " _
                & " where tb1.NENDO =  ? " _
                & " and  tb1.TCD =  ? " _
                & " and " _
                & " ((tb1.HCD =  ?  and   ? = 0) or ( " _
                & "(select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1 " _
                & " and   ?= 1))" _
                & " " _
                & " and  tb1.HCD between 001 and 887 "

        Try

            ' The five values fill the five placeholders in order, and gikbn1 goes in twice
            ' because each side of the OR tests it.
            rc = _database.ExecuteSql2(strSQL, -1, FiscalYear, PrefectureNumber, InsurerNumber, gikbn1, gikbn1)

            If rc.HasRows Then

                ' Each total row gets one UPDATE of 32 sums, or 34 when pJ0161 is True, and every
                ' sum is a separate Refer2 query.
                While rc.Read

                    strSQL = "UPDATE " & pGoukei & " SET "
                    Dim 値 As New List(Of Object)
                    For 区分 As Integer = 1 To 4
                        ' Block n spans DIV (n−1)×pGyo+1 to n×pGyo, so with pGyo 15, block 3 sums
                        ' DIV 31–45 and DIV 00 is never included; coalesce writes 0 for a block
                        ' with no detail rows.
                        Dim 条件 As String = "NENDO = '" & rc("tb1_NENDO") & "' And TCD = " & rc("tb1_TCD") & " And HCD = " & rc("tb1_HCD") _
                                           & " And DIV between " & ((区分 - 1) * pGyo + 1) & " And " & (区分 * pGyo)
                        For Each 列 As Integer In New Integer() {1, 2, 3, 4, 5, 6, 8, 9}
                            ' Column names are built from block and column, so block 2, column 8
                            ' gives J2508, and only the first assignment omits the comma. Values
                            ' must be added to 値 in this same order.
                            strSQL = strSQL & If(区分 = 1 And 列 = 1, " ", ",") & "J" & 区分 & "50" & 列 & " =  ?"
                            値.Add(Refer2(pMeisai, "coalesce(sum(J001" & 列 & "), 0)", 条件, ""))
                        Next
                        If pJ0161 And 区分 <= 2 Then
                            strSQL = strSQL & ",J" & 区分 & "311 =  ?"
                            値.Add(Refer2(pMeisai, "coalesce(sum(J0161), 0)", 条件, ""))
                        End If
                    Next
                    ' PKSEQ is added to 値 last so that it matches this final placeholder.
                    strSQL &= " where PKSEQ = ?;"
                    値.Add(rc("tb1_PKSEQ"))

                    ' Each row is written as soon as it is built, and this method opens no
                    ' transaction, so a failure leaves earlier rows updated.
                    _database.ExecuteSql(strSQL, -1, 値.ToArray())

                End While

            End If

            J07F更2 = True

        Catch ex As Exception
            ' The wrapper name is prefixed to the message and the cause is kept as the inner
            ' exception. Because every failure is rethrown, callers get True or an exception,
            ' never False.
            Throw New Exception(pName & " " & ex.Message, ex)
        Finally
            If rc IsNot Nothing Then
                rc.Dispose()
            End If
        End Try

    End Function

End Class

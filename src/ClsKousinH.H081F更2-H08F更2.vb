Imports System.Data.Odbc
Partial Public Class ClsKousinH

    '//附表 合計行更新:HENY09F11 の明細(DIV 01～60)を 15 行ずつ 4 区分に集計し HENY09F12 へ
    Public Function H081F更2(ByVal gikbn1 As Integer) As Boolean
        Return H08F更2("H081F更2", "HENY09F11", "HENY09F12", 15, "50", True, gikbn1)
    End Function

    '//附表 合計行更新:HENY09F21 の明細(DIV 01～60)を 15 行ずつ 4 区分に集計し HENY09F22 へ
    Public Function H082F更2(ByVal gikbn1 As Integer) As Boolean
        Return H08F更2("H082F更2", "HENY09F21", "HENY09F22", 15, "50", False, gikbn1)
    End Function

    '//附表 合計行更新:HENY09F31 の明細(DIV 01～36)を 9 行ずつ 4 区分に集計し HENY09F32 へ
    Public Function H083F更2(ByVal gikbn1 As Integer) As Boolean
        Return H08F更2("H083F更2", "HENY09F31", "HENY09F32", 9, "14", False, gikbn1)
    End Function

    '//附表 合計行更新:HENY09F41 の明細(DIV 01～36)を 9 行ずつ 4 区分に集計し HENY09F42 へ
    Public Function H084F更2(ByVal gikbn1 As Integer) As Boolean
        Return H08F更2("H084F更2", "HENY09F41", "HENY09F42", 9, "14", False, gikbn1)
    End Function

    '//合計表(DIV 00)の行ごとに、区分 n(1～4) の明細 H0011～H0016・H0018・H0019 の合計を
    '//Hn<pRetu>1～Hn<pRetu>9 へ（7 番目の H0017 は調整率のため合計しない）。
    '//pH0161 = True のときは区分 1・2 の H0161 合計を H1311・H2311 へ。
    Private Function H08F更2(ByVal pName As String, ByVal pMeisai As String, ByVal pGoukei As String,
                             ByVal pGyo As Integer, ByVal pRetu As String, ByVal pH0161 As Boolean,
                             ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        H08F更2 = False

        Dim SQL As String = "select "
        SQL &= " tb1.PKSEQ as tb1_PKSEQ"
        SQL &= ",tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= " from " & pGoukei & " as tb1"
        ' gikbn1 = 0 selects only this insurer; gikbn1 = 1 selects every insurer in the prefecture
        ' whose master SEL is 1 (the same filter as H08xF更1).
        SQL &= "  where tb1.NENDO =  ?  and  tb1.TCD =  ?  and  ((tb1.HCD =  ?  and   ? = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   ?= 1))  and  tb1.HCD between 001 and 887 "

        Try
            dr = _database.ExecuteSql2(SQL, -1, FiscalYear, PrefectureNumber, InsurerNumber, gikbn1, gikbn1)
            If dr.HasRows Then
                While dr.Read
                    SQL = "UPDATE " & pGoukei & " SET "
                    Dim 値 As New List(Of Object)
                    For 区分 As Integer = 1 To 4
                        Dim 条件 As String = "NENDO = '" & dr("tb1_NENDO") & "' And TCD = " & dr("tb1_TCD") & " And HCD = " & dr("tb1_HCD") _
                                           & " And DIV between " & ((区分 - 1) * pGyo + 1) & " And " & (区分 * pGyo)
                        For Each 列 As Integer In New Integer() {1, 2, 3, 4, 5, 6, 8, 9}
                            SQL &= If(区分 = 1 And 列 = 1, " ", ",") & "H" & 区分 & pRetu & 列 & " =  ?"
                            値.Add(Refer2(pMeisai, "sum(H001" & 列 & ")", 条件, ""))
                        Next
                        If pH0161 And 区分 <= 2 Then
                            SQL &= ",H" & 区分 & "311 =  ?"
                            値.Add(Refer2(pMeisai, "sum(H0161)", 条件, ""))
                        End If
                    Next
                    SQL &= " where PKSEQ = ?;"
                    値.Add(dr("tb1_PKSEQ"))

                    _database.ExecuteSql(SQL, -1, 値.ToArray())
                End While
            End If

            H08F更2 = True
        Catch ex As Exception
            Throw New Exception(pName & " " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

End Class

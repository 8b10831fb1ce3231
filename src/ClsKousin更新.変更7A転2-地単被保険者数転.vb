Partial Public Class ClsKousin更新

    '---------------------------------------------------------------
    '   変更７ー２　HENY08002（区分３・４　各９枠）
    '---------------------------------------------------------------
    Public Function 変更7A転2() As Boolean
        ' Prefix "H" with classes 3 to 4 and totals enabled, so each HENY08002 row gets 18 slot
        ' columns (H304401 to H304409, H404401 to H404409) plus the two totals H3204 and H4204.
        Return 地単被保険者数転("変更7A転2", "HENY08002", "H", 3, 4, True)
    End Function

    '---------------------------------------------------------------
    '   実績６ー１　JISY07001（区分１・２）
    '---------------------------------------------------------------
    Public Function 実更61転1() As Boolean
        ' Prefix "J" with classes 1 to 2 and no totals, so only the 18 slot columns J104401 to
        ' J104409 and J204401 to J204409 of JISY07001 are written.
        Return 地単被保険者数転("実更61転1", "JISY07001", "J", 1, 2, False)
    End Function

    '---------------------------------------------------------------
    '   実績６ー２　JISY07002（区分３・４）
    '---------------------------------------------------------------
    Public Function 実更61転2() As Boolean
        ' Same as 実更61転1 but for classes 3 and 4 of JISY07002, again without totals.
        Return 地単被保険者数転("実更61転2", "JISY07002", "J", 3, 4, False)
    End Function

    ' 変更7A転1/3 と同じ転記を区分 pKBN1～pKBN2 について行う。区分 n の枠 01～09 ごとに、
    ' 大CD/中CD/小CD（<p>n002nn/<p>n003nn/<p>n004nn）と F0007（<p>n041nn）で 附表分解F（DIV = n,
    ' 療食区分 = 1）の地単被保険者数を引き、<p>n044nn へ入れる（大CD が空なら 0）。
    ' pGoukei = True のときは９枠の合計を <p>n204 へ入れる。
    Private Function 地単被保険者数転(ByVal pName As String, ByVal pTBL As String, ByVal pP As String,
                                 ByVal pKBN1 As Integer, ByVal pKBN2 As Integer, ByVal pGoukei As Boolean) As Boolean

        Dim Dr1 As Odbc.OdbcDataReader = Nothing
        地単被保険者数転 = False

        Dim SS As String = "select "
        SS &= " tb1.PKSEQ as tb1_PKSEQ"
        SS &= ",tb1.TCD as tb1_TCD"
        SS &= ",tb1.HCD as tb1_HCD"
        SS &= ",tb1.NENDO as tb1_NENDO"
        ' Each column name is prefix, class, three-digit field and two-digit slot, e.g. prefix
        ' "H", class 3, field "002", slot 1 gives H300201, aliased tb1_H300201. Each class adds 36
        ' columns (4 fields × 9 slots) after the four key columns.
        For wKBN As Integer = pKBN1 To pKBN2
            For wNO As Integer = 1 To 9
                For Each wCOL As String In New String() {"002", "003", "004", "041"}
                    SS &= ",tb1." & pP & wKBN & wCOL & wNO.ToString("d2") & " as tb1_" & pP & wKBN & wCOL & wNO.ToString("d2")
                Next
            Next
        Next
        SS &= " from " & pTBL & " as tb1"
        ' NENDO is compared as quoted text, while TCD and HCD are compared as numbers.
        SS &= " where tb1.NENDO = ? and tb1.TCD = ? and tb1.HCD = ?;"

        Try

            ' FiscalYear, PrefectureNumber and InsurerNumber are passed in the order of the three
            ' ? placeholders: NENDO, TCD, HCD.
            Dr1 = _database.ExecuteSql2(SS, -1, FiscalYear, PrefectureNumber, InsurerNumber)

            ' With no matching row no UPDATE runs and the method still returns True.
            If Dr1.HasRows = True Then

                While Dr1.Read

                    SS = "UPDATE " & pTBL & " SET "
                    Dim 値 As New List(Of Object)
                    For wKBN As Integer = pKBN1 To pKBN2
                        Dim wKEI As Decimal = 0
                        For wNO As Integer = 1 To 9
                            ' wX keeps "%%" as a hole for the field code so one template yields
                            ' every column of a slot, e.g. "J", class 1, slot 3 gives J10%%03,
                            ' which becomes J100203, J100303, J100403, J104103 and J104403.
                            Dim wX As String = pP & wKBN & "0%%" & wNO.ToString("d2")
                            Dim w大CD As String = Dr1("tb1_" & wX.Replace("%%", "02")) & ""
                            ' The lookup keys come from the row just read, not from the instance
                            ' fields, and the codes are written into the condition as quoted
                            ' literals.
                            Dim wCNT As Decimal = If(w大CD <> "", Refer2("附表分解F", "地単被保険者数", "TCD = " & Dr1("tb1_TCD") & " And HCD = " & Dr1("tb1_HCD") & " And NENDO = '" & Dr1("tb1_NENDO") & "' And 大CD = '" & w大CD & "' And 中CD = '" & Dr1("tb1_" & wX.Replace("%%", "03")) & "' And 小CD = '" & Dr1("tb1_" & wX.Replace("%%", "04")) & "' And DIV = " & wKBN & " And 療食区分 = 1 And F0007 = '" & Dr1("tb1_" & wX.Replace("%%", "41")) & "'", ""), 0)
                            ' Only the first assignment (first class, slot 1) gets a leading
                            ' space; all later ones get a comma, so the SET list never starts with
                            ' a comma.
                            SS &= If(wKBN = pKBN1 And wNO = 1, " ", ",") & wX.Replace("%%", "44") & " =  ?"
                            値.Add(wCNT)
                            ' wKEI restarts at 0 for each class, so a total covers only that
                            ' class's nine slots, e.g. slot counts 5, 0 (empty 大CD) and 7 give 12.
                            wKEI += wCNT
                        Next
                        ' On this single-line If both statements after Then run only when pGoukei
                        ' is True, so the value list stays aligned with the placeholders; PKSEQ is
                        ' then added last to match the WHERE placeholder.
                        If pGoukei Then SS &= "," & pP & wKBN & "204 =  ?" : 値.Add(wKEI)
                    Next
                    SS &= " where PKSEQ = ?;"
                    値.Add(Dr1("tb1_PKSEQ"))

                    ' Runs while Dr1 is still open, one UPDATE per row keyed by PKSEQ.
                    _database.ExecuteSql(SS, -1, 値.ToArray())

                End While
            End If

            地単被保険者数転 = True

        Catch ex As Exception
            ' pName tells the caller which of the three transfers failed; the original error stays
            ' as the inner exception.
            Throw New Exception(pName & " " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure alike.
            If Dr1 IsNot Nothing Then Dr1.Dispose()
        End Try

    End Function

End Class

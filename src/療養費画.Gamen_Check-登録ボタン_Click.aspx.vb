' Validates and recalculates a two-grid numeric input form, builds the UPDATE statement for its
' table, and saves it when the register button is clicked. Gamen_Check normalises the eight
' entered total boxes, then recomputes every derived cell back into the text boxes as
' comma-grouped whole numbers: row differences, column totals, and the section ③ differences
' between the first and second grids. The click handler runs Gamen_Check first and opens a
' database transaction only when it returns True. Inside the transaction it calls Data_Update and
' then Data_Set before committing. Sql_Update_Set_01 reads the same boxes after recalculation and
' uses _updateCheckFlags(0) and (1) as the new and expected UPDCHK values. The handler restores
' those flags and writes them to Session("UpdChk") when saving fails.
Imports System.Data.Odbc

Partial Public Class 療養費画

    '
    '   概要
    '       入力チェック処理
    '
    '   返り値
    '       True : 妥当性OK        False : 妥当性NG
    Private Function Gamen_Check() As Boolean

        ' 入力チェック
        Dim ErrFlag As Boolean = False      ' チェックエラーフラグ

        ' Holds the first box that failed the numeric check so focus can be sent there at the end;
        ' later failures leave it unchanged because ErrFlag is already True.
        Dim objErr As TextBox
        objErr = Nothing

        ' 数字・サイズ以外エラーチェックしない（別で処理するため）-----------------
        ' 救護額　合計
        RK71.Text = StrConv(RK71.Text, VbStrConv.Narrow)
        ' The text is narrowed first so IsNumeric sees half-width characters; a total typed with
        ' full-width digits is converted and then passes the check.
        If Not IsNumeric(RK71.Text) Then
            ' A non-numeric total is replaced by 0 so the Decimal.Parse calls below do not fail on
            ' it; checking continues through the remaining boxes instead of returning early.
            RK71.Text = 0
            If Not ErrFlag Then
                ErrFlag = True
                objErr = RK71
            End If
        Else
            ' The format "###,###,###,##0" gives grouped whole numbers: 1234567 shows as
            ' "1,234,567", and 0 shows as "0" because of the final 0 placeholder; Decimal.Parse
            ' further down reads the grouped text back.
            RK71.Text = String.Format("{0:###,###,###,##0}", CDec(RK71.Text))
        End If

        ' 振療　合計    
        RK72.Text = StrConv(RK72.Text, VbStrConv.Narrow)
        If Not IsNumeric(RK72.Text) Then
            RK72.Text = 0
            If Not ErrFlag Then
                ErrFlag = True
                objErr = RK72
            End If
        Else
            RK72.Text = String.Format("{0:###,###,###,##0}", CDec(RK72.Text))
        End If

        ' 現金給付　合計
        RK73.Text = StrConv(RK73.Text, VbStrConv.Narrow)
        If Not IsNumeric(RK73.Text) Then
            RK73.Text = 0
            If Not ErrFlag Then
                ErrFlag = True
                objErr = RK73
            End If
        Else
            RK73.Text = String.Format("{0:###,###,###,##0}", CDec(RK73.Text))
        End If

        ' 差引額　合計  
        RK74.Text = StrConv(RK74.Text, VbStrConv.Narrow)
        If Not IsNumeric(RK74.Text) Then
            RK74.Text = 0
            If Not ErrFlag Then
                ErrFlag = True
                objErr = RK74
            End If
        Else
            RK74.Text = String.Format("{0:###,###,###,##0}", CDec(RK74.Text))
        End If

        ' ②施術件数
        Input171.Text = StrConv(Input171.Text, VbStrConv.Narrow)
        ' The four entered totals of the second grid get the same treatment as RK71 to RK74 above,
        ' and they share the same single ErrFlag and objErr.
        If Not IsNumeric(Input171.Text) Then
            Input171.Text = 0
            If Not ErrFlag Then
                ErrFlag = True
                objErr = Input171
            End If
        Else
            Input171.Text = String.Format("{0:###,###,###,##0}", CDec(Input171.Text))
        End If

        ' 救護額　合計
        Input172.Text = StrConv(Input172.Text, VbStrConv.Narrow)
        If Not IsNumeric(Input172.Text) Then
            Input172.Text = 0
            If Not ErrFlag Then
                ErrFlag = True
                objErr = Input172
            End If
        Else
            Input172.Text = String.Format("{0:###,###,###,##0}", CDec(Input172.Text))
        End If

        ' 振療　合計    
        Input173.Text = StrConv(Input173.Text, VbStrConv.Narrow)
        If Not IsNumeric(Input173.Text) Then
            Input173.Text = 0
            If Not ErrFlag Then
                ErrFlag = True
                objErr = Input173
            End If
        Else
            Input173.Text = String.Format("{0:###,###,###,##0}", CDec(Input173.Text))
        End If

        ' 現金給付　合計
        Input174.Text = StrConv(Input174.Text, VbStrConv.Narrow)
        If Not IsNumeric(Input174.Text) Then
            Input174.Text = 0
            If Not ErrFlag Then
                ErrFlag = True
                objErr = Input174
            End If
        Else
            Input174.Text = String.Format("{0:###,###,###,##0}", CDec(Input174.Text))
        End If

        ' 合計行----------------------------------------------------
        ' 合計1
        KeyRow1Col5Box.Text = (Decimal.Parse(KeyRow1Col2Box.Text) - Decimal.Parse(KeyRow1Col3Box.Text) - Decimal.Parse(KeyRow1Col4Box.Text)).ToString("###,###,###,##0")
        ' 合計2
        KeyRow2Col5Box.Text = (Decimal.Parse(KeyRow2Col2Box.Text) - Decimal.Parse(KeyRow2Col3Box.Text) - Decimal.Parse(KeyRow2Col4Box.Text)).ToString("###,###,###,##0")
        ' 合計3
        KeyRow3Col5Box.Text = (Decimal.Parse(KeyRow3Col2Box.Text) - Decimal.Parse(KeyRow3Col3Box.Text) - Decimal.Parse(KeyRow3Col4Box.Text)).ToString("###,###,###,##0")
        ' 合計4
        KeyRow4Col5Box.Text = (Decimal.Parse(KeyRow4Col2Box.Text) - Decimal.Parse(KeyRow4Col3Box.Text) - Decimal.Parse(KeyRow4Col4Box.Text)).ToString("###,###,###,##0")
        ' 合計5
        KeyRow5Col5Box.Text = (Decimal.Parse(KeyRow5Col2Box.Text) - Decimal.Parse(KeyRow5Col3Box.Text) - Decimal.Parse(KeyRow5Col4Box.Text)).ToString("###,###,###,##0")
        ' 合計6
        RK65.Text = (Decimal.Parse(RK62.Text) - Decimal.Parse(RK63.Text) - Decimal.Parse(RK64.Text)).ToString("###,###,###,##0")

        ' 世帯の場合-------------------------------------------------------
        If gdiv = 0 Then
            ' 合計1
            RK71.Text = (Decimal.Parse(KeyRow1Col1Box.Text) + Decimal.Parse(KeyRow2Col1Box.Text) + Decimal.Parse(KeyRow3Col1Box.Text) + Decimal.Parse(KeyRow4Col1Box.Text) + Decimal.Parse(KeyRow5Col1Box.Text) + Decimal.Parse(RK61.Text)).ToString("###,###,###,##0")
            ' 合計2
            RK72.Text = (Decimal.Parse(KeyRow1Col2Box.Text) + Decimal.Parse(KeyRow2Col2Box.Text) + Decimal.Parse(KeyRow3Col2Box.Text) + Decimal.Parse(KeyRow4Col2Box.Text) + Decimal.Parse(KeyRow5Col2Box.Text) + Decimal.Parse(RK62.Text)).ToString("###,###,###,##0")
            ' 合計3
            RK73.Text = (Decimal.Parse(KeyRow1Col3Box.Text) + Decimal.Parse(KeyRow2Col3Box.Text) + Decimal.Parse(KeyRow3Col3Box.Text) + Decimal.Parse(KeyRow4Col3Box.Text) + Decimal.Parse(KeyRow5Col3Box.Text) + Decimal.Parse(RK63.Text)).ToString("###,###,###,##0")
            ' 合計4
            RK74.Text = (Decimal.Parse(KeyRow1Col4Box.Text) + Decimal.Parse(KeyRow2Col4Box.Text) + Decimal.Parse(KeyRow3Col4Box.Text) + Decimal.Parse(KeyRow4Col4Box.Text) + Decimal.Parse(KeyRow5Col4Box.Text) + Decimal.Parse(RK64.Text)).ToString("###,###,###,##0")
            ' 合計5
            RK75.Text = (Decimal.Parse(KeyRow1Col5Box.Text) + Decimal.Parse(KeyRow2Col5Box.Text) + Decimal.Parse(KeyRow3Col5Box.Text) + Decimal.Parse(KeyRow4Col5Box.Text) + Decimal.Parse(KeyRow5Col5Box.Text) + Decimal.Parse(RK65.Text)).ToString("###,###,###,##0")
        Else
            ' 合計5
            RK75.Text = (Decimal.Parse(RK72.Text) - Decimal.Parse(RK73.Text) - Decimal.Parse(RK74.Text)).ToString("###,###,###,##0")
        End If


        ' 合計行----------------------------------------------------
        ' 合計1
        RK115.Text = (Decimal.Parse(RK112.Text) - Decimal.Parse(RK113.Text) - Decimal.Parse(RK114.Text)).ToString("###,###,###,##0")
        ' 合計2
        RK125.Text = (Decimal.Parse(RK122.Text) - Decimal.Parse(RK123.Text) - Decimal.Parse(RK124.Text)).ToString("###,###,###,##0")
        ' 合計3
        RK135.Text = (Decimal.Parse(RK132.Text) - Decimal.Parse(RK133.Text) - Decimal.Parse(RK134.Text)).ToString("###,###,###,##0")
        ' 合計4
        RK145.Text = (Decimal.Parse(RK142.Text) - Decimal.Parse(RK143.Text) - Decimal.Parse(RK144.Text)).ToString("###,###,###,##0")
        ' 合計5
        Input155.Text = (Decimal.Parse(RK152.Text) - Decimal.Parse(RK153.Text) - Decimal.Parse(Input154.Text)).ToString("###,###,###,##0")
        ' 合計6
        Input165.Text = (Decimal.Parse(Input162.Text) - Decimal.Parse(Input163.Text) - Decimal.Parse(Input164.Text)).ToString("###,###,###,##0")

        ' 世帯の場合-------------------------------------------------------
        If gdiv = 0 Then
            ' 合計1
            Input171.Text = (Decimal.Parse(RK111.Text) + Decimal.Parse(RK121.Text) + Decimal.Parse(RK131.Text) + Decimal.Parse(RK141.Text) + Decimal.Parse(RK151.Text) + Decimal.Parse(Input161.Text)).ToString("###,###,###,##0")
            ' 合計2
            Input172.Text = (Decimal.Parse(RK112.Text) + Decimal.Parse(RK122.Text) + Decimal.Parse(RK132.Text) + Decimal.Parse(RK142.Text) + Decimal.Parse(RK152.Text) + Decimal.Parse(Input162.Text)).ToString("###,###,###,##0")
            ' 合計3
            Input173.Text = (Decimal.Parse(RK113.Text) + Decimal.Parse(RK123.Text) + Decimal.Parse(RK133.Text) + Decimal.Parse(RK143.Text) + Decimal.Parse(RK153.Text) + Decimal.Parse(Input163.Text)).ToString("###,###,###,##0")
            ' 合計4
            Input174.Text = (Decimal.Parse(RK114.Text) + Decimal.Parse(RK124.Text) + Decimal.Parse(RK134.Text) + Decimal.Parse(RK144.Text) + Decimal.Parse(Input154.Text) + Decimal.Parse(Input164.Text)).ToString("###,###,###,##0")
            ' 合計5
            Input175.Text = (Decimal.Parse(RK115.Text) + Decimal.Parse(RK125.Text) + Decimal.Parse(RK135.Text) + Decimal.Parse(RK145.Text) + Decimal.Parse(Input155.Text) + Decimal.Parse(Input165.Text)).ToString("###,###,###,##0")
        Else
            ' 合計5
            Input175.Text = (Decimal.Parse(Input172.Text) - Decimal.Parse(Input173.Text) - Decimal.Parse(Input174.Text)).ToString("###,###,###,##0")
        End If

        ' ③ 償還請求件数・金額
        Input211.Text = (Decimal.Parse(KeyRow1Col1Box.Text) - Decimal.Parse(RK111.Text)).ToString("###,###,###,##0")
        ' These differences read RK115 to RK145, Input155, Input165 and the total rows, so they
        ' must stay after those are recomputed above. For example, KeyRow1Col2Box "10,000" and
        ' RK112 "4,000" give Input212 "6,000", and a larger second value yields a negative such as
        ' "-2,000".
        Input212.Text = (Decimal.Parse(KeyRow1Col2Box.Text) - Decimal.Parse(RK112.Text)).ToString("###,###,###,##0")
        Input213.Text = (Decimal.Parse(KeyRow1Col3Box.Text) - Decimal.Parse(RK113.Text)).ToString("###,###,###,##0")
        Input214.Text = (Decimal.Parse(KeyRow1Col4Box.Text) - Decimal.Parse(RK114.Text)).ToString("###,###,###,##0")
        ' Column 5 of each row is itself column 2 minus columns 3 and 4 in both grids, so this
        ' value always equals Input212 minus Input213 minus Input214.
        Input215.Text = (Decimal.Parse(KeyRow1Col5Box.Text) - Decimal.Parse(RK115.Text)).ToString("###,###,###,##0")
        ' 行2
        Input221.Text = (Decimal.Parse(KeyRow2Col1Box.Text) - Decimal.Parse(RK121.Text)).ToString("###,###,###,##0")
        Input222.Text = (Decimal.Parse(KeyRow2Col2Box.Text) - Decimal.Parse(RK122.Text)).ToString("###,###,###,##0")
        Input223.Text = (Decimal.Parse(KeyRow2Col3Box.Text) - Decimal.Parse(RK123.Text)).ToString("###,###,###,##0")
        Input224.Text = (Decimal.Parse(KeyRow2Col4Box.Text) - Decimal.Parse(RK124.Text)).ToString("###,###,###,##0")
        Input225.Text = (Decimal.Parse(KeyRow2Col5Box.Text) - Decimal.Parse(RK125.Text)).ToString("###,###,###,##0")
        ' 行3
        Input231.Text = (Decimal.Parse(KeyRow3Col1Box.Text) - Decimal.Parse(RK131.Text)).ToString("###,###,###,##0")
        Input232.Text = (Decimal.Parse(KeyRow3Col2Box.Text) - Decimal.Parse(RK132.Text)).ToString("###,###,###,##0")
        Input233.Text = (Decimal.Parse(KeyRow3Col3Box.Text) - Decimal.Parse(RK133.Text)).ToString("###,###,###,##0")
        Input234.Text = (Decimal.Parse(KeyRow3Col4Box.Text) - Decimal.Parse(RK134.Text)).ToString("###,###,###,##0")
        Input235.Text = (Decimal.Parse(KeyRow3Col5Box.Text) - Decimal.Parse(RK135.Text)).ToString("###,###,###,##0")
        ' 行4
        Input241.Text = (Decimal.Parse(KeyRow4Col1Box.Text) - Decimal.Parse(RK141.Text)).ToString("###,###,###,##0")
        Input242.Text = (Decimal.Parse(KeyRow4Col2Box.Text) - Decimal.Parse(RK142.Text)).ToString("###,###,###,##0")
        Input243.Text = (Decimal.Parse(KeyRow4Col3Box.Text) - Decimal.Parse(RK143.Text)).ToString("###,###,###,##0")
        Input244.Text = (Decimal.Parse(KeyRow4Col4Box.Text) - Decimal.Parse(RK144.Text)).ToString("###,###,###,##0")
        Input245.Text = (Decimal.Parse(KeyRow4Col5Box.Text) - Decimal.Parse(RK145.Text)).ToString("###,###,###,##0")
        ' 行5
        InputBox251.Text = (Decimal.Parse(KeyRow5Col1Box.Text) - Decimal.Parse(RK151.Text)).ToString("###,###,###,##0")
        InputBox252.Text = (Decimal.Parse(KeyRow5Col2Box.Text) - Decimal.Parse(RK152.Text)).ToString("###,###,###,##0")
        InputBox253.Text = (Decimal.Parse(KeyRow5Col3Box.Text) - Decimal.Parse(RK153.Text)).ToString("###,###,###,##0")
        ' In row 5 of the second grid, columns 4 and 5 come from Input154 and Input155 rather than
        ' RK-named boxes, matching what Sql_Update_Set_01 writes to RK154 and RK155.
        InputBox254.Text = (Decimal.Parse(KeyRow5Col4Box.Text) - Decimal.Parse(Input154.Text)).ToString("###,###,###,##0")
        InputBox255.Text = (Decimal.Parse(KeyRow5Col5Box.Text) - Decimal.Parse(Input155.Text)).ToString("###,###,###,##0")
        ' 行6
        InputBox261.Text = (Decimal.Parse(RK61.Text) - Decimal.Parse(Input161.Text)).ToString("###,###,###,##0")
        ' Row 6 pairs RK61 to RK65 of the first grid with Input161 to Input165 of the second.
        InputBox262.Text = (Decimal.Parse(RK62.Text) - Decimal.Parse(Input162.Text)).ToString("###,###,###,##0")
        InputBox263.Text = (Decimal.Parse(RK63.Text) - Decimal.Parse(Input163.Text)).ToString("###,###,###,##0")
        InputBox264.Text = (Decimal.Parse(RK64.Text) - Decimal.Parse(Input164.Text)).ToString("###,###,###,##0")
        InputBox265.Text = (Decimal.Parse(RK65.Text) - Decimal.Parse(Input165.Text)).ToString("###,###,###,##0")
        ' 行7
        InputBox271.Text = (Decimal.Parse(RK71.Text) - Decimal.Parse(Input171.Text)).ToString("###,###,###,##0")
        ' Row 7 subtracts the grid totals. When gdiv = 0 these are the column sums recomputed
        ' above. Otherwise RK71 to RK74 and Input171 to Input174 keep the entered values that
        ' passed the numeric check, and only RK75 and Input175 are derived as column 2 minus
        ' columns 3 and 4.
        InputBox272.Text = (Decimal.Parse(RK72.Text) - Decimal.Parse(Input172.Text)).ToString("###,###,###,##0")
        InputBox273.Text = (Decimal.Parse(RK73.Text) - Decimal.Parse(Input173.Text)).ToString("###,###,###,##0")
        InputBox274.Text = (Decimal.Parse(RK74.Text) - Decimal.Parse(Input174.Text)).ToString("###,###,###,##0")
        InputBox275.Text = (Decimal.Parse(RK75.Text) - Decimal.Parse(Input175.Text)).ToString("###,###,###,##0")

        ' エラーがあればメッセージを表示し、最初のエラー項目へフォーカス
        If ErrFlag Then
            ' The message appears only after all recalculation has run, so the form already shows
            ' the updated totals, with any failing total reset to 0.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' objErr is not Nothing here because it is assigned in the same block that first sets
            ' ErrFlag.
            objErr.Focus()
            ' A False result makes 登録ボタン_Click skip the whole database transaction.
            Gamen_Check = False
        Else
            Gamen_Check = True
        End If

    End Function

    'UPDATE文
    Private Function Sql_Update_Set_01() As String

        ' The statement is built by concatenation, and each value is read from a text box after
        ' Gamen_Check has recalculated it.
        Dim StrSQL As String = "UPDATE 秋田療養費 SET "

        ' 値の設定
        StrSQL += " RK11 =  " + Decimal.Parse(KeyRow1Col1Box.Text).ToString
        ' Decimal.Parse followed by ToString drops the display grouping, so "1,234" in a box
        ' becomes 1234 in the SQL; a box that does not parse throws here before any SQL is
        ' returned.
        StrSQL += ",RK12 =  " + Decimal.Parse(KeyRow1Col2Box.Text).ToString
        StrSQL += ",RK13 =  " + Decimal.Parse(KeyRow1Col3Box.Text).ToString
        StrSQL += ",RK14 =  " + Decimal.Parse(KeyRow1Col4Box.Text).ToString
        StrSQL += ",RK15 =  " + Decimal.Parse(KeyRow1Col5Box.Text).ToString
        StrSQL += ",RK21 =  " + Decimal.Parse(KeyRow2Col1Box.Text).ToString
        StrSQL += ",RK22 =  " + Decimal.Parse(KeyRow2Col2Box.Text).ToString
        StrSQL += ",RK23 =  " + Decimal.Parse(KeyRow2Col3Box.Text).ToString
        StrSQL += ",RK24 =  " + Decimal.Parse(KeyRow2Col4Box.Text).ToString
        StrSQL += ",RK25 =  " + Decimal.Parse(KeyRow2Col5Box.Text).ToString
        StrSQL += ",RK31 =  " + Decimal.Parse(KeyRow3Col1Box.Text).ToString
        StrSQL += ",RK32 =  " + Decimal.Parse(KeyRow3Col2Box.Text).ToString
        StrSQL += ",RK33 =  " + Decimal.Parse(KeyRow3Col3Box.Text).ToString
        StrSQL += ",RK34 =  " + Decimal.Parse(KeyRow3Col4Box.Text).ToString
        StrSQL += ",RK35 =  " + Decimal.Parse(KeyRow3Col5Box.Text).ToString
        StrSQL += ",RK41 =  " + Decimal.Parse(KeyRow4Col1Box.Text).ToString
        StrSQL += ",RK42 =  " + Decimal.Parse(KeyRow4Col2Box.Text).ToString
        StrSQL += ",RK43 =  " + Decimal.Parse(KeyRow4Col3Box.Text).ToString
        StrSQL += ",RK44 =  " + Decimal.Parse(KeyRow4Col4Box.Text).ToString
        StrSQL += ",RK45 =  " + Decimal.Parse(KeyRow4Col5Box.Text).ToString
        StrSQL += ",RK51 =  " + Decimal.Parse(KeyRow5Col1Box.Text).ToString
        StrSQL += ",RK52 =  " + Decimal.Parse(KeyRow5Col2Box.Text).ToString
        StrSQL += ",RK53 =  " + Decimal.Parse(KeyRow5Col3Box.Text).ToString
        StrSQL += ",RK54 =  " + Decimal.Parse(KeyRow5Col4Box.Text).ToString
        StrSQL += ",RK55 =  " + Decimal.Parse(KeyRow5Col5Box.Text).ToString
        StrSQL += ",RK61 =  " + Decimal.Parse(RK61.Text).ToString
        StrSQL += ",RK62 =  " + Decimal.Parse(RK62.Text).ToString
        StrSQL += ",RK63 =  " + Decimal.Parse(RK63.Text).ToString
        StrSQL += ",RK64 =  " + Decimal.Parse(RK64.Text).ToString
        StrSQL += ",RK65 =  " + Decimal.Parse(RK65.Text).ToString
        StrSQL += ",RK71 =  " + Decimal.Parse(RK71.Text).ToString
        StrSQL += ",RK72 =  " + Decimal.Parse(RK72.Text).ToString
        StrSQL += ",RK73 =  " + Decimal.Parse(RK73.Text).ToString
        StrSQL += ",RK74 =  " + Decimal.Parse(RK74.Text).ToString
        StrSQL += ",RK75 =  " + Decimal.Parse(RK75.Text).ToString
        StrSQL += ",RK111 =  " + Decimal.Parse(RK111.Text).ToString
        StrSQL += ",RK112 =  " + Decimal.Parse(RK112.Text).ToString
        StrSQL += ",RK113 =  " + Decimal.Parse(RK113.Text).ToString
        StrSQL += ",RK114 =  " + Decimal.Parse(RK114.Text).ToString
        StrSQL += ",RK115 =  " + Decimal.Parse(RK115.Text).ToString
        StrSQL += ",RK121 =  " + Decimal.Parse(RK121.Text).ToString
        StrSQL += ",RK122 =  " + Decimal.Parse(RK122.Text).ToString
        StrSQL += ",RK123 =  " + Decimal.Parse(RK123.Text).ToString
        StrSQL += ",RK124 =  " + Decimal.Parse(RK124.Text).ToString
        StrSQL += ",RK125 =  " + Decimal.Parse(RK125.Text).ToString
        StrSQL += ",RK131 =  " + Decimal.Parse(RK131.Text).ToString
        StrSQL += ",RK132 =  " + Decimal.Parse(RK132.Text).ToString
        StrSQL += ",RK133 =  " + Decimal.Parse(RK133.Text).ToString
        StrSQL += ",RK134 =  " + Decimal.Parse(RK134.Text).ToString
        StrSQL += ",RK135 =  " + Decimal.Parse(RK135.Text).ToString
        StrSQL += ",RK141 =  " + Decimal.Parse(RK141.Text).ToString
        StrSQL += ",RK142 =  " + Decimal.Parse(RK142.Text).ToString
        StrSQL += ",RK143 =  " + Decimal.Parse(RK143.Text).ToString
        StrSQL += ",RK144 =  " + Decimal.Parse(RK144.Text).ToString
        StrSQL += ",RK145 =  " + Decimal.Parse(RK145.Text).ToString
        StrSQL += ",RK151 =  " + Decimal.Parse(RK151.Text).ToString
        StrSQL += ",RK152 =  " + Decimal.Parse(RK152.Text).ToString
        StrSQL += ",RK153 =  " + Decimal.Parse(RK153.Text).ToString
        ' RK154 and RK155 are read from Input154 and Input155, the same boxes Gamen_Check uses for
        ' row 5 of the second grid.
        StrSQL += ",RK154 =  " + Decimal.Parse(Input154.Text).ToString
        StrSQL += ",RK155 =  " + Decimal.Parse(Input155.Text).ToString
        StrSQL += ",RK161 =  " + Decimal.Parse(Input161.Text).ToString
        StrSQL += ",RK162 =  " + Decimal.Parse(Input162.Text).ToString
        StrSQL += ",RK163 =  " + Decimal.Parse(Input163.Text).ToString
        StrSQL += ",RK164 =  " + Decimal.Parse(Input164.Text).ToString
        StrSQL += ",RK165 =  " + Decimal.Parse(Input165.Text).ToString
        StrSQL += ",RK171 =  " + Decimal.Parse(Input171.Text).ToString
        StrSQL += ",RK172 =  " + Decimal.Parse(Input172.Text).ToString
        StrSQL += ",RK173 =  " + Decimal.Parse(Input173.Text).ToString
        StrSQL += ",RK174 =  " + Decimal.Parse(Input174.Text).ToString
        StrSQL += ",RK175 =  " + Decimal.Parse(Input175.Text).ToString
        StrSQL += ",RK211 =  " + Decimal.Parse(Input211.Text).ToString
        StrSQL += ",RK212 =  " + Decimal.Parse(Input212.Text).ToString
        StrSQL += ",RK213 =  " + Decimal.Parse(Input213.Text).ToString
        StrSQL += ",RK214 =  " + Decimal.Parse(Input214.Text).ToString
        StrSQL += ",RK215 =  " + Decimal.Parse(Input215.Text).ToString
        StrSQL += ",RK221 =  " + Decimal.Parse(Input221.Text).ToString
        StrSQL += ",RK222 =  " + Decimal.Parse(Input222.Text).ToString
        StrSQL += ",RK223 =  " + Decimal.Parse(Input223.Text).ToString
        StrSQL += ",RK224 =  " + Decimal.Parse(Input224.Text).ToString
        StrSQL += ",RK225 =  " + Decimal.Parse(Input225.Text).ToString
        StrSQL += ",RK231 =  " + Decimal.Parse(Input231.Text).ToString
        StrSQL += ",RK232 =  " + Decimal.Parse(Input232.Text).ToString
        StrSQL += ",RK233 =  " + Decimal.Parse(Input233.Text).ToString
        StrSQL += ",RK234 =  " + Decimal.Parse(Input234.Text).ToString
        StrSQL += ",RK235 =  " + Decimal.Parse(Input235.Text).ToString
        StrSQL += ",RK241 =  " + Decimal.Parse(Input241.Text).ToString
        StrSQL += ",RK242 =  " + Decimal.Parse(Input242.Text).ToString
        StrSQL += ",RK243 =  " + Decimal.Parse(Input243.Text).ToString
        StrSQL += ",RK244 =  " + Decimal.Parse(Input244.Text).ToString
        StrSQL += ",RK245 =  " + Decimal.Parse(Input245.Text).ToString
        StrSQL += ",RK251 =  " + Decimal.Parse(InputBox251.Text).ToString
        StrSQL += ",RK252 =  " + Decimal.Parse(InputBox252.Text).ToString
        StrSQL += ",RK253 =  " + Decimal.Parse(InputBox253.Text).ToString
        StrSQL += ",RK254 =  " + Decimal.Parse(InputBox254.Text).ToString
        StrSQL += ",RK255 =  " + Decimal.Parse(InputBox255.Text).ToString
        StrSQL += ",RK261 =  " + Decimal.Parse(InputBox261.Text).ToString
        StrSQL += ",RK262 =  " + Decimal.Parse(InputBox262.Text).ToString
        StrSQL += ",RK263 =  " + Decimal.Parse(InputBox263.Text).ToString
        StrSQL += ",RK264 =  " + Decimal.Parse(InputBox264.Text).ToString
        StrSQL += ",RK265 =  " + Decimal.Parse(InputBox265.Text).ToString
        StrSQL += ",RK271 =  " + Decimal.Parse(InputBox271.Text).ToString
        StrSQL += ",RK272 =  " + Decimal.Parse(InputBox272.Text).ToString
        StrSQL += ",RK273 =  " + Decimal.Parse(InputBox273.Text).ToString
        StrSQL += ",RK274 =  " + Decimal.Parse(InputBox274.Text).ToString
        StrSQL += ",RK275 =  " + Decimal.Parse(InputBox275.Text).ToString
        ' RK301 comes from InputBox301, which Gamen_Check neither checks nor recalculates, so it
        ' goes into the SQL as the user left it.
        StrSQL += ",RK301 =  " + Decimal.Parse(InputBox301.Text).ToString

        ' 更新チェックフラグ
        StrSQL += ",UPDCHK = '" + _updateCheckFlags(0) + "'"

        ' 条件設定
        StrSQL += "  where TUKI =  '" + CStr(gﾈﾝｹﾞﾂ) + "' " & _
                 " and  TCD =  " + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
                 " and  HCD =  " + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & _
                 " and  DIV =  " + CStr(gdiv)

        ' 更新チェックフラグの条件
        StrSQL += " AND UPDCHK = '" + _updateCheckFlags(1) + "';"

        ' The WHERE clause keys on TUKI, quoted as text, and on TCD, HCD and DIV unquoted. It also
        ' requires UPDCHK to equal _updateCheckFlags(1) while setting it to _updateCheckFlags(0),
        ' so the statement matches no row if the stored flag has changed since it was read.
        Return StrSQL

    End Function
    '
    '   登録ボタンクリック
    '
    '   引数
    '       sender      発生元
    '       e           イベントハンドラ
    '
    '   返り値
    '       なし
    '
    Protected Sub 登録ボタン_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 登録ボタン.Click

        ' Created up front but connected only inside the Try; the Finally disconnects it whenever
        ' the Try was entered.
        Dim DB As New OdbcDatabase
        ' An upper bound of 8 gives nine slots, matching the nine elements copied to and from
        ' _updateCheckFlags.
        Dim updchk(8) As String

        'メソッド名取得用変数
        Dim mName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        ' Nothing is written unless validation passes; on failure Gamen_Check has already shown
        ' its own message and focused the first bad box.
        If Gamen_Check() Then
            '                 処理開始
            '******************************
            Array.Copy(_updateCheckFlags, updchk, 9)
            ' The flag snapshot taken just above and this saved client script let the Catch block
            ' put the page back to its state before the click.
            Dim updclick As String = 戻るボタン.OnClientClick
            Try
                'データベース接続
                DB.Connect("kokuho")

                ' トランザクション開始
                DB.BeginTransaction()

                ' Data_Update runs first inside the transaction. The back button's client script
                ' is then cleared before Data_Set, and the clear lasts only if Data_Set and the
                ' commit also succeed, because the Catch restores updclick.
                Data_Update(DB)

                'クライアントサイドにスクリプトを登録
                戻るボタン.OnClientClick = ""

                Data_Set(DB)

                ' The commit is reached only when Data_Update and Data_Set both return without
                ' throwing; any exception from them skips it and goes to the rollback.
                DB.CommitTransaction()

                'クライアントサイドにスクリプトを登録
                JMsgBox("データ登録", "入力したデータを登録しました。")

                戻るボタン.Focus()

            Catch ex As Exception
                'エラー発生時更新フラグを元に戻す
                Array.Copy(updchk, _updateCheckFlags, 9)              '変更前にもどす
                ' After the pre-click flags are restored, element 0, the value the UPDATE sets
                ' into UPDCHK, is blanked before the array is stored in Session("UpdChk").
                _updateCheckFlags(0) = String.Empty
                Session("UpdChk") = _updateCheckFlags
                戻るボタン.OnClientClick = updclick

                ' The rollback runs after the page state has been restored, and it undoes the work
                ' Data_Update and Data_Set did inside the transaction.
                DB.RollbackTransaction()

                'ユーザー情報取得
                Dim strUserIp As String = System.Web.HttpContext.Current.Request.UserHostAddress
                ' The log entry records the client address, the browser name joined to its
                ' version, guserid, the screen name, the method name, and the exception's source
                ' and message, laid out by Common.ErrorLogMessageFormat.
                Dim strBrowser As String = Request.Browser.Browser + Request.Browser.Version

                'エラーログ出力
                Common.LogWrite(String.Format(Common.ErrorLogMessageFormat, strUserIp, strBrowser, guserid, "療養費画", mName,
                                    ex.Source, ex.Message))
                ' mName holds this handler's name obtained through reflection, so the user sees it
                ' as the message title next to the exception text.
                JMsgBox(mName, ex.Message)

            Finally
                '終了処理
                '******************************
                DB.Disconnect()

            End Try
        End If
    End Sub
End Class

' Provides lookup, update and sort helpers over in-memory work tables, plus database reads and
' updates of the 保険者マスタ table. A work table is the 2-D array returned by OBJ_SET, indexed (column,
' row). Its column names come from the FieldLayouts row whose column 0 equals the table name:
' column 1 is a comma-separated name list, and column 3 gives per-column counts. Conditions arrive
' as text such as "TCD = '01' AND DIV = 1". Each method parses that text into a local STR array
' holding the column name, the expected value and the resolved column index, then scans rows until
' every pair matches.
Imports Microsoft.VisualBasic.CallType
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient

Partial Public Class PelneniaTransferCsvExporter

    ''' <summary>
    ''' レコード存在判定
    ''' </summary>
    Public Function Exist(pKbn As Integer, pData As Long, pTable As String, pItem As String, Optional pCond As String = "") As Boolean
        ' pKbn = 1 returns True when a row exists; any other pKbn inverts the test, returning True
        ' only when no row exists.
        Const WHERE_A As String = " Where "
        Dim DR As System.Data.Odbc.OdbcDataReader = Nothing
        Dim wSQL As String = ""
        Exist = False

        ' The statement is built by concatenation, e.g. pItem "HCD", pTable "T", pData 5 gives
        ' "SELECT HCD FROM T Where HCD= 5"; pCond is appended verbatim after AND.
        wSQL = "SELECT " & pItem & " FROM " & pTable & WHERE_A & pItem & "= " & pData
        If pCond <> "" Then wSQL = wSQL & " AND " & pCond
        wSQL = wSQL & ";"

        Try
            DR = Database.ExecuteSql2(wSQL, -1)
            If DR.HasRows = True Then
                DR.Read()
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If

            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If

        Catch ex As Exception
            ' The "Exist2" prefix tells this Long overload apart from the Decimal overload in
            ' wrapped errors.
            Throw New Exception("Exist2 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the query succeeded or threw.
            If DR IsNot Nothing Then DR.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' レコード存在判定
    ''' </summary>
    Public Function Exist(pKbn As Integer, pData As Decimal, pTable As String, pItem As String, Optional pCond As String = "") As Boolean
        Const WHERE_A As String = " Where "
        Dim DR As System.Data.Odbc.OdbcDataReader = Nothing
        Dim wSQL As String = ""
        Exist = False

        ' This overload works the same as the Long one apart from the parameter type and the
        ' "Exist3" error prefix.
        wSQL = "SELECT " & pItem & " FROM " & pTable & WHERE_A & pItem & "= " & pData
        If pCond <> "" Then wSQL = wSQL & " AND " & pCond
        wSQL = wSQL & ";"

        Try
            DR = Database.ExecuteSql2(wSQL, -1)
            If DR.HasRows = True Then
                DR.Read()
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If

            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Exist3 " & ex.Message, ex)
        Finally
            If DR IsNot Nothing Then DR.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' ワーク存在チェック
    ''' </summary>
    ''' <param name="値"></param>
    ''' <param name="テーブル"></param>
    ''' <param name="項目"></param>
    ''' <returns></returns>
    Public Function ワーク有(ByVal 値 As String, ByVal テーブル As String, ByVal 項目 As String, Optional 条件 As String = "") As Boolean

        Dim I As Integer
        Dim J As Integer
        Dim BX As String()
        Dim YY As String()
        Dim Y As Integer
        Dim X As Integer
        Dim STR(10, 3) As String
        Dim TBLDT As Object
        Dim COL As String()
        Dim COLNO As Integer
        Dim HIT_FG As Boolean
        Dim 条件_s As String

        ワーク有 = False
        ' HIT_FG becomes True only when a row matches. The condition is then normalised so that
        ' "and" and "And" separators also split on "AND" below.
        HIT_FG = False

        条件_s = 条件
        条件_s = 条件_s.Replace("and", "AND")
        条件_s = 条件_s.Replace("And", "AND")

        Try

            ' Row 0 of STR holds the key column and value; condition pairs fill rows 1 onward, and
            ' column 2 later receives each column's index.
            STR(0, 0) = 項目
            STR(0, 1) = 値

            ' Y counts filled STR rows including the key row. With 条件 "TCD = '01' AND DIV = 1",
            ' rows 1 and 2 become ("TCD","01") and ("DIV","1") and Y ends at 3. STR has 11 rows,
            ' so more than ten AND parts throw.
            Y = 1
            If 条件 <> "" Then
                BX = Split(条件_s, "AND")
                For I = 0 To BX.Length - 1
                    YY = Split(BX(I), "=")
                    ' Quotes and apostrophes are stripped and the text trimmed, so values compare
                    ' as bare text; every part must contain "=" or YY(1) is out of range.
                    STR(I + 1, 0) = YY(0).Replace("""", "").Replace("'", "").Trim
                    STR(I + 1, 1) = YY(1).Replace("""", "").Replace("'", "").Trim
                    If STR(I + 1, 0) = "HCD" Then
                        Dim cd As Integer = Val(STR(I + 1, 1))
                    End If

                    Y += 1
                Next
            End If

            ' If no layout row names the table, X stays 0 and the first layout is used.
            For I = 0 To FieldLayouts.GetLength(0) - 1
                If FieldLayouts(I, 0) = テーブル Then
                    X = I
                    Exit For
                End If
            Next

            ' Each filled STR row is matched against the layout names after their quotes are
            ' removed. The scan stops at the first STR row with an empty name.
            COL = Split(FieldLayouts(X, 1), ",")
            For J = 0 To STR.GetLength(0) - 1
                If STR(J, 0) = "" Then
                    Exit For
                End If
                For I = 0 To COL.Length - 1
                    COL(I) = COL(I).Replace("""", "")
                    If STR(J, 0) = COL(I) Then
                        ' The column index is stored as text in STR and converted back when used
                        ' as an array index.
                        STR(J, 2) = I
                        Exit For
                    End If
                Next
            Next

            ' A table with no data (Nothing) gives False.
            TBLDT = OBJ_SET(テーブル)
            If TBLDT Is Nothing Then
                ワーク有 = False
                Exit Function
            End If

            ' COLNO starts at 1 for the matched key, and each equal condition adds one. A row
            ' counts as a hit only when COLNO reaches Y, and the first hit ends the scan.
            For I = 0 To TBLDT.GetLength(1) - 1
                If TBLDT(STR(0, 2), I) = STR(0, 1) Then
                    COLNO = 1
                    For J = 1 To Y - 1
                        If TBLDT(STR(J, 2), I) = STR(J, 1) Then
                            COLNO += 1
                        End If
                    Next J

                    If COLNO = Y Then
                        HIT_FG = True
                        Exit For
                    End If
                End If
            Next

            ワーク有 = HIT_FG

        Catch ex As Exception
            Throw New Exception("ワーク有 " & ex.Message, ex)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' ワーク参照
    ''' </summary>
    ''' <param name="テーブル"></param>
    ''' <param name="項目"></param>
    ''' <param name="条件"></param>
    ''' <returns></returns>
    Private Function ワーク参照1(ByVal テーブル As String, ByVal 項目 As String, ByVal 条件 As String, ST_POS As Integer) As String()

        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim BX As String()
        Dim YY As String()
        Dim Y As Integer
        Dim X As Integer
        Dim STR(10, 3) As String
        Dim TBLDT As Object
        Dim COL As String()
        Dim COLNO As Integer
        Dim 項目名 As String = ""
        Dim 項目Pos As Integer
        Dim 項目数 As Integer
        Dim RTN_VAL() As String
        Dim P As Integer = -1

        ReDim RTN_VAL(0)

        Try

            '列項目の位置を保持
            BX = Split(条件, "AND")
            ' Unlike ワーク有, conditions start at STR row 0 and there is no separate key. The split
            ' is on upper-case "AND" only.
            For I = 0 To BX.Length - 1
                YY = Split(BX(I), "=")
                STR(I, 0) = YY(0).Replace("""", "").Replace("'", "").Trim
                STR(I, 1) = YY(1).Replace("""", "").Replace("'", "").Trim
                Y = Y + 1
            Next

            ' Layout lookup and column-index resolution follow the same steps as in ワーク有.
            For I = 0 To FieldLayouts.GetLength(0) - 1
                If FieldLayouts(I, 0) = テーブル Then
                    X = I
                    Exit For
                End If
            Next
            COL = Split(FieldLayouts(X, 1), ",")
            For J = 0 To STR.GetLength(0) - 1
                If STR(J, 0) = "" Then
                    Exit For
                End If
                For I = 0 To COL.Length - 1
                    COL(I) = COL(I).Replace("""", "")
                    If STR(J, 0) = COL(I) Then
                        STR(J, 2) = I
                        Exit For
                    End If
                Next
            Next

            '項目名
            項目名 = 項目.Replace("[]", "01")
            For J = 0 To COL.Length - 1
                If 項目名 = COL(J) Then
                    項目Pos = J
                    BX = Nothing
                    BX = Split(FieldLayouts(X, 3), ",")
                    BX(J) = BX(J).Replace("""", "")
                    項目数 = Integer.Parse(BX(J))
                    Exit For
                End If
            Next

            ' The result has one slot per element. If the item is not found, 項目数 stays 0 and this
            ' gives an empty array. If no row matches, the slots are left as Nothing.
            ReDim RTN_VAL(項目数 - 1)

            TBLDT = OBJ_SET(テーブル)
            If TBLDT Is Nothing Then
                Return RTN_VAL
            End If
            ' The scan starts at ST_POS so callers can skip earlier rows. The first matching row's
            ' columns 項目Pos to 項目Pos+項目数-1 are copied in order.
            For I = ST_POS To TBLDT.GetLength(1) - 1
                COLNO = 0
                For J = 0 To Y - 1
                    If TBLDT(STR(J, 2), I) = STR(J, 1) Then
                        COLNO += 1
                    End If
                Next J

                If COLNO = Y Then
                    P = -1
                    For K = 項目Pos To 項目Pos + 項目数 - 1
                        P += 1
                        RTN_VAL(P) = TBLDT(K, I)
                    Next
                    Return RTN_VAL
                End If
            Next

            Return RTN_VAL

        Catch ex As Exception
            Throw New Exception("ワーク参照1 " & ex.Message, ex)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Returns one column value from the first row at or after ST_POS that matches every condition.
    ''' It returns "" when the table is Nothing or no row matches.
    ''' </summary>
    Private Function ワーク参照2(ByVal テーブル As String, ByVal 項目 As String, ByVal 条件 As String, ST_POS As Integer) As String

        Dim I As Integer
        Dim J As Integer
        Dim BX As String()
        Dim YY As String()
        Dim Y As Integer
        Dim X As Integer
        Dim STR(10, 3) As String
        Dim TBLDT As Object
        Dim COL As String()
        Dim COLNO As Integer
        Dim 項目名 As String = ""
        Dim 項目Pos As Integer

        Dim RTN_VAL As String = ""

        Try

            '列項目の位置を保持

            BX = Split(条件, "AND")
            For I = 0 To BX.Length - 1
                YY = Split(BX(I), "=")
                STR(I, 0) = YY(0).Replace("""", "").Replace("'", "").Trim
                STR(I, 1) = YY(1).Replace("""", "").Replace("'", "").Trim
                Y = Y + 1
            Next

            For I = 0 To FieldLayouts.GetLength(0) - 1
                If FieldLayouts(I, 0) = テーブル Then
                    X = I
                    Exit For
                End If
            Next
            COL = Split(FieldLayouts(X, 1), ",")
            For J = 0 To STR.GetLength(0) - 1
                If STR(J, 0) = "" Then
                    Exit For
                End If
                For I = 0 To COL.Length - 1
                    COL(I) = COL(I).Replace("""", "")
                    If STR(J, 0) = COL(I) Then
                        STR(J, 2) = I
                        Exit For
                    End If
                Next
            Next

            '項目名
            項目名 = 項目
            ' If 項目 names no column, 項目Pos stays 0 and the first column is read.
            For J = 0 To COL.Length - 1
                If 項目名 = COL(J) Then
                    項目Pos = J
                    Exit For
                End If
            Next

            TBLDT = OBJ_SET(テーブル)
            If TBLDT Is Nothing Then
                Return RTN_VAL
            End If
            For I = ST_POS To TBLDT.GetLength(1) - 1
                COLNO = 0
                For J = 0 To Y - 1
                    If TBLDT(STR(J, 2), I) = STR(J, 1) Then
                        COLNO += 1
                    End If
                Next J

                If COLNO = Y Then
                    RTN_VAL = TBLDT(項目Pos, I)
                    Return RTN_VAL
                End If
            Next

            Return RTN_VAL

        Catch ex As Exception
            Throw New Exception("ワーク参照2 " & ex.Message, ex)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Sorts the work table in place by up to six columns, ascending. Empty keys are skipped.
    ''' </summary>
    Public Function SORT_TBL(ByVal テーブル As String, ByVal KEY1 As String, ByVal KEY2 As String, ByVal KEY3 As String, ByVal KEY4 As String, ByVal KEY5 As String, ByVal KEY6 As String) As Boolean

        Dim I As Integer
        Dim TBLDT As Object
        Dim X As Integer
        Dim COL As String()
        Dim wDataTable As New DataTable("wTable")

        SORT_TBL = False

        Try

            TBLDT = OBJ_SET(テーブル)
            For I = 0 To FieldLayouts.GetLength(0) - 1
                If FieldLayouts(I, 0) = テーブル Then
                    X = I
                    Exit For
                End If
            Next

            ' Columns are added without a type, so they hold strings and the sort is textual: "10"
            ' sorts before "9".
            COL = Split(FieldLayouts(X, 1), ",")
            For I = 0 To COL.GetLength(0) - 1
                COL(I) = COL(I).Replace("""", "")
                wDataTable.Columns.Add(COL(I))
            Next

            Dim row As DataRow
            ' Every row on the array's second dimension is copied, including unfilled ones, so
            ' they take part in the sort.
            For I = 0 To TBLDT.getlength(1) - 1
                row = wDataTable.NewRow
                For J = 0 To COL.Length - 1
                    row.Item(COL(J)) = TBLDT(J, I)
                Next
                wDataTable.Rows.Add(row)
            Next
            wDataTable.AcceptChanges()

            Dim dataView As DataView = New DataView(wDataTable)
            Dim SORT_KEY As String = ""
            If KEY1 <> "" Then
                SORT_KEY = SORT_KEY & KEY1 & " ASC "
            End If
            If KEY2 <> "" Then
                SORT_KEY = SORT_KEY & "," & KEY2 & " ASC "
            End If
            If KEY3 <> "" Then
                SORT_KEY = SORT_KEY & "," & KEY3 & " ASC "
            End If
            If KEY4 <> "" Then
                SORT_KEY = SORT_KEY & "," & KEY4 & " ASC "
            End If
            If KEY5 <> "" Then
                SORT_KEY = SORT_KEY & "," & KEY5 & " ASC "
            End If
            If KEY6 <> "" Then
                SORT_KEY = SORT_KEY & "," & KEY6 & " ASC "
            End If

            ' An empty SORT_KEY leaves the view in insertion order.
            dataView.Sort = SORT_KEY

            Dim i2 As Integer = 0
            ' Sorted rows are written back over the same array positions, with DBNull stored as
            ' "".
            For Each rowview As DataRowView In dataView
                For J = 0 To COL.Length - 1
                    If IsDBNull(rowview(COL(J))) = False Then
                        TBLDT(J, i2) = rowview(COL(J))
                    Else
                        TBLDT(J, i2) = ""
                    End If
                Next
                i2 += 1
            Next
            dataView = Nothing

            SORT_TBL = True

        Catch ex As Exception
            Throw New Exception("SORT_TBL " & ex.Message, ex)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Returns True without touching any table.
    ''' </summary>
    Public Function ワーク削除() As Boolean

        ワーク削除 = True

    End Function

    ''' <summary>
    ''' ワーク更新
    ''' </summary>
    ''' <param name="テーブル"></param>
    ''' <param name="項目"></param>
    ''' <param name="値"></param>
    ''' <returns></returns>
    Public Function ワーク更新(ByVal テーブル As String, ByVal 項目 As String, ByVal 条件 As String, ST_POS As Integer, ByVal 値 As Integer) As Boolean

        Dim I As Integer
        Dim J As Integer
        Dim BX As String()
        Dim YY As String()
        Dim Y As Integer
        Dim X As Integer
        Dim STR(10, 3) As String
        Dim TBLDT As Object
        Dim COL As String()
        Dim COLNO As Integer
        Dim 項目名 As String = ""
        Dim 項目Pos As Integer
        ' Fg reports whether a row was updated.
        Dim Fg As Boolean = False


        Try

            '列項目の位置を保持
            BX = Split(条件, "AND")
            For I = 0 To BX.Length - 1
                YY = Split(BX(I), "=")
                STR(I, 0) = YY(0).Replace("""", "").Replace("'", "").Trim
                STR(I, 1) = YY(1).Replace("""", "").Replace("'", "").Trim
                Y = Y + 1
            Next

            For I = 0 To FieldLayouts.GetLength(0) - 1
                If FieldLayouts(I, 0) = テーブル Then
                    X = I
                    Exit For
                End If
            Next
            COL = Split(FieldLayouts(X, 1), ",")
            For J = 0 To STR.GetLength(0) - 1
                If STR(J, 0) = "" Then
                    Exit For
                End If
                For I = 0 To COL.Length - 1
                    COL(I) = COL(I).Replace("""", "")
                    If STR(J, 0) = COL(I) Then
                        STR(J, 2) = I
                        Exit For
                    End If
                Next
            Next

            '項目名
            項目名 = 項目
            For J = 0 To COL.Length - 1
                If 項目名 = COL(J) Then
                    項目Pos = J
                    Exit For
                End If
            Next

            ' If OBJ_SET returns Nothing, GetLength throws, and the error is rethrown with the
            ' ワーク更新 prefix.
            TBLDT = OBJ_SET(テーブル)
            For I = ST_POS To TBLDT.GetLength(1) - 1
                COLNO = 0
                For J = 0 To Y - 1
                    If TBLDT(STR(J, 2), I) = STR(J, 1) Then
                        COLNO += 1
                    End If
                Next J

                ' Only the first matching row at or after ST_POS receives 値.
                If COLNO = Y Then
                    TBLDT(項目Pos, I) = 値
                    Fg = True
                    Exit For
                End If
            Next

            Return Fg

        Catch ex As Exception
            Throw New Exception("ワーク更新 " & ex.Message, ex)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' SEL解除
    ''' </summary>
    ''' <returns></returns>
    Public Function 選択解除() As Boolean

        Dim sql As String = ""
        選択解除 = False

        Try

            sql = ""
            ' Clears SEL on every row of the table, since there is no WHERE clause.
            sql = sql & "UPDATE 保険者マスタ"
            sql = sql & " SET SEL = 0"

            ' True only when ExecuteSql5 returns more than zero, so an empty table gives False.
            If Database.ExecuteSql5(sql, -1) > 0 Then
                選択解除 = True
            End If

        Catch ex As Exception
            Throw New Exception("選択解除エラー " & ex.Message, ex)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' 保険者マスタからデータ取得
    ''' </summary>
    ''' <returns></returns>
    Public Function 保険者マスタ_READ() As Boolean

        ' ReDim discards any earlier contents. Rows are indexed by HCD, so HCD must lie between 0
        ' and 1000, and a repeated HCD overwrites the earlier row.
        ReDim 保険者マスタ(20, 1000)

        Dim sql As String = ""
        Dim data As System.Data.Odbc.OdbcDataReader = Nothing
        Dim ID As Integer = 0
        保険者マスタ_READ = True

        Try

            sql = "SELECT * FROM 保険者マスタ"

            data = Database.ExecuteSql2(sql, -1)
            If data.HasRows = True Then

                While (data.Read())
                    ' Codes are stored zero-padded: TCD 7 becomes "07" and HCD 12 becomes "012".
                    ' Slots not read from the database are filled with 0 or "".
                    ID = data("HCD")
                    保険者マスタ(0, ID) = Decimal.Parse(data("TCD")).ToString("00")
                    保険者マスタ(1, ID) = Decimal.Parse(data("HCD")).ToString("000")
                    保険者マスタ(2, ID) = 0
                    保険者マスタ(3, ID) = 0
                    'データ区分
                    保険者マスタ(4, ID) = data("DIV")
                    保険者マスタ(5, ID) = 0
                    保険者マスタ(6, ID) = data("TNM")
                    保険者マスタ(7, ID) = data("HNM")
                    保険者マスタ(8, ID) = ""
                    保険者マスタ(9, ID) = ""
                    保険者マスタ(10, ID) = ""
                    保険者マスタ(11, ID) = data("SEL")
                    保険者マスタ(12, ID) = 0
                    保険者マスタ(13, ID) = 0
                    保険者マスタ(14, ID) = 0
                    ' OLDHCD and NEWHCD are copied only when not null; otherwise their slots stay
                    ' Nothing.
                    If IsDBNull(data("OLDHCD")) = False Then
                        保険者マスタ(15, ID) = data("OLDHCD")
                    End If
                    If IsDBNull(data("NEWHCD")) = False Then
                        保険者マスタ(16, ID) = data("NEWHCD")
                    End If

                End While

            End If

        Catch ex As Exception
            ' The result stays True unless an exception is rethrown here.
            Throw New Exception("保険者マスタ取得エラー " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If data IsNot Nothing Then data.Dispose()
        End Try

    End Function

End Class

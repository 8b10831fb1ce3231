' Copies summary rows for one prefecture and insurer from the 食事差額 and 高介合算 tables into the 分解ファイル
' breakdown table, inserting one row per source row. Each method follows the same path: it builds
' a select over an inclusive TUKI range and a DIV value, opens a reader through
' _database.ExecuteSql2, and builds and runs an insert through _database.ExecuteSql for every row
' read. The 食事差額 methods write report code 2 with breakdown codes 9, 10 and 11, and the 高介合算
' methods write report code 7 with breakdown codes 0 and 1. Every filter reads PrefectureNumber
' and InsurerNumber from the class, so both must be set before any call. Each method returns True
' or throws, and inserts already run before a failure are not undone here.
Option Strict Off
Imports Microsoft.VisualBasic

Partial Public Class ClsKousin集計

    ''' <summary>
    ''' Writes breakdown code 9 rows, the only category here that takes its business code and
    ''' default label from 地単事業設定. gS_TUKI and gE_TUKI bound TUKI inclusively, gDIV both filters the
    ''' source and fills 被保CD, and a non-empty g内訳NM replaces the default label.
    ''' </summary>
    Public Function 食事差額分09(ByVal gS_TUKI As String, ByVal gE_TUKI As String,
                       ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        食事差額分09 = False

        Dim strSQL As String


        strSQL = ""
        strSQL = strSQL & "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.T91 as tb1_T91"
        strSQL = strSQL & ",tb1.T92 as tb1_T92"
        strSQL = strSQL & ",tb1.T94 as tb1_T94"
        strSQL = strSQL & ",tb1.T95 as tb1_T95"
        strSQL = strSQL & ",tb1.T96 as tb1_T96"
        strSQL = strSQL & " from 食事差額 as tb1"
        ' The TUKI bounds are quoted with any apostrophes doubled, while gDIV is an Integer and
        ' goes in unquoted. Nothing is deleted from 分解ファイル first, so repeating a call over the
        ' same range inserts the rows again unless the table rejects them.
        strSQL = strSQL & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"

        Try
            dr = _database.ExecuteSql2(strSQL, -1)
            ' When no row matches, nothing is inserted and the method still returns True.
            If dr.HasRows = True Then
                While dr.Read = True

                    Dim PNO As Decimal
                    ' PNO is the 地単事業設定 NO used by both lookups below, and it equals the 事業NO
                    ' written for this category.
                    PNO = 9

                    strSQL = "insert into 分解ファイル("
                    strSQL = strSQL & "  NENDO"
                    strSQL = strSQL & " ,TUKI"
                    strSQL = strSQL & " ,TUKI_S"
                    strSQL = strSQL & " ,TCD"
                    strSQL = strSQL & " ,HCD"
                    strSQL = strSQL & " ,帳票CD"
                    strSQL = strSQL & " ,被保CD"
                    strSQL = strSQL & " ,内訳CD"
                    strSQL = strSQL & " ,内訳NM"
                    strSQL = strSQL & " ,事業NO"
                    strSQL = strSQL & " ,事業CD"
                    strSQL = strSQL & " ,件数"
                    strSQL = strSQL & " ,日数"
                    strSQL = strSQL & " ,費用額"
                    strSQL = strSQL & " ,保険者負担"
                    strSQL = strSQL & " ,一部負担"
                    strSQL = strSQL & " ,他法負担"
                    strSQL = strSQL & ")"
                    strSQL = strSQL & " values("
                    ' Values must stay in the same order and count as the column list above, or
                    ' amounts shift into the wrong columns or the insert fails.
                    strSQL = strSQL & " " & "'" & dr.Item("tb1_NENDO") & "'"
                    strSQL = strSQL & "," & "'" & dr.Item("tb1_TUKI") & "'"
                    ' TUKI_S comes from each row's own TUKI rather than from the range parameters,
                    ' so rows from different months get different offsets.
                    strSQL = strSQL & "," & "'" & DateAdd("m", -2, dr.Item("tb1_TUKI")) & "'"
                    strSQL = strSQL & "," & dr.Item("tb1_TCD")
                    strSQL = strSQL & "," & dr.Item("tb1_HCD")
                    ' Report code 2 marks rows from 食事差額. The 高介合算 methods write 7.
                    strSQL = strSQL & "," & 2
                    ' Writing gDIV here means every inserted row carries the DIV value it was
                    ' selected by.
                    strSQL = strSQL & "," & gDIV
                    strSQL = strSQL & "," & 9
                    ' If() evaluates only the chosen branch, so the 地単事業設定 lookup runs only when
                    ' no label was passed. Because VB string comparison treats Nothing as "", a
                    ' Nothing label also falls back to the prefix plus the 事業名 for NO 9 and the
                    ' row's NENDO, TCD and HCD, with apostrophes doubled.
                    strSQL = strSQL & "," & "'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "差額支給分　－　" & Replace(Refer("地単事業設定", "事業名", "NO = " & PNO & " And NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), ""), "'", "''")) & "'"
                    strSQL = strSQL & "," & 9
                    ' 事業CD comes from the same 地単事業設定 condition as the label and is inserted
                    ' unquoted.
                    strSQL = strSQL & "," & Refer2("地単事業設定", "CD", "NO = " & PNO & " And NENDO = '" & dr.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & dr.Item("tb1_TCD") & " And " & "HCD" & " = " & dr.Item("tb1_HCD"), "")
                    ' The amounts map T91 to 件数, T92 to 日数, T94 to T96 to the three burden
                    ' columns, and a fixed 0 to 費用額. T93 is never selected.
                    strSQL = strSQL & "," & dr.Item("tb1_T91")
                    strSQL = strSQL & "," & dr.Item("tb1_T92")
                    strSQL = strSQL & "," & 0
                    strSQL = strSQL & "," & dr.Item("tb1_T94")
                    strSQL = strSQL & "," & dr.Item("tb1_T95")
                    strSQL = strSQL & "," & dr.Item("tb1_T96")
                    strSQL = strSQL & ");"

                    ' Each insert runs as soon as it is built, while the reader over the source
                    ' rows is still open.
                    _database.ExecuteSql(strSQL, -1)


                End While
            End If

            Return True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so callers can tell which category failed.
            Throw New Exception("食事差額分09 " & ex.Message, ex)
        Finally
            ' dr is still Nothing if ExecuteSql2 threw, which is why it is checked before
            ' disposal. Otherwise the reader is disposed on both success and failure.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Writes breakdown code 10 rows from the T10x columns of 食事差額. Unlike code 9, it does no
    ''' settings lookup, uses a fixed default label, and writes 0 for both 事業NO and 事業CD.
    ''' </summary>
    Public Function 食事差額分10(ByVal gS_TUKI As String, ByVal gE_TUKI As String,
                       ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        食事差額分10 = False

        Dim strSQL As String


        strSQL = ""
        strSQL = strSQL & "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.T101 as tb1_T101"
        strSQL = strSQL & ",tb1.T102 as tb1_T102"
        strSQL = strSQL & ",tb1.T104 as tb1_T104"
        strSQL = strSQL & ",tb1.T105 as tb1_T105"
        strSQL = strSQL & ",tb1.T106 as tb1_T106"
        strSQL = strSQL & " from 食事差額 as tb1"
        ' Same filter as the code 9 method, so both read the same source rows and each writes its
        ' own breakdown row for each of them.
        strSQL = strSQL & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"

        Try
            dr = _database.ExecuteSql2(strSQL, -1)
            If dr.HasRows = True Then
                While dr.Read = True

                    strSQL = "insert into 分解ファイル("
                    strSQL = strSQL & "  NENDO"
                    strSQL = strSQL & " ,TUKI"
                    strSQL = strSQL & " ,TUKI_S"
                    strSQL = strSQL & " ,TCD"
                    strSQL = strSQL & " ,HCD"
                    strSQL = strSQL & " ,帳票CD"
                    strSQL = strSQL & " ,被保CD"
                    strSQL = strSQL & " ,内訳CD"
                    strSQL = strSQL & " ,内訳NM"
                    strSQL = strSQL & " ,事業NO"
                    strSQL = strSQL & " ,事業CD"
                    strSQL = strSQL & " ,件数"
                    strSQL = strSQL & " ,日数"
                    strSQL = strSQL & " ,費用額"
                    strSQL = strSQL & " ,保険者負担"
                    strSQL = strSQL & " ,一部負担"
                    strSQL = strSQL & " ,他法負担"
                    strSQL = strSQL & ")"
                    strSQL = strSQL & " values("
                    strSQL = strSQL & " " & "'" & dr.Item("tb1_NENDO") & "'"
                    strSQL = strSQL & "," & "'" & dr.Item("tb1_TUKI") & "'"
                    strSQL = strSQL & "," & "'" & DateAdd("m", -2, dr.Item("tb1_TUKI")) & "'"
                    strSQL = strSQL & "," & dr.Item("tb1_TCD")
                    strSQL = strSQL & "," & dr.Item("tb1_HCD")
                    strSQL = strSQL & "," & 2
                    strSQL = strSQL & "," & gDIV
                    ' Breakdown code 10 with the fixed label below. No PNO is needed because
                    ' nothing is looked up.
                    strSQL = strSQL & "," & 10
                    strSQL = strSQL & "," & "'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "差額支給分　－　一般") & "'"
                    ' 事業NO and 事業CD are both 0 for this category.
                    strSQL = strSQL & "," & 0
                    strSQL = strSQL & "," & 0
                    ' The mapping mirrors code 9 shifted to the T10x columns: T101 to 件数, T102 to
                    ' 日数, 0 to 費用額, and T104 to T106 to the burden columns. T103 is never
                    ' selected.
                    strSQL = strSQL & "," & dr.Item("tb1_T101")
                    strSQL = strSQL & "," & dr.Item("tb1_T102")
                    strSQL = strSQL & "," & 0
                    strSQL = strSQL & "," & dr.Item("tb1_T104")
                    strSQL = strSQL & "," & dr.Item("tb1_T105")
                    strSQL = strSQL & "," & dr.Item("tb1_T106")
                    strSQL = strSQL & ");"

                    ' One insert per source row, run while the reader is open.
                    _database.ExecuteSql(strSQL, -1)


                End While
            End If

            Return True
        Catch ex As Exception
            ' The prefix names this method so a failure can be told apart from the other
            ' categories.
            Throw New Exception("食事差額分10 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Writes breakdown code 11 reduction rows. Only the three 減免額 columns receive amounts, and
    ''' every other amount column in 分解ファイル is left out of the insert.
    ''' </summary>
    Public Function 食事差額分11(ByVal gS_TUKI As String, ByVal gE_TUKI As String,
                       ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        食事差額分11 = False

        Dim strSQL As String

        strSQL = ""
        strSQL = strSQL & "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.T121 as tb1_T121"
        strSQL = strSQL & ",tb1.T131 as tb1_T131"
        strSQL = strSQL & ",tb1.T141 as tb1_T141"
        strSQL = strSQL & " from 食事差額 as tb1"
        ' Same 食事差額 filter as codes 9 and 10, but only T121, T131 and T141 are read.
        strSQL = strSQL & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"

        Try
            dr = _database.ExecuteSql2(strSQL, -1)
            If dr.HasRows = True Then
                While dr.Read = True

                    strSQL = "insert into 分解ファイル("
                    strSQL = strSQL & "  NENDO"
                    strSQL = strSQL & " ,TUKI"
                    strSQL = strSQL & " ,TUKI_S"
                    strSQL = strSQL & " ,TCD"
                    strSQL = strSQL & " ,HCD"
                    strSQL = strSQL & " ,帳票CD"
                    strSQL = strSQL & " ,被保CD"
                    strSQL = strSQL & " ,内訳CD"
                    strSQL = strSQL & " ,内訳NM"
                    strSQL = strSQL & " ,事業NO"
                    strSQL = strSQL & " ,事業CD"
                    ' This insert names a different set of amount columns from codes 9 and 10, so
                    ' its values list has three amounts instead of six.
                    strSQL = strSQL & " ,減免額１"
                    strSQL = strSQL & " ,減免額２"
                    strSQL = strSQL & " ,減免額３"
                    strSQL = strSQL & ")"
                    strSQL = strSQL & " values("
                    strSQL = strSQL & " " & "'" & dr.Item("tb1_NENDO") & "'"
                    strSQL = strSQL & "," & "'" & dr.Item("tb1_TUKI") & "'"
                    ' The reduction row dates TUKI_S two months before TUKI, as the other
                    ' categories do. A June TUKI gives an April TUKI_S. A day past the end of
                    ' the target month moves to that month's last day, so the 30th of April becomes
                    ' the last day of February.
                    strSQL = strSQL & "," & "'" & DateAdd("m", -2, dr.Item("tb1_TUKI")) & "'"
                    strSQL = strSQL & "," & dr.Item("tb1_TCD")
                    strSQL = strSQL & "," & dr.Item("tb1_HCD")
                    strSQL = strSQL & "," & 2
                    strSQL = strSQL & "," & gDIV
                    ' Breakdown code 11 under report code 2, with 0 for 事業NO and 事業CD.
                    strSQL = strSQL & "," & 11
                    strSQL = strSQL & "," & "'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "減　免　額") & "'"
                    strSQL = strSQL & "," & 0
                    strSQL = strSQL & "," & 0
                    ' T121 goes to 減免額１, T131 to 減免額２ and T141 to 減免額３, in the same order as the
                    ' column list.
                    strSQL = strSQL & "," & dr.Item("tb1_T121")
                    strSQL = strSQL & "," & dr.Item("tb1_T131")
                    strSQL = strSQL & "," & dr.Item("tb1_T141")
                    strSQL = strSQL & ");"

                    ' Inserted per row while the reader is open. A failure here throws with this
                    ' method's name.
                    _database.ExecuteSql(strSQL, -1)


                End While
            End If

            Return True
        Catch ex As Exception
            Throw New Exception("食事差額分11 " & ex.Message, ex)
        Finally
            ' Disposes the reader whether the loop finished or threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Writes breakdown code 0 rows from 高介合算 under report code 7, carrying the 支払義務, 支払済 and 徴収金
    ''' amounts.
    ''' </summary>
    Public Function 高介合算分00(ByVal gS_TUKI As String, ByVal gE_TUKI As String,
                       ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        高介合算分00 = False

        Dim strSQL As String

        strSQL = ""
        strSQL = strSQL & "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.T151 as tb1_T151"
        strSQL = strSQL & ",tb1.T152 as tb1_T152"
        strSQL = strSQL & ",tb1.T153 as tb1_T153"
        strSQL = strSQL & " from 高介合算 as tb1"
        ' Same range, prefecture, insurer and DIV filter as the 食事差額 methods, applied to 高介合算.
        strSQL = strSQL & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"

        Try
            dr = _database.ExecuteSql2(strSQL, -1)
            If dr.HasRows = True Then
                While dr.Read = True

                    strSQL = "insert into 分解ファイル("
                    strSQL = strSQL & "  NENDO"
                    strSQL = strSQL & " ,TUKI"
                    strSQL = strSQL & " ,TUKI_S"
                    strSQL = strSQL & " ,TCD"
                    strSQL = strSQL & " ,HCD"
                    strSQL = strSQL & " ,帳票CD"
                    strSQL = strSQL & " ,被保CD"
                    strSQL = strSQL & " ,内訳CD"
                    strSQL = strSQL & " ,内訳NM"
                    strSQL = strSQL & " ,事業NO"
                    strSQL = strSQL & " ,事業CD"
                    ' The three amount columns here are specific to report code 7 and do not
                    ' appear in the 食事差額 inserts.
                    strSQL = strSQL & " ,支払義務"
                    strSQL = strSQL & " ,支払済"
                    strSQL = strSQL & " ,徴収金"
                    strSQL = strSQL & ")"
                    strSQL = strSQL & " values("
                    strSQL = strSQL & " " & "'" & dr.Item("tb1_NENDO") & "'"
                    strSQL = strSQL & "," & "'" & dr.Item("tb1_TUKI") & "'"
                    strSQL = strSQL & "," & "'" & DateAdd("m", -2, dr.Item("tb1_TUKI")) & "'"
                    strSQL = strSQL & "," & dr.Item("tb1_TCD")
                    strSQL = strSQL & "," & dr.Item("tb1_HCD")
                    ' Report code 7 marks rows from 高介合算.
                    strSQL = strSQL & "," & 7
                    strSQL = strSQL & "," & gDIV
                    ' Breakdown code 0 pairs with the default total label below. 高介合算分01 writes 1
                    ' from the same source rows.
                    strSQL = strSQL & "," & 0
                    strSQL = strSQL & "," & "'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "合　　　計") & "'"
                    strSQL = strSQL & "," & 0
                    strSQL = strSQL & "," & 0
                    ' T151 goes to 支払義務, T152 to 支払済 and T153 to 徴収金.
                    strSQL = strSQL & "," & dr.Item("tb1_T151")
                    strSQL = strSQL & "," & dr.Item("tb1_T152")
                    strSQL = strSQL & "," & dr.Item("tb1_T153")
                    strSQL = strSQL & ");"

                    ' One insert per source row, run while the reader is open.
                    _database.ExecuteSql(strSQL, -1)


                End While
            End If

            Return True
        Catch ex As Exception
            ' The prefix identifies this method in the rethrown message, and the original is kept
            ' as the inner exception.
            Throw New Exception("高介合算分00 " & ex.Message, ex)
        Finally
            ' The reader is disposed on every exit, including when the select itself failed and dr
            ' stayed Nothing.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Writes breakdown code 1 rows from 高介合算. It uses the same filter as code 0 but reads T11 to
    ''' T13, so calling both methods gives two breakdown rows per source row.
    ''' </summary>
    Public Function 高介合算分01(ByVal gS_TUKI As String, ByVal gE_TUKI As String,
                       ByVal gDIV As Integer, ByVal g内訳NM As String) As Boolean

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        高介合算分01 = False

        Dim strSQL As String

        strSQL = ""
        strSQL = strSQL & "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.T11 as tb1_T11"
        strSQL = strSQL & ",tb1.T12 as tb1_T12"
        strSQL = strSQL & ",tb1.T13 as tb1_T13"
        strSQL = strSQL & " from 高介合算 as tb1"
        ' Identical filter to 高介合算分00, so both methods read the same rows.
        strSQL = strSQL & "  where tb1.TUKI between '" & Replace(gS_TUKI, "'", "''") & "' and '" & Replace(gE_TUKI, "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & " and tb1.DIV = " & gDIV & ";"

        Try
            dr = _database.ExecuteSql2(strSQL, -1)
            If dr.HasRows = True Then
                While dr.Read = True

                    strSQL = "insert into 分解ファイル("
                    strSQL = strSQL & "  NENDO"
                    strSQL = strSQL & " ,TUKI"
                    strSQL = strSQL & " ,TUKI_S"
                    strSQL = strSQL & " ,TCD"
                    strSQL = strSQL & " ,HCD"
                    strSQL = strSQL & " ,帳票CD"
                    strSQL = strSQL & " ,被保CD"
                    strSQL = strSQL & " ,内訳CD"
                    strSQL = strSQL & " ,内訳NM"
                    strSQL = strSQL & " ,事業NO"
                    strSQL = strSQL & " ,事業CD"
                    strSQL = strSQL & " ,支払義務"
                    strSQL = strSQL & " ,支払済"
                    strSQL = strSQL & " ,徴収金"
                    strSQL = strSQL & ")"
                    strSQL = strSQL & " values("
                    strSQL = strSQL & " " & "'" & dr.Item("tb1_NENDO") & "'"
                    strSQL = strSQL & "," & "'" & dr.Item("tb1_TUKI") & "'"
                    strSQL = strSQL & "," & "'" & DateAdd("m", -2, dr.Item("tb1_TUKI")) & "'"
                    strSQL = strSQL & "," & dr.Item("tb1_TCD")
                    strSQL = strSQL & "," & dr.Item("tb1_HCD")
                    strSQL = strSQL & "," & 7
                    strSQL = strSQL & "," & gDIV
                    ' Breakdown code 1, with the fixed label below unless g内訳NM is given.
                    strSQL = strSQL & "," & 1
                    strSQL = strSQL & "," & "'" & If(g内訳NM <> "", Replace(g内訳NM, "'", "''"), "一　般　分") & "'"
                    ' 事業NO and 事業CD are 0, as in every category except 9.
                    strSQL = strSQL & "," & 0
                    strSQL = strSQL & "," & 0
                    ' T11 goes to 支払義務, T12 to 支払済 and T13 to 徴収金.
                    strSQL = strSQL & "," & dr.Item("tb1_T11")
                    strSQL = strSQL & "," & dr.Item("tb1_T12")
                    strSQL = strSQL & "," & dr.Item("tb1_T13")
                    strSQL = strSQL & ");"

                    ' Each row is inserted immediately, and earlier inserts remain if a later one
                    ' throws.
                    _database.ExecuteSql(strSQL, -1)


                End While
            End If

            Return True
        Catch ex As Exception
            ' The rethrown message starts with this method's name.
            Throw New Exception("高介合算分01 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

End Class

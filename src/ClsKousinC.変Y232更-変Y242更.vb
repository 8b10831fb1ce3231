Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.VisualBasic

Partial Public Class ClsKousinC

    ''' <summary>
    ''' Recomputes the derived columns of each 様式Y22 row with DIV = 5 that the filter selects, and
    ''' writes them back one row at a time. Ten input columns are read from the joined row and six
    ''' values, A to F, are derived from them. Each Y24xx column becomes the sum of the matching
    ''' Y22xx and Y23xx values. The method either returns True or throws, so callers detect failure
    ''' by the exception, not by the result.
    ''' </summary>
    Public Function 変Y232更(gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 returned a reader
        ' before something threw.
        Dim dr As OdbcDataReader = Nothing
        Dim retValue As Boolean = False
        Dim strSQL As String
        Dim strSQL2 As String

        ' The select includes the PKSEQ of every joined table and all the Y22xx, Y23xx and Y24xx
        ' columns. The loop reads only tb1_PKSEQ and ten inputs: Y2207, Y2208, Y2210, Y2211,
        ' Y2212, Y2307, Y2308, Y2310, Y2311 and Y2312. The derived columns among the selected ones
        ' are then overwritten by the UPDATE.
        strSQL = "select "

        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb2.PKSEQ as tb2_PKSEQ"
        strSQL &= ",tb3.PKSEQ as tb3_PKSEQ"
        strSQL &= ",tb4.PKSEQ as tb4_PKSEQ"

        strSQL &= ",tb1.年度 as tb1_年度"
        strSQL &= ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL &= ",tb1.保険者番号 as tb1_保険者番号"
        strSQL &= ",tb1.Y2207 as tb1_Y2207"
        strSQL &= ",tb1.Y2208 as tb1_Y2208"
        strSQL &= ",tb1.Y2209 as tb1_Y2209"
        strSQL &= ",tb1.Y2210 as tb1_Y2210"
        strSQL &= ",tb1.Y2211 as tb1_Y2211"
        strSQL &= ",tb1.Y2212 as tb1_Y2212"
        strSQL &= ",tb1.Y2216 as tb1_Y2216"
        strSQL &= ",tb1.Y2217 as tb1_Y2217"
        strSQL &= ",tb1.Y2307 as tb1_Y2307"
        strSQL &= ",tb1.Y2308 as tb1_Y2308"
        strSQL &= ",tb1.Y2309 as tb1_Y2309"
        strSQL &= ",tb1.Y2310 as tb1_Y2310"
        strSQL &= ",tb1.Y2311 as tb1_Y2311"
        strSQL &= ",tb1.Y2312 as tb1_Y2312"
        strSQL &= ",tb1.Y2316 as tb1_Y2316"
        strSQL &= ",tb1.Y2317 as tb1_Y2317"
        strSQL &= ",tb1.Y2407 as tb1_Y2407"
        strSQL &= ",tb1.Y2408 as tb1_Y2408"
        strSQL &= ",tb1.Y2409 as tb1_Y2409"
        strSQL &= ",tb1.Y2410 as tb1_Y2410"
        strSQL &= ",tb1.Y2411 as tb1_Y2411"
        strSQL &= ",tb1.Y2412 as tb1_Y2412"
        strSQL &= ",tb1.Y2416 as tb1_Y2416"
        strSQL &= ",tb1.Y2417 as tb1_Y2417"

        strSQL &= " from 様式Y22 as tb1"
        ' The three inner joins keep a 様式Y22 row only when 様式Y11, 様式Y12 and 様式Y21 each have a row
        ' with the same year, prefecture, insurer and DIV. A row missing from any of them is
        ' neither selected nor updated.
        strSQL &= " inner join 様式Y11 as tb2 on tb1.年度 =  tb2.年度 and tb1.都道府県番号 =  tb2.都道府県番号 and tb1.保険者番号 =  tb2.保険者番号 and tb1.DIV =  tb2.DIV"
        strSQL &= " inner join 様式Y12 as tb3 on tb1.年度 =  tb3.年度 and tb1.都道府県番号 =  tb3.都道府県番号 and tb1.保険者番号 =  tb3.保険者番号 and tb1.DIV =  tb3.DIV"
        strSQL &= " inner join 様式Y21 as tb4 on tb1.年度 =  tb4.年度 and tb1.都道府県番号 =  tb4.都道府県番号 and tb1.保険者番号 =  tb4.保険者番号 and tb1.DIV =  tb4.DIV"
        ' FiscalYear goes in as a quoted literal and PrefectureNumber as a bare number, both in
        ' their default string form.
        strSQL &= "  where tb1.年度 =  '" & FiscalYear & "' "
        strSQL &= " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString
        strSQL &= " and  tb1.年度 = tb2.年度 "
        strSQL &= " and  tb1.都道府県番号 = tb2.都道府県番号 "
        strSQL &= " and  tb1.保険者番号 = tb2.保険者番号 "
        strSQL &= " and  tb1.年度 = tb3.年度 "
        strSQL &= " and  tb1.都道府県番号 = tb3.都道府県番号 "
        strSQL &= " and  tb1.保険者番号 = tb3.保険者番号 "
        strSQL &= " and  tb1.年度 = tb4.年度 "
        strSQL &= " and  tb1.都道府県番号 = tb4.都道府県番号 "
        strSQL &= " and  tb1.保険者番号 = tb4.保険者番号 "
        ' gikbn1 is written into the SQL as a number, so the database picks the mode. 0 keeps only
        ' the insurer InsurerNumber, and 1 keeps each insurer whose 保険者マスタ row has SEL = 1. Any
        ' other value keeps no row, and the method still ends with True.
        strSQL &= "  and  (( " & gikbn1.ToString & " = 0   and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")  or  ( " & gikbn1.ToString & "= 1  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1))"
        ' The DIV = 5 filter is what separates this method from 変Y242更, which runs the same steps
        ' on DIV = 4 with 8/10 in place of 7/10.
        strSQL &= "  and  tb1.DIV = 5 "
        strSQL &= " and  tb1.DIV = tb2.DIV "
        strSQL &= " and  tb1.DIV = tb3.DIV "
        strSQL &= " and  tb1.DIV = tb4.DIV"

        Try

            dr = _database.ExecuteSql2(strSQL)
            ' With no rows, the loop is skipped and retValue still becomes True.
            If dr.HasRows = True Then
                Do While dr.Read

                    ' Each column converts to Decimal implicitly under Option Strict Off. A NULL
                    ' value makes that conversion throw, which ends the method with a wrapped
                    ' exception after the UPDATEs for earlier rows have already been sent.
                    Dim rY2207 As Decimal = dr("tb1_Y2207")
                    Dim rY2208 As Decimal = dr("tb1_Y2208")
                    Dim rY2210 As Decimal = dr("tb1_Y2210")
                    Dim rY2211 As Decimal = dr("tb1_Y2211")
                    Dim rY2212 As Decimal = dr("tb1_Y2212")

                    Dim rY2307 As Decimal = dr("tb1_Y2307")
                    Dim rY2308 As Decimal = dr("tb1_Y2308")
                    Dim rY2310 As Decimal = dr("tb1_Y2310")
                    Dim rY2311 As Decimal = dr("tb1_Y2311")
                    Dim rY2312 As Decimal = dr("tb1_Y2312")

                    '【(7/10+113/1000)】
                    '整数未満四捨五入

                    Dim A As Decimal
                    Dim B As Decimal
                    Dim C As Decimal

                    Dim D As Decimal
                    Dim E As Decimal
                    Dim F As Decimal

                    '【Y2209】 ＝ 【Y2207】－【Y2208】－【Y2210】－【Y2211】
                    A = rY2207 - rY2208 - rY2210 - rY2211

                    '【Y2216】 ＝ 【Y2207】－【Y2210】 
                    B = rY2207 - rY2210

                    '【Y2217】 ＝ ROUND(  (【Y2216】*7/10) + (【Y2216】*113/1000) ,0)  
                    C = _commonHelper.Round(((B * 7 / 10) + (B * 113 / 1000)), 0, enmRoundType.ROUND_DOWN)

                    '【Y2309】 ＝ 【Y2307】－【Y2308】－【Y2310】－【Y2311】
                    D = rY2307 - rY2308 - rY2310 - rY2311

                    '【Y2316】 ＝ 【Y2307】－【Y2310】
                    E = rY2307 - rY2310

                    '【Y2317】 ＝ 【Y2308】＋【Y2312】 
                    F = rY2308 + rY2312

                    ' Example: Y2207 = 10,000, Y2208 = 2,000, Y2210 = 1,000 and Y2211 = 500 give A
                    ' = 6,500 and B = 9,000. C is then 9,000 × 7/10 + 9,000 × 113/1000 = 6,300 +
                    ' 1,017 = 7,317. With B = 9,001, the sum passed to _commonHelper.Round (0
                    ' digits, ROUND_DOWN) is 7,317.813. Values enter the SQL in their default
                    ' string form.
                    strSQL2 = "UPDATE 様式Y22 SET "
                    strSQL2 &= " Y2209 =  " & A
                    strSQL2 &= ",Y2216 =  " & B
                    strSQL2 &= ",Y2217 =  " & C
                    strSQL2 &= ",Y2309 =  " & D
                    strSQL2 &= ",Y2316 =  " & E
                    strSQL2 &= ",Y2317 =  " & F
                    ' The Y24xx columns combine the two halves. Inputs are added as read, for
                    ' example Y2407 = Y2207 + Y2307, and derived values add the matching pair, for
                    ' example Y2409 = A + D and Y2416 = B + E.
                    strSQL2 &= ",Y2407 =  " & (rY2207 + rY2307)
                    strSQL2 &= ",Y2408 =  " & (rY2208 + rY2308)
                    strSQL2 &= ",Y2409 =  " & (A + D)
                    strSQL2 &= ",Y2410 =  " & (rY2210 + rY2310)
                    strSQL2 &= ",Y2411 =  " & (rY2211 + rY2311)
                    strSQL2 &= ",Y2412 =  " & (rY2212 + rY2312)
                    strSQL2 &= ",Y2416 =  " & (B + E)
                    ' Y2417 adds the rounded C to F, and F is a plain sum with no rate. Y2217 and
                    ' Y2317 therefore follow different rules, and a change to one does not carry
                    ' over to the other.
                    strSQL2 &= ",Y2417 =  " & (C + F)

                    '更新キー項目
                    strSQL2 &= " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' The UPDATE is keyed by the PKSEQ read from this row and is issued while the
                    ' reader is still open, so rows already updated stay updated if a later row
                    ' fails. 変Y3更 later reads Y2416, Y2417 and Y2412 for DIV = 5 from 様式Y22, so it
                    ' sees these values only if this method ran first.
                    _database.ExecuteSql(strSQL2)

                Loop
            End If

            ' This line is reached only when every row was processed. The Catch block rethrows, so
            ' False is never returned.
            retValue = True

        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' InnerException.
            Throw New Exception("変Y232更 " & ex.Message, ex)
        Finally

            ' This runs on success and failure alike, so the reader is closed even when an UPDATE
            ' threw.
            If dr IsNot Nothing Then dr.Dispose()

        End Try

        Return retValue

    End Function

    ''' <summary>
    ''' Runs the same steps as 変Y232更 on the DIV = 4 rows, using the Y2217 rate 8/10 + 113/1000 =
    ''' 0.913 in place of 0.813. Example: B = 9,000 gives 7,200 + 1,017 = 8,217 before rounding. The
    ''' values written for Y2416, Y2417 and Y2412 are what 変Y3更 reads for its DIV = 4 category.
    ''' </summary>
    Public Function 変Y242更(gikbn1 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim retValue As Boolean = False
        Dim strSQL As String
        Dim strSQL2 As String

        strSQL = "select "

        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb2.PKSEQ as tb2_PKSEQ"
        strSQL &= ",tb3.PKSEQ as tb3_PKSEQ"
        strSQL &= ",tb4.PKSEQ as tb4_PKSEQ"

        strSQL &= ",tb1.年度 as tb1_年度"
        strSQL &= ",tb1.都道府県番号 as tb1_都道府県番号"
        strSQL &= ",tb1.保険者番号 as tb1_保険者番号"
        strSQL &= ",tb1.Y2207 as tb1_Y2207"
        strSQL &= ",tb1.Y2208 as tb1_Y2208"
        strSQL &= ",tb1.Y2209 as tb1_Y2209"
        strSQL &= ",tb1.Y2210 as tb1_Y2210"
        strSQL &= ",tb1.Y2211 as tb1_Y2211"
        strSQL &= ",tb1.Y2212 as tb1_Y2212"
        strSQL &= ",tb1.Y2216 as tb1_Y2216"
        strSQL &= ",tb1.Y2217 as tb1_Y2217"
        strSQL &= ",tb1.Y2307 as tb1_Y2307"
        strSQL &= ",tb1.Y2308 as tb1_Y2308"
        strSQL &= ",tb1.Y2309 as tb1_Y2309"
        strSQL &= ",tb1.Y2310 as tb1_Y2310"
        strSQL &= ",tb1.Y2311 as tb1_Y2311"
        strSQL &= ",tb1.Y2312 as tb1_Y2312"
        strSQL &= ",tb1.Y2316 as tb1_Y2316"
        strSQL &= ",tb1.Y2317 as tb1_Y2317"
        strSQL &= ",tb1.Y2407 as tb1_Y2407"
        strSQL &= ",tb1.Y2408 as tb1_Y2408"
        strSQL &= ",tb1.Y2409 as tb1_Y2409"
        strSQL &= ",tb1.Y2410 as tb1_Y2410"
        strSQL &= ",tb1.Y2411 as tb1_Y2411"
        strSQL &= ",tb1.Y2412 as tb1_Y2412"
        strSQL &= ",tb1.Y2416 as tb1_Y2416"
        strSQL &= ",tb1.Y2417 as tb1_Y2417"

        strSQL &= " from 様式Y22 as tb1"
        strSQL &= " inner join 様式Y11 as tb2 on tb1.年度 =  tb2.年度 and tb1.都道府県番号 =  tb2.都道府県番号 and tb1.保険者番号 =  tb2.保険者番号 and tb1.DIV =  tb2.DIV"
        strSQL &= " inner join 様式Y12 as tb3 on tb1.年度 =  tb3.年度 and tb1.都道府県番号 =  tb3.都道府県番号 and tb1.保険者番号 =  tb3.保険者番号 and tb1.DIV =  tb3.DIV"
        strSQL &= " inner join 様式Y21 as tb4 on tb1.年度 =  tb4.年度 and tb1.都道府県番号 =  tb4.都道府県番号 and tb1.保険者番号 =  tb4.保険者番号 and tb1.DIV =  tb4.DIV"
        strSQL &= "  where tb1.年度 =  '" & FiscalYear & "' "
        strSQL &= " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString
        strSQL &= " and  tb1.年度 = tb2.年度 "
        strSQL &= " and  tb1.都道府県番号 = tb2.都道府県番号 "
        strSQL &= " and  tb1.保険者番号 = tb2.保険者番号 "
        strSQL &= " and  tb1.年度 = tb3.年度 "
        strSQL &= " and  tb1.都道府県番号 = tb3.都道府県番号 "
        strSQL &= " and  tb1.保険者番号 = tb3.保険者番号 "
        strSQL &= " and  tb1.年度 = tb4.年度 "
        strSQL &= " and  tb1.都道府県番号 = tb4.都道府県番号 "
        strSQL &= " and  tb1.保険者番号 = tb4.保険者番号 "
        strSQL &= "  and  (( " & gikbn1.ToString & " = 0   and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")  or  ( " & gikbn1.ToString & "= 1  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1))"
        ' This filter and the 8/10 factor below are the only differences from 変Y232更, so a change
        ' to the shared formulas has to be made in both methods.
        strSQL &= "  and  tb1.DIV = 4 "
        strSQL &= " and  tb1.DIV = tb2.DIV "
        strSQL &= " and  tb1.DIV = tb3.DIV "
        strSQL &= " and  tb1.DIV = tb4.DIV"

        Try

            dr = _database.ExecuteSql2(strSQL)
            If dr.HasRows = True Then
                Do While dr.Read

                    Dim rY2207 As Decimal = dr("tb1_Y2207")
                    Dim rY2208 As Decimal = dr("tb1_Y2208")
                    Dim rY2210 As Decimal = dr("tb1_Y2210")
                    Dim rY2211 As Decimal = dr("tb1_Y2211")
                    Dim rY2212 As Decimal = dr("tb1_Y2212")

                    Dim rY2307 As Decimal = dr("tb1_Y2307")
                    Dim rY2308 As Decimal = dr("tb1_Y2308")
                    Dim rY2310 As Decimal = dr("tb1_Y2310")
                    Dim rY2311 As Decimal = dr("tb1_Y2311")
                    Dim rY2312 As Decimal = dr("tb1_Y2312")

                    '【(8/10+113/1000)】
                    '整数未満四捨五入

                    Dim A As Decimal
                    Dim B As Decimal
                    Dim C As Decimal

                    Dim D As Decimal
                    Dim E As Decimal
                    Dim F As Decimal

                    '【Y2209】 ＝ 【Y2207】－【Y2208】－【Y2210】－【Y2211】
                    A = rY2207 - rY2208 - rY2210 - rY2211

                    '【Y2216】 ＝ 【Y2207】－【Y2210】 
                    B = rY2207 - rY2210

                    '【Y2217】 ＝ ROUND(  (【Y2216】*8/10) + (【Y2216】*113/1000) ,0)  
                    C = _commonHelper.Round(((B * 8 / 10) + (B * 113 / 1000)), 0, enmRoundType.ROUND_DOWN)

                    '【Y2309】 ＝ 【Y2307】－【Y2308】－【Y2310】－【Y2311】
                    D = rY2307 - rY2308 - rY2310 - rY2311

                    '【Y2316】 ＝ 【Y2307】－【Y2310】
                    E = rY2307 - rY2310

                    '【Y2317】 ＝ 【Y2308】＋【Y2312】 
                    F = rY2308 + rY2312

                    strSQL2 = "UPDATE 様式Y22 SET "
                    strSQL2 &= " Y2209 =  " & A
                    strSQL2 &= ",Y2216 =  " & B
                    strSQL2 &= ",Y2217 =  " & C
                    strSQL2 &= ",Y2309 =  " & D
                    strSQL2 &= ",Y2316 =  " & E
                    strSQL2 &= ",Y2317 =  " & F
                    strSQL2 &= ",Y2407 =  " & (rY2207 + rY2307)
                    strSQL2 &= ",Y2408 =  " & (rY2208 + rY2308)
                    strSQL2 &= ",Y2409 =  " & (A + D)
                    strSQL2 &= ",Y2410 =  " & (rY2210 + rY2310)
                    strSQL2 &= ",Y2411 =  " & (rY2211 + rY2311)
                    strSQL2 &= ",Y2412 =  " & (rY2212 + rY2312)
                    strSQL2 &= ",Y2416 =  " & (B + E)
                    strSQL2 &= ",Y2417 =  " & (C + F)

                    '更新キー項目
                    strSQL2 &= " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(strSQL2)

                Loop
            End If

            retValue = True

        Catch ex As Exception
            Throw New Exception("変Y242更 " & ex.Message, ex)
        Finally

            If dr IsNot Nothing Then dr.Dispose()

        End Try

        Return retValue

    End Function

    ''' <summary>
    ''' Returns the first row's value of one column or expression as a string. An expression is
    ''' recognised by an arithmetic operator, aliased as item and treated as numeric. For a plain
    ''' column, the schema type decides between number and text. With no row, the result is "0" for
    ''' a number and "" for text.
    ''' </summary>
    Public Function Refer(ByVal pTable As String,
                    ByVal pItem As String,
                    Optional pCond As String = "",
                    Optional ByVal pDsn As String = "") As String

        Dim retValue As String = ""
        Dim isComp As Boolean = False

        Dim strSQL As String
        Dim sqlda As OdbcDataReader = Nothing
        Dim tbl As DataTable = New DataTable
        Dim rows As Integer
        Dim wType As String
        Dim isNum As Boolean = False

        ' Any of +, -, * or / marks pItem as an expression. Example: "Y2116+Y2416" becomes
        ' "Y2116+Y2416 as item", skips the schema lookup and is read back through the alias item.
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            isComp = True
            isNum = True
            pItem = pItem & " as item"
        End If

        strSQL = "SELECT " & pItem & " FROM " & pTable

        If pCond <> "" Then
            strSQL &= " Where " & pCond
        End If

        strSQL &= ";"

        Try
            If isComp = False Then
                ' The schema rows are scanned for a COLUMN_NAME equal to the lowercased pItem, and
                ' the first match decides. If no row matches, isNum stays False, so an empty
                ' result gives "".
                tbl = _database.GetSchema(pTable.ToLower)
                For rows = 0 To tbl.Rows.Count - 1
                    If tbl.Rows(rows).Item("COLUMN_NAME").ToString = pItem.ToLower Then
                        wType = tbl.Rows(rows).Item("TYPE_NAME")
                        ' Any type name containing char, date or time counts as text, so varchar,
                        ' date and timestamp columns give "" when no row is found. Every other
                        ' type, such as decimal or int, counts as numeric and gives "0".
                        If wType.IndexOf("varchar", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or wType.IndexOf("char", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or wType.IndexOf("date", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or wType.IndexOf("time", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or wType.IndexOf("timestamp", StringComparison.OrdinalIgnoreCase) >= 0 Then
                            isNum = False
                        Else
                            isNum = True
                        End If
                        Exit For
                    End If
                Next
            End If

            sqlda = _database.ExecuteSql2(strSQL)

            If sqlda.HasRows = True Then
                ' Only the first row is read, and further rows matched by pCond are ignored.
                sqlda.Read()
                If isComp = True Then
                    ' A computed item is read through its alias, while a plain column is read by
                    ' its own name; both pass isNum on to GetValue.
                    retValue = GetValue(sqlda, "item", isNum)
                Else
                    retValue = GetValue(sqlda, pItem, isNum)
                End If
            Else
                If isNum Then
                    retValue = "0"
                Else
                    retValue = ""
                End If
            End If

            sqlda.Dispose()

        Catch ex As Exception
            Throw New Exception("Refer " & ex.Message, ex)
        End Try

        Return retValue

    End Function
    ''' <summary>
    ''' Returns the first column of the first row as Decimal, or 0 when the query finds no row. 変Y3更
    ''' reads each form value through this method, so a missing form row counts as 0 there. There is
    ''' no DBNull check, so a NULL value makes the conversion throw, and the caller receives it
    ''' wrapped with the prefix Refer2.
    ''' </summary>
    Public Function Refer2(ByVal pTable As String,
                      ByVal pItem As String,
                      Optional pCond As String = "",
                      Optional ByVal pDsn As String = "") As Decimal

        Dim retValue As Decimal = 0

        Dim strSQL As String
        Dim sqlda As OdbcDataReader = Nothing

        ' An expression containing +, -, * or / is aliased as item. Only position 0 is read, so
        ' the alias does not change the result.
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            pItem = pItem & " as item"
        End If

        strSQL = "SELECT " & pItem & " FROM " & pTable

        If pCond <> "" Then
            strSQL &= " Where " & pCond
        End If

        strSQL &= ";"

        Try
            sqlda = _database.ExecuteSql2(strSQL)

            If sqlda.HasRows = True Then
                sqlda.Read()
                retValue = sqlda(0)
            End If

        Catch ex As Exception
            Throw New Exception("Refer2 " & ex.Message, ex)
        Finally
            If sqlda IsNot Nothing Then sqlda.Dispose()
        End Try

        Return retValue

    End Function
    ''' <summary>
    ''' Sums pItem over the rows matching pCond and returns the total as Decimal. SUM over no rows
    ''' yields NULL, which the IsDBNull check turns into 0, so an empty match and a zero total look
    ''' the same.
    ''' </summary>
    Public Function Refer3(ByVal pTable As String,
                      ByVal pItem As String,
                      Optional pCond As String = "",
                      Optional ByVal pDsn As String = "") As Decimal

        Dim retValue As Decimal = 0

        Dim strSQL As String
        Dim sqlda As OdbcDataReader = Nothing

        ' pItem is always wrapped, so it must be valid inside sum(). For example, Y2116 becomes
        ' sum(Y2116) as item.
        pItem = "sum(" & pItem & ") as item"

        strSQL = "SELECT " & pItem & " FROM " & pTable

        If pCond <> "" Then
            strSQL &= " Where " & pCond
        End If

        strSQL &= ";"

        Try
            sqlda = _database.ExecuteSql2(strSQL)

            If sqlda.HasRows = True Then
                sqlda.Read()
                If Not IsDBNull(sqlda(0)) Then retValue = sqlda(0)
            End If

            sqlda.Dispose()

        Catch ex As Exception
            Throw New Exception("Refer3 " & ex.Message, ex)
        End Try

        Return retValue

    End Function
    ''' <summary>
    ''' Returns max(pItem) over the matching rows as Decimal, or 0 when there are none or the
    ''' maximum is NULL. It opens its own OdbcDatabase on the "kokuho" source instead of using
    ''' _database, and disconnects it in Finally whether or not the query succeeded.
    ''' </summary>
    Public Function Last(ByVal pTable As String,
                    ByVal pItem As String,
                    Optional pCond As String = "",
                    Optional ByVal pDsn As String = "") As Decimal

        Dim retValue As Decimal = 0

        Dim strSQL As String
        Dim sqlda As OdbcDataReader = Nothing
        Dim db As New OdbcDatabase

        pItem = "max(" & pItem & ") as item"

        strSQL = "SELECT " & pItem & " FROM " & pTable

        If pCond <> "" Then
            strSQL &= " Where " & pCond
        End If

        strSQL &= ";"

        Try

            db.Connect("kokuho")

            sqlda = db.ExecuteSql2(strSQL, -1)

            If sqlda.HasRows = True Then
                sqlda.Read()
                If Not IsDBNull(sqlda(0)) Then retValue = sqlda(0)
            End If

        Catch ex As Exception
            Throw New Exception("Refer3 " & ex.Message, ex)
        Finally
            If sqlda IsNot Nothing Then sqlda.Dispose()
            db.Disconnect()
        End Try

        Return retValue

    End Function
    ''' <summary>
    ''' pKbn sets the sense of the test. With 1, the result is True when a row with pItem equal to
    ''' pData exists; with any other value, it is True when no such row exists. Example: pKbn = 0
    ''' and no matching row give True.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer,
                     pData As String,
                     ByVal pTable As String,
                     ByVal pItem As String,
                     Optional pCond As String = "") As Boolean

        Dim retValue As Boolean = False

        Dim strSQL As String
        Dim sqlda As OdbcDataReader = Nothing

        ' The value is quoted with each single quote doubled, and Nothing is treated as an empty
        ' string. pCond is appended with AND, so it narrows the match.
        strSQL = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = '" & If(pData, "").Replace("'", "''") & "'"

        If pCond <> "" Then
            strSQL &= " AND " & pCond
        End If

        strSQL &= ";"

        Try
            sqlda = _database.ExecuteSql2(strSQL)

            If sqlda.HasRows = True Then
                If pKbn = 1 Then
                    retValue = True
                Else
                    retValue = False
                End If
            Else
                If pKbn = 1 Then
                    retValue = False
                Else
                    retValue = True
                End If
            End If

            sqlda.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try

        Return retValue

    End Function
    ''' <summary>
    ''' Runs the same test for a numeric key. pData is written into the SQL as a bare number without
    ''' quotes, and pKbn inverts the result in the same way.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer,
                      pData As Long,
                      ByVal pTable As String,
                      ByVal pItem As String,
                      Optional pCond As String = "") As Boolean

        Dim retValue As Boolean = False

        Dim strSQL As String
        Dim sqlda As OdbcDataReader = Nothing

        strSQL = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData

        If pCond <> "" Then
            strSQL &= " AND " & pCond
        End If

        strSQL &= ";"

        Try
            sqlda = _database.ExecuteSql2(strSQL)

            If sqlda.HasRows = True Then
                If pKbn = 1 Then
                    retValue = True
                Else
                    retValue = False
                End If
            Else
                If pKbn = 1 Then
                    retValue = False
                Else
                    retValue = True
                End If
            End If

            sqlda.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try

        Return retValue

    End Function
End Class

' Recomputes presence flags in the 地単有無表 table for one TCD/HCD pair over a range of TUKI values.
' TG更新削 reads the matching DIV = 1 rows of 地単有無表. For each row it calls Exist against seven tables
' (徴収金, 保険給付, 食事差額, 秋田療養費, 秋田移送費, 高額療養, 高介合算), once for each DIV value 0 through 5, and writes the
' answers back as FLG0201–FLG0260 plus a count in TOTAL02. Every statement goes through the shared
' _database object: it is connected once, used for the read and for each row's UPDATE, and
' Disconnect and Dispose are called on it in the Finally block.
Imports System.Web
Imports System.Data.Odbc
Imports BRINOVAN.KokuLogClass

Partial Public Class TanClass
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Returns True once every matching row has been rewritten and never returns False, so a
    ''' failure shows only as an exception whose message starts with the method name. gSTUKI and
    ''' gETUKI bound the TUKI range inclusively through SQL BETWEEN, and gTCD and gHCD pick the one
    ''' code pair whose rows are rebuilt. If gSTUKI is after gETUKI, BETWEEN matches nothing and the
    ''' method returns True without running any update.
    ''' </summary>
    Public Function TG更新削(ByVal gSTUKI As Date, ByVal gETUKI As Date, ByVal gTCD As Integer, ByVal gHCD As Integer) As Boolean
        ' wSQL first holds the select, then is overwritten with each row's UPDATE text.
        Dim wSQL As String = ""
        Dim dbReader As OdbcDataReader = Nothing

        Try

            ' Only the three key columns are read. They are aliased with a tb1_ prefix, and those
            ' aliases are the names the loop reads through dbReader.
            wSQL = "select "
            wSQL &= " tb1.TUKI as tb1_TUKI"
            wSQL &= ",tb1.TCD as tb1_TCD"
            wSQL &= ",tb1.HCD as tb1_HCD"

            wSQL &= " from 地単有無表 as tb1"

            ' The dates are joined into the text with &, so VB turns them into strings in the
            ' current culture's date format, and the database must accept that form as a TUKI
            ' literal. Only DIV = 1 rows are selected, and those are the only rows the later
            ' UPDATE touches.
            wSQL &= " where tb1.TUKI between '" & gSTUKI & "' and '" & gETUKI & "' and tb1.TCD = " & gTCD & " and tb1.HCD = " & gHCD & " and tb1.DIV = 1"

            wSQL &= ";"

            ' Connects under the name "kokuho". The same _database object then serves the read and
            ' each UPDATE, which is issued while the reader is still open.
            _database.Connect("kokuho")
            dbReader = _database.ExecuteSql2(wSQL, -1)
            '取得データ分ループ
            If dbReader.HasRows = True Then
                ' Read moves to the next row and returns False after the last one, which ends the
                ' loop. When the select found nothing, HasRows is False and no UPDATE runs, yet
                ' the method still returns True.
                Do Until dbReader.Read() = False
                    '1時にレコードが見つかる
                    Dim wFlgCount As Integer = 0
                    ' The select text in wSQL is not needed any more, so it is replaced by this
                    ' row's UPDATE. wFlgCount is declared inside the loop, so each row's total
                    ' starts at 0.
                    wSQL = " UPDATE 地単有無表"
                    wSQL &= " SET "
                    ' Column names are FLG02 followed by two digits equal to DIV × 10 + k. Here k
                    ' is 1–7 for the seven tables in a fixed order (徴収金, 保険給付, 食事差額, 秋田療養費, 秋田移送費,
                    ' 高額療養, 高介合算), and 8–10 are always written as 0. For example, 高額療養 (k = 6)
                    ' with DIV = 3 lands in FLG0236.
                    wSQL &= " FLG0201 = "
                    ' Each Exist call gets a where clause built from the current row's TUKI, TCD
                    ' and HCD plus the block's DIV. TUKI is quoted, while TCD and HCD are inserted
                    ' as bare numbers, matching the select above.
                    If Exist(1, "徴収金", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0") = True Then
                        wSQL &= "1"
                        ' wFlgCount rises by one for every flag set to 1, so it can reach at most
                        ' 6 × 7 = 42. The flags that are hard-coded to 0 never add to it.
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0202 = "
                    If Exist(1, "保険給付", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0203 = "
                    If Exist(1, "食事差額", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0204 = "
                    If Exist(1, "秋田療養費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0205 = "
                    If Exist(1, "秋田移送費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0206 = "
                    If Exist(1, "高額療養", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0207 = "
                    If Exist(1, "高介合算", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    ' The 8th to 10th flags of each block are reset to 0 on every run, whatever
                    ' they held before.
                    wSQL &= ",FLG0208 = 0"
                    wSQL &= ",FLG0209 = 0"
                    wSQL &= ",FLG0210 = 0"

                    ' Second block: the same seven tables checked with DIV = 1, written to
                    ' FLG0211–FLG0217.
                    wSQL &= ",FLG0211 = "
                    If Exist(1, "徴収金", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 1") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0212 = "
                    If Exist(1, "保険給付", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 1") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0213 = "
                    If Exist(1, "食事差額", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 1") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0214 = "
                    If Exist(1, "秋田療養費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 1") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0215 = "
                    If Exist(1, "秋田移送費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 1") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0216 = "
                    If Exist(1, "高額療養", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 1") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0217 = "
                    If Exist(1, "高介合算", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 1") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0218 = 0"
                    wSQL &= ",FLG0219 = 0"
                    wSQL &= ",FLG0220 = 0"

                    ' Third block: DIV = 2, written to FLG0221–FLG0227.
                    wSQL &= ",FLG0221 = "
                    If Exist(1, "徴収金", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 2") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0222 = "
                    If Exist(1, "保険給付", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 2") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0223 = "
                    If Exist(1, "食事差額", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 2") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0224 = "
                    If Exist(1, "秋田療養費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 2") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0225 = "
                    If Exist(1, "秋田移送費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 2") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0226 = "
                    If Exist(1, "高額療養", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 2") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0227 = "
                    If Exist(1, "高介合算", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 2") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0228 = 0"
                    wSQL &= ",FLG0229 = 0"
                    wSQL &= ",FLG0230 = 0"

                    ' Fourth block: DIV = 3, written to FLG0231–FLG0237.
                    wSQL &= ",FLG0231 = "
                    If Exist(1, "徴収金", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 3") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0232 = "
                    If Exist(1, "保険給付", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 3") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0233 = "
                    If Exist(1, "食事差額", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 3") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0234 = "
                    If Exist(1, "秋田療養費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 3") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0235 = "
                    If Exist(1, "秋田移送費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 3") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0236 = "
                    If Exist(1, "高額療養", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 3") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0237 = "
                    If Exist(1, "高介合算", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 3") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0238 = 0"
                    wSQL &= ",FLG0239 = 0"
                    wSQL &= ",FLG0240 = 0"

                    ' Fifth block: DIV = 4, written to FLG0241–FLG0247.
                    wSQL &= ",FLG0241 = "
                    If Exist(1, "徴収金", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 4") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0242 = "
                    If Exist(1, "保険給付", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 4") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0243 = "
                    If Exist(1, "食事差額", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 4") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0244 = "
                    If Exist(1, "秋田療養費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 4") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0245 = "
                    If Exist(1, "秋田移送費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 4") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0246 = "
                    If Exist(1, "高額療養", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 4") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0247 = "
                    If Exist(1, "高介合算", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 4") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0248 = 0"
                    wSQL &= ",FLG0249 = 0"
                    wSQL &= ",FLG0250 = 0"

                    ' Last block: DIV = 5, written to FLG0251–FLG0257, so FLG0260 is the highest
                    ' flag written.
                    wSQL &= ",FLG0251 = "
                    If Exist(1, "徴収金", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 5") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0252 = "
                    If Exist(1, "保険給付", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 5") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0253 = "
                    If Exist(1, "食事差額", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 5") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0254 = "
                    If Exist(1, "秋田療養費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 5") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0255 = "
                    If Exist(1, "秋田移送費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 5") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0256 = "
                    If Exist(1, "高額療養", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 5") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0257 = "
                    If Exist(1, "高介合算", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 5") = True Then
                        wSQL &= "1"
                        wFlgCount = wFlgCount + 1
                    Else
                        wSQL &= "0"
                    End If
                    wSQL &= ",FLG0258 = 0"
                    wSQL &= ",FLG0259 = 0"
                    wSQL &= ",FLG0260 = 0"


                    ' TOTAL02 stores the number of flags just set to 1. For example, if Exist is
                    ' True only for 徴収金 at DIV 0 and 高額療養 at DIV 3, then FLG0201 and FLG0236
                    ' become 1 and TOTAL02 is 2.
                    wSQL &= "   ,TOTAL02  = " & wFlgCount
                    ' The WHERE repeats the key read from the current row, so the UPDATE rewrites
                    ' the row just read. If several rows share that TUKI, TCD, HCD and DIV = 1,
                    ' all of them receive the same values.
                    wSQL &= " WHERE TUKI  ='" & dbReader("tb1_TUKI") & "'"
                    wSQL &= "   AND TCD   = " & dbReader("tb1_TCD")
                    wSQL &= "   AND HCD   = " & dbReader("tb1_HCD")
                    ' DIV is fixed at 1, the same filter as the select. Rows of 地単有無表 with other
                    ' DIV values are therefore left as they are, even though the flags describe
                    ' DIV 0 to 5 of the other tables.
                    wSQL &= "   AND DIV   = 1"
                    wSQL &= ";"
                    ' Runs each UPDATE as soon as it is built, before the next Read. No
                    ' transaction is opened here, so an exception part way through leaves the rows
                    ' already processed with their new values.
                    _database.ExecuteSql5(wSQL, -1)

                Loop
            End If
            ' The reader is disposed here on the normal path. The GoTo then leaves the Try, which
            ' runs Finally before control reaches EndProc.
            dbReader.Dispose()
            GoTo EndProc

        Catch ex As Exception
            ' Wraps any failure, including one from Exist or ExecuteSql5, by putting the method
            ' name in front of the original message. The original exception is kept as
            ' InnerException.
            Throw New Exception("TG更新削 " & ex.Message, ex)

        Finally
            ' Runs on success and on failure alike, so the _database object is disconnected and
            ' disposed after every call to this method.
            _database.Disconnect()
            _database.Dispose()
        End Try
EndProc:
        ' Reached only when no exception was thrown, so the Boolean result is always True.
        Return True
    End Function
End Class

' Recomputes the presence flags and their total on the DIV = 1 rows of 地単有無表 for one TUKI, TCD and
' HCD combination. TG更新 opens the "kokuho" connection and reads the matching rows through an ODBC
' reader. For each row it asks Exist about seven tables (徴収金, 保険給付, 食事差額, 秋田療養費, 秋田移送費, 高額療養,
' 高介合算) under DIV values 0 through 5, and builds one UPDATE that writes 1 or 0 into the FLG02nn
' columns and the count of 1s into TOTAL02. Each UPDATE is sent while the reader is still open,
' before the next row is read, and the shared _database object is disconnected and disposed on
' every exit.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.Security.AntiXss
Imports Microsoft.Reporting.WebForms


Partial Public Class TanClass
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns True whenever it finishes, including when no row matches; there is no path that
    ''' returns False, and any failure surfaces as an exception. gTUKI, gTCD and gHCD pick the 地単有無表
    ''' rows whose flags are rewritten.
    ''' </summary>
    Public Function TG更新(gTUKI As Date, gTCD As Integer, gHCD As Integer) As Boolean

        ' One string holds the SELECT first and is then overwritten with each row's UPDATE. The
        ' SELECT has already been executed by then, so reusing the variable does not affect the
        ' reader.
        Dim sql As String = ""
        ' Declared outside Try so Finally can dispose it. It is still Nothing if Connect or
        ' ExecuteSql2 throws before assignment, which the IsNot Nothing check in Finally allows
        ' for.
        Dim dbReader As OdbcDataReader = Nothing
        Try

            ' The tb1_ aliases are the names the loop uses with dbReader(...). Renaming an alias
            ' here means changing every lookup below.
            sql = "select "
            sql += " tb1.TUKI as tb1_TUKI"
            sql += ",tb1.TCD as tb1_TCD"
            sql += ",tb1.HCD as tb1_HCD"

            sql += " from 地単有無表 as tb1"

            ' The Date is turned into text by Visual Basic string concatenation and placed in
            ' quotes, so whether a row matches depends on how the database compares that text with
            ' TUKI. TCD and HCD go in unquoted as integers. Only DIV = 1 rows are selected, and
            ' those are the rows updated below.
            sql += " where tb1.TUKI ='" & gTUKI & "' and tb1.TCD = " & gTCD & " and tb1.HCD = " & gHCD & " and tb1.DIV = 1"
            sql += ";"

            ' Must run before ExecuteSql2. Finally disconnects and disposes _database even if this
            ' call fails.
            _database.Connect("kokuho")

            ' The returned reader stays open for the whole loop, and the UPDATEs are issued
            ' through the same _database while it is open.
            dbReader = _database.ExecuteSql2(sql, -1)

            ' With no matching rows nothing is written, and the function still falls through to
            ' Return True.
            If dbReader.HasRows Then
                Do While dbReader.Read()
                    ' Reset for every row. Without the reset, TOTAL02 for a later row would
                    ' include the flags counted for earlier rows.
                    Dim iTotal02 As Integer = 0
                    sql = " UPDATE 地単有無表"
                    sql += " SET "
                    sql += " FLG0201 = "
                    ' Each Exist condition is built from the current row's values, not the
                    ' parameters, and checks table, column HCD and a DIV value. The column name
                    ' encodes both axes: FLG02, then the DIV digit, then the table's position 1 to
                    ' 7. For example, 徴収金 with DIV 0 is FLG0201, and 高介合算 with DIV 3 is FLG0237.
                    If Exist(1, "徴収金", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0202 = "
                    If Exist(1, "保険給付", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0203 = "
                    If Exist(1, "食事差額", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0204 = "
                    If Exist(1, "秋田療養費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0205 = "
                    If Exist(1, "秋田移送費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0206 = "
                    If Exist(1, "高額療養", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0207 = "
                    ' 高介合算 is the seventh and last table checked in every DIV group, so position 7
                    ' is the highest flag that can be 1 within a group.
                    If Exist(1, "高介合算", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 0") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    ' Positions 8 to 10 of each DIV group are written as 0 unconditionally, with
                    ' no Exist check. Every UPDATE therefore resets them, whatever they held
                    ' before.
                    sql += ",FLG0208 = 0"
                    sql += ",FLG0209 = 0"
                    sql += ",FLG0210 = 0"
                    sql += ",FLG0211 = "
                    ' Start of the DIV = 1 group, FLG0211 to FLG0217. This DIV is the one passed
                    ' to Exist for the other tables. It is unrelated to the DIV = 1 that selects
                    ' and updates the 地単有無表 row.
                    If Exist(1, "徴収金", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 1") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0212 = "
                    If Exist(1, "保険給付", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 1") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0213 = "
                    If Exist(1, "食事差額", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 1") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0214 = "
                    If Exist(1, "秋田療養費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 1") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0215 = "
                    If Exist(1, "秋田移送費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 1") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0216 = "
                    If Exist(1, "高額療養", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 1") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0217 = "
                    If Exist(1, "高介合算", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 1") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    ' Fixed zeros for positions 8 to 10 of the DIV 1 group, the same as in every
                    ' other group.
                    sql += ",FLG0218 = 0"
                    sql += ",FLG0219 = 0"
                    sql += ",FLG0220 = 0"
                    sql += ",FLG0221 = "
                    ' DIV = 2 group, FLG0221 to FLG0227, with the same table order as the earlier
                    ' groups.
                    If Exist(1, "徴収金", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 2") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0222 = "
                    If Exist(1, "保険給付", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 2") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0223 = "
                    If Exist(1, "食事差額", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 2") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0224 = "
                    If Exist(1, "秋田療養費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 2") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0225 = "
                    If Exist(1, "秋田移送費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 2") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0226 = "
                    If Exist(1, "高額療養", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 2") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0227 = "
                    If Exist(1, "高介合算", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 2") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0228 = 0"
                    sql += ",FLG0229 = 0"
                    sql += ",FLG0230 = 0"
                    sql += ",FLG0231 = "
                    ' DIV = 3 group, FLG0231 to FLG0237. Each Exist result adds at most 1 to
                    ' iTotal02.
                    If Exist(1, "徴収金", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 3") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0232 = "
                    If Exist(1, "保険給付", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 3") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0233 = "
                    If Exist(1, "食事差額", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 3") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0234 = "
                    If Exist(1, "秋田療養費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 3") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0235 = "
                    If Exist(1, "秋田移送費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 3") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0236 = "
                    If Exist(1, "高額療養", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 3") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0237 = "
                    If Exist(1, "高介合算", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 3") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0238 = 0"
                    sql += ",FLG0239 = 0"
                    sql += ",FLG0240 = 0"
                    sql += ",FLG0241 = "
                    ' DIV = 4 group, FLG0241 to FLG0247.
                    If Exist(1, "徴収金", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 4") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0242 = "
                    If Exist(1, "保険給付", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 4") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0243 = "
                    If Exist(1, "食事差額", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 4") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0244 = "
                    If Exist(1, "秋田療養費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 4") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0245 = "
                    If Exist(1, "秋田移送費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 4") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0246 = "
                    If Exist(1, "高額療養", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 4") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0247 = "
                    If Exist(1, "高介合算", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 4") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0248 = 0"
                    sql += ",FLG0249 = 0"
                    sql += ",FLG0250 = 0"
                    sql += ",FLG0251 = "
                    ' DIV = 5 group, FLG0251 to FLG0257. This is the last DIV checked; no Exist
                    ' call uses a DIV above 5.
                    If Exist(1, "徴収金", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 5") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0252 = "
                    If Exist(1, "保険給付", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 5") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0253 = "
                    If Exist(1, "食事差額", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 5") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0254 = "
                    If Exist(1, "秋田療養費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 5") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0255 = "
                    If Exist(1, "秋田移送費", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 5") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0256 = "
                    If Exist(1, "高額療養", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 5") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    sql += ",FLG0257 = "
                    If Exist(1, "高介合算", "HCD", "TUKI = '" & dbReader("tb1_TUKI") & "' And TCD = " & dbReader("tb1_TCD") & " And HCD = " & dbReader("tb1_HCD") & " And DIV = 5") = True Then
                        sql += "1"
                        iTotal02 = iTotal02 + 1
                    Else
                        sql += "0"
                    End If
                    ' The last fixed zeros. Each UPDATE writes 60 flag columns, FLG0201 to
                    ' FLG0260: 42 of them come from Exist results and 18 are always 0.
                    sql += ",FLG0258 = 0"
                    sql += ",FLG0259 = 0"
                    sql += ",FLG0260 = 0"

                    ' TOTAL02 counts the flags set to 1, so it ranges from 0 to 42 (6 DIV groups ×
                    ' 7 tables). For example, if Exist is true only for 徴収金 with DIV 0 and 保険給付
                    ' with DIV 3, then FLG0201 = 1, FLG0232 = 1 and TOTAL02 = 2. Because TOTAL02
                    ' is derived, adding a checked flag means incrementing iTotal02 there as well.
                    sql += "   ,TOTAL02  = " & iTotal02
                    ' Keyed on the values just read plus DIV = 1, so the UPDATE targets the row it
                    ' came from. If several rows share that key, each pass of the loop rewrites
                    ' all of them with the same values.
                    sql &= " WHERE TUKI  ='" & dbReader("tb1_TUKI") & "'"
                    sql &= "   AND TCD   = " & dbReader("tb1_TCD")
                    sql &= "   AND HCD   = " & dbReader("tb1_HCD")
                    sql += "   AND DIV   = 1"
                    sql += ";"

                    ' Runs once per selected row, before the next Read. Its return value is not
                    ' used, so the number of affected rows is not checked.
                    _database.ExecuteSql5(sql, -1)
                Loop
            End If
            ' Disposes the reader on the normal path. Finally also handles the paths where an
            ' exception skips this line.
            dbReader.Dispose()

        Catch ex As Exception
            ' Wraps any failure from the query, Exist or an UPDATE, with the method name prefixed
            ' to the message and the original kept as InnerException. UPDATEs already executed for
            ' earlier rows are not undone here.
            Throw New Exception("TG更新 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure. _database is disconnected and disposed on every
            ' exit, so it is not left open after this call.
            If dbReader IsNot Nothing Then dbReader.Dispose()
            _database.Disconnect()
            _database.Dispose()

        End Try


        ' Reached only if nothing threw. Callers cannot distinguish zero updated rows from many.
        Return True
    End Function
End Class

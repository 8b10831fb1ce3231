' Recomputes derived totals and ratios on rows of JISY07032 for the current fiscal year,
' prefecture and an insurer selection chosen by the caller. It selects the matching rows and walks
' them with one reader. For each row it reads the stored component values and pulls related
' figures through Refer2 from JISY07031, JISY07012 and JISY07022, matched on the same NENDO, TCD
' and HCD with DIV 01. It then issues one UPDATE keyed by PKSEQ. FiscalYear, PrefectureNumber,
' InsurerNumber, _database, _common and Refer2 come from the rest of the partial class.
Option Explicit On
Option Strict Off

Imports System.Data.Odbc



Partial Public Class ClsKousinJ
    ''' <summary>
    ''' gikbn1 chooses the row filter. With 0, only the row whose HCD equals InsurerNumber is taken.
    ''' With 1, every row whose 保険者マスタ entry has SEL = 1 is taken. Any other value satisfies neither
    ''' branch, so nothing is selected and the function returns True without updating.
    ''' </summary>
    Public Function J06032更52(gikbn1 As Integer) As Boolean
        ' The reader stays open for the whole loop, while the per-row lookups and updates run. It
        ' is disposed in Finally on both the success and the failure path.
        Dim tmpReader As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim sql As String

        ' Every selected column is aliased with a tb1_ prefix, and the loop reads values by those
        ' alias names. Renaming a column here means changing the matching tmpReader(...) key
        ' below.
        sql = "select "
        sql = sql & " " & "tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & "," & "tb1.NENDO as tb1_NENDO"
        sql = sql & "," & "tb1.TUKI as tb1_TUKI"
        sql = sql & "," & "tb1.TCD as tb1_TCD"
        sql = sql & "," & "tb1.HCD as tb1_HCD"
        sql = sql & "," & "tb1.DIV as tb1_DIV"
        sql = sql & "," & "tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & "," & "tb1.J3021 as tb1_J3021"
        sql = sql & "," & "tb1.J3031 as tb1_J3031"
        sql = sql & "," & "tb1.J300101 as tb1_J300101"
        sql = sql & "," & "tb1.J300102 as tb1_J300102"
        sql = sql & "," & "tb1.J300103 as tb1_J300103"
        sql = sql & "," & "tb1.J300104 as tb1_J300104"
        sql = sql & "," & "tb1.J300105 as tb1_J300105"
        sql = sql & "," & "tb1.J300106 as tb1_J300106"
        sql = sql & "," & "tb1.J300107 as tb1_J300107"
        sql = sql & "," & "tb1.J300201 as tb1_J300201"
        sql = sql & "," & "tb1.J300202 as tb1_J300202"
        sql = sql & "," & "tb1.J300203 as tb1_J300203"
        sql = sql & "," & "tb1.J300204 as tb1_J300204"
        sql = sql & "," & "tb1.J300205 as tb1_J300205"
        sql = sql & "," & "tb1.J300206 as tb1_J300206"
        sql = sql & "," & "tb1.J300207 as tb1_J300207"
        sql = sql & "," & "tb1.J300301 as tb1_J300301"
        sql = sql & "," & "tb1.J300302 as tb1_J300302"
        sql = sql & "," & "tb1.J300303 as tb1_J300303"
        sql = sql & "," & "tb1.J300304 as tb1_J300304"
        sql = sql & "," & "tb1.J300305 as tb1_J300305"
        sql = sql & "," & "tb1.J300306 as tb1_J300306"
        sql = sql & "," & "tb1.J300307 as tb1_J300307"
        sql = sql & "," & "tb1.J300401 as tb1_J300401"
        sql = sql & "," & "tb1.J300402 as tb1_J300402"
        sql = sql & "," & "tb1.J300403 as tb1_J300403"
        sql = sql & "," & "tb1.J300404 as tb1_J300404"
        sql = sql & "," & "tb1.J300405 as tb1_J300405"
        sql = sql & "," & "tb1.J300406 as tb1_J300406"
        sql = sql & "," & "tb1.J300407 as tb1_J300407"
        sql = sql & "," & "tb1.J304001 as tb1_J304001"
        sql = sql & "," & "tb1.J304002 as tb1_J304002"
        sql = sql & "," & "tb1.J304003 as tb1_J304003"
        sql = sql & "," & "tb1.J304004 as tb1_J304004"
        sql = sql & "," & "tb1.J304005 as tb1_J304005"
        sql = sql & "," & "tb1.J304006 as tb1_J304006"
        sql = sql & "," & "tb1.J304007 as tb1_J304007"
        sql = sql & "," & "tb1.J304101 as tb1_J304101"
        sql = sql & "," & "tb1.J304102 as tb1_J304102"
        sql = sql & "," & "tb1.J304103 as tb1_J304103"
        sql = sql & "," & "tb1.J304104 as tb1_J304104"
        sql = sql & "," & "tb1.J304105 as tb1_J304105"
        sql = sql & "," & "tb1.J304106 as tb1_J304106"
        sql = sql & "," & "tb1.J304107 as tb1_J304107"
        sql = sql & "," & "tb1.J304201 as tb1_J304201"
        sql = sql & "," & "tb1.J304202 as tb1_J304202"
        sql = sql & "," & "tb1.J304203 as tb1_J304203"
        sql = sql & "," & "tb1.J304204 as tb1_J304204"
        sql = sql & "," & "tb1.J304205 as tb1_J304205"
        sql = sql & "," & "tb1.J304206 as tb1_J304206"
        sql = sql & "," & "tb1.J304207 as tb1_J304207"
        sql = sql & "," & "tb1.J304701 as tb1_J304701"
        sql = sql & "," & "tb1.J304702 as tb1_J304702"
        sql = sql & "," & "tb1.J304703 as tb1_J304703"
        sql = sql & "," & "tb1.J304704 as tb1_J304704"
        sql = sql & "," & "tb1.J304705 as tb1_J304705"
        sql = sql & "," & "tb1.J304706 as tb1_J304706"
        sql = sql & "," & "tb1.J304707 as tb1_J304707"
        sql = sql & "," & "tb1.J304801 as tb1_J304801"
        sql = sql & "," & "tb1.J304802 as tb1_J304802"
        sql = sql & "," & "tb1.J304803 as tb1_J304803"
        sql = sql & "," & "tb1.J304804 as tb1_J304804"
        sql = sql & "," & "tb1.J304805 as tb1_J304805"
        sql = sql & "," & "tb1.J304806 as tb1_J304806"
        sql = sql & "," & "tb1.J304807 as tb1_J304807"
        sql = sql & "," & "tb1.J304401 as tb1_J304401"
        sql = sql & "," & "tb1.J304402 as tb1_J304402"
        sql = sql & "," & "tb1.J304403 as tb1_J304403"
        sql = sql & "," & "tb1.J304404 as tb1_J304404"
        sql = sql & "," & "tb1.J304405 as tb1_J304405"
        sql = sql & "," & "tb1.J304406 as tb1_J304406"
        sql = sql & "," & "tb1.J304407 as tb1_J304407"
        sql = sql & "," & "tb1.J304501 as tb1_J304501"
        sql = sql & "," & "tb1.J304502 as tb1_J304502"
        sql = sql & "," & "tb1.J304503 as tb1_J304503"
        sql = sql & "," & "tb1.J304504 as tb1_J304504"
        sql = sql & "," & "tb1.J304505 as tb1_J304505"
        sql = sql & "," & "tb1.J304506 as tb1_J304506"
        sql = sql & "," & "tb1.J304507 as tb1_J304507"
        sql = sql & "," & "tb1.J3201 as tb1_J3201"
        sql = sql & "," & "tb1.J3202 as tb1_J3202"
        sql = sql & "," & "tb1.J3207 as tb1_J3207"
        sql = sql & "," & "tb1.J3208 as tb1_J3208"
        sql = sql & "," & "tb1.J3205 as tb1_J3205"
        sql = sql & "," & "tb1.J3211 as tb1_J3211"
        sql = sql & "," & "tb1.J3212 as tb1_J3212"
        sql = sql & "," & "tb1.J3217 as tb1_J3217"
        sql = sql & "," & "tb1.J3218 as tb1_J3218"
        sql = sql & "," & "tb1.J3215 as tb1_J3215"
        sql = sql & "," & "tb1.J4212 as tb1_J4212"
        sql = sql & "," & "tb1.J4217 as tb1_J4217"
        sql = sql & "," & "tb1.J4218 as tb1_J4218"
        sql = sql & "," & "tb1.J5211 as tb1_J5211"
        sql = sql & "," & "tb1.J5212 as tb1_J5212"
        sql = sql & "," & "tb1.J5217 as tb1_J5217"
        sql = sql & "," & "tb1.J5219 as tb1_J5219"
        sql = sql & "," & "tb1.J5215 as tb1_J5215"
        sql = sql & "," & "tb1.J5213 as tb1_J5213"
        sql = sql & "," & "tb1.J5218 as tb1_J5218"
        sql = sql & "," & "tb1.J5220 as tb1_J5220"
        sql = sql & "," & "tb1.J2191 as tb1_J2191"
        sql = sql & "," & "tb1.J3191 as tb1_J3191"
        sql = sql & "," & "tb1.J5191 as tb1_J5191"
        sql = sql & " " & "from JISY07032 as tb1"
        ' FiscalYear is compared as a quoted string, with any single quote doubled so it stays
        ' inside the literal.
        sql = sql & " " & " where tb1.NENDO = " & " '" & Replace(CStr(FiscalYear), "'", "''") & "'"
        ' PrefectureNumber goes into the SQL unquoted, as a numeric literal.
        sql = sql & " " & " and" & " " & " tb1.TCD = " & " " & PrefectureNumber.ToString()
        ' gikbn1 is pasted in as a literal, so the database evaluates "0 = 0" or "1 = 1" itself.
        ' For example, with gikbn1 = 1 the clause becomes "(HCD = n and 1 = 0) or ((select SEL
        ' ...) = 1 and 1 = 1)", which leaves only the master-table test. The subquery looks up
        ' 保険者マスタ by the current row's TCD and HCD.
        sql = sql & " " & " and" & " " & " ((tb1.HCD = " & " " & InsurerNumber.ToString() & " " & " and " & " " & " " & gikbn1.ToString() & " " & "= 0)" & " or " & "(" & " (select SEL from 保険者マスタ where  TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1" & " " & " and " & " " & " " & gikbn1.ToString() & "= 1))"
        ' The HCD range check applies in both modes, and between includes both ends, 300 and 887.
        sql = sql & " " & " and" & " " & " tb1.HCD between 300 and 887"
        ' DIV is fixed to 01 here, and every Refer2 lookup below uses the same DIV 01.
        sql = sql & " " & " and" & " " & " tb1.DIV = 01" & " "

        Try
            ' ExecuteSql2 returns an open reader. An empty result skips the loop, and rtn still
            ' becomes True.
            tmpReader = _database.ExecuteSql2(sql)
            If tmpReader.HasRows Then
                ' The loop runs once per selected row and ends when Read returns False.
                Do Until tmpReader.Read = False
                    ' CDate raises an error for a NENDO value that cannot be read as a date. The
                    ' Catch block then aborts the whole run, including rows not yet processed.
                    Dim datNENDO As Date = CDate(tmpReader("tb1_NENDO")) ' V02_0451
                    ' V2.10 20160830 start
                    Dim wk_J0011 As Decimal = Refer2("JISY07031", "J0011", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    ' wk_J0011 (above), wk_J0015 and wk_J0024 are read from JISY07031 for this
                    ' row's key. They serve only as divisors for the J5213, J5218 and J5220 ratios
                    ' written near the end.
                    Dim wk_J0015 As Decimal = Refer2("JISY07031", "J0015", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    Dim wk_J0024 As Decimal = Refer2("JISY07031", "J0024", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "")
                    ' V2.10 20160830 end
                    Dim J3021 As Decimal = Refer2("JISY07012", "J3021", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "") + Refer2("JISY07022", "J3021", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "") ' V1.15
                    ' J3021 (above) and J3031 are each the sum of the same column from JISY07012
                    ' and JISY07022. The values stored in this row are not used. Each Refer2 call
                    ' is a separate lookup, so one row triggers many queries.
                    Dim J3031 As Decimal = Refer2("JISY07012", "J3031", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "") + Refer2("JISY07022", "J3031", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "") ' V1.15
                    ' CDec on a column holding DBNull raises InvalidCastException, which ends the
                    ' run through the Catch block.
                    Dim J304101 As Decimal = CDec(tmpReader("tb1_J304101"))
                    Dim J304102 As Decimal = CDec(tmpReader("tb1_J304102"))
                    Dim J304103 As Decimal = CDec(tmpReader("tb1_J304103"))
                    Dim J304104 As Decimal = CDec(tmpReader("tb1_J304104"))
                    Dim J304105 As Decimal = CDec(tmpReader("tb1_J304105"))
                    Dim J304106 As Decimal = CDec(tmpReader("tb1_J304106"))
                    Dim J304107 As Decimal = CDec(tmpReader("tb1_J304107"))
                    Dim J304201 As Decimal = CDec(tmpReader("tb1_J304201"))
                    Dim J304202 As Decimal = CDec(tmpReader("tb1_J304202"))
                    Dim J304203 As Decimal = CDec(tmpReader("tb1_J304203"))
                    Dim J304204 As Decimal = CDec(tmpReader("tb1_J304204"))
                    Dim J304205 As Decimal = CDec(tmpReader("tb1_J304205"))
                    Dim J304206 As Decimal = CDec(tmpReader("tb1_J304206"))
                    Dim J304207 As Decimal = CDec(tmpReader("tb1_J304207"))
                    Dim J304701 As Decimal = CDec(tmpReader("tb1_J304701"))
                    Dim J304702 As Decimal = CDec(tmpReader("tb1_J304702"))
                    Dim J304703 As Decimal = CDec(tmpReader("tb1_J304703"))
                    Dim J304704 As Decimal = CDec(tmpReader("tb1_J304704"))
                    Dim J304705 As Decimal = CDec(tmpReader("tb1_J304705"))
                    Dim J304706 As Decimal = CDec(tmpReader("tb1_J304706"))
                    Dim J304707 As Decimal = CDec(tmpReader("tb1_J304707"))
                    Dim J304801 As Decimal = CDec(tmpReader("tb1_J304801"))
                    Dim J304802 As Decimal = CDec(tmpReader("tb1_J304802"))
                    Dim J304803 As Decimal = CDec(tmpReader("tb1_J304803"))
                    Dim J304804 As Decimal = CDec(tmpReader("tb1_J304804"))
                    Dim J304805 As Decimal = CDec(tmpReader("tb1_J304805"))
                    Dim J304806 As Decimal = CDec(tmpReader("tb1_J304806"))
                    Dim J304807 As Decimal = CDec(tmpReader("tb1_J304807"))
                    Dim J304501 As Decimal = CDec(tmpReader("tb1_J304501"))
                    Dim J304502 As Decimal = CDec(tmpReader("tb1_J304502"))
                    Dim J304503 As Decimal = CDec(tmpReader("tb1_J304503"))
                    Dim J304504 As Decimal = CDec(tmpReader("tb1_J304504"))
                    Dim J304505 As Decimal = CDec(tmpReader("tb1_J304505"))
                    Dim J304506 As Decimal = CDec(tmpReader("tb1_J304506"))
                    Dim J304507 As Decimal = CDec(tmpReader("tb1_J304507"))
                    ' J3201 is the sum of the seven J3041xx parts, and J3205 is the sum of the
                    ' seven J3045xx parts. For example, seven parts of 10 each give 70.
                    Dim J3201 As Decimal = J304101 + J304102 + J304103 + J304104 + J304105 + J304106 + J304107
                    Dim J3205 As Decimal = J304501 + J304502 + J304503 + J304504 + J304505 + J304506 + J304507
                    ' J3211 adds the two looked-up values to J3201. With J3021 = 5, J3031 = 3 and
                    ' J3201 = 70, the result is 78.
                    Dim J3211 As Decimal = J3021 + J3031 + J3201
                    ' J3212, J3217, J3218 and the J42xx values below are taken as stored and
                    ' written back unchanged.
                    Dim J3212 As Decimal = CDec(tmpReader("tb1_J3212"))
                    Dim J3217 As Decimal = CDec(tmpReader("tb1_J3217"))
                    Dim J3218 As Decimal = CDec(tmpReader("tb1_J3218"))
                    ' J3215 follows the same pattern as J3211 but uses J3205 in place of J3201.
                    Dim J3215 As Decimal = J3021 + J3031 + J3205
                    Dim J4212 As Decimal = CDec(tmpReader("tb1_J4212"))
                    Dim J4217 As Decimal = CDec(tmpReader("tb1_J4217"))
                    Dim J4218 As Decimal = CDec(tmpReader("tb1_J4218"))
                    ' The column argument is the expression "J1212+J2212", so one lookup returns
                    ' the combined value. J3212 and J4212 from this row are added to it. For
                    ' example, 40 + 12 + 8 = 60.
                    Dim J5212 As Decimal = Refer2("JISY07031", "J1212+J2212", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "") + J3212 + J4212
                    ' J5217 combines J1217+J2217 from JISY07031 with this row's J3217 and J4217.
                    Dim J5217 As Decimal = Refer2("JISY07031", "J1217+J2217", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "") + J3217 + J4217
                    ' J5219 combines J1218+J2218 from JISY07031 with this row's J3218 and J4218.
                    Dim J5219 As Decimal = Refer2("JISY07031", "J1218+J2218", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "") + J3218 + J4218
                    Dim sSQL As String
                    ' The UPDATE also rewrites NENDO, TCD, HCD and DIV with the values just read,
                    ' so those columns keep their values. The row is located by PKSEQ alone.
                    sSQL = "UPDATE JISY07032 SET "
                    sSQL = sSQL & " NENDO =  '" & tmpReader("tb1_NENDO") & "'"
                    sSQL = sSQL & ",TCD =  " & tmpReader("tb1_TCD")
                    sSQL = sSQL & ",HCD =  " & tmpReader("tb1_HCD")
                    sSQL = sSQL & ",DIV =  " & tmpReader("tb1_DIV")
                    ' CHKKEY is written back as text, with single quotes doubled.
                    sSQL = sSQL & ",CHKKEY =  '" & Replace(tmpReader("tb1_CHKKEY").ToString(), "'", "''") & "'"
                    ' Decimal values become SQL text through the & operator, which formats them
                    ' with the current culture.
                    sSQL = sSQL & ",J3021 =  " & J3021
                    sSQL = sSQL & ",J3031 =  " & J3031
                    ' The J3042xx, J3047xx and J3048xx parts are written back as read. The J3041xx
                    ' and J3045xx parts are read but not included in the SET list.
                    sSQL = sSQL & ",J304201 =  " & J304201
                    sSQL = sSQL & ",J304202 =  " & J304202
                    sSQL = sSQL & ",J304203 =  " & J304203
                    sSQL = sSQL & ",J304204 =  " & J304204
                    sSQL = sSQL & ",J304205 =  " & J304205
                    sSQL = sSQL & ",J304206 =  " & J304206
                    sSQL = sSQL & ",J304207 =  " & J304207
                    sSQL = sSQL & ",J304701 =  " & J304701
                    sSQL = sSQL & ",J304702 =  " & J304702
                    sSQL = sSQL & ",J304703 =  " & J304703
                    sSQL = sSQL & ",J304704 =  " & J304704
                    sSQL = sSQL & ",J304705 =  " & J304705
                    sSQL = sSQL & ",J304706 =  " & J304706
                    sSQL = sSQL & ",J304707 =  " & J304707
                    sSQL = sSQL & ",J304801 =  " & J304801
                    sSQL = sSQL & ",J304802 =  " & J304802
                    sSQL = sSQL & ",J304803 =  " & J304803
                    sSQL = sSQL & ",J304804 =  " & J304804
                    sSQL = sSQL & ",J304805 =  " & J304805
                    sSQL = sSQL & ",J304806 =  " & J304806
                    sSQL = sSQL & ",J304807 =  " & J304807
                    sSQL = sSQL & ",J3201 =  " & J3201
                    ' J3202, J3207 and J3208 are computed inline as seven-part sums, in the same
                    ' way as J3201 and J3205.
                    sSQL = sSQL & ",J3202 =  " & J304201 + J304202 + J304203 + J304204 + J304205 + J304206 + J304207
                    sSQL = sSQL & ",J3207 =  " & J304701 + J304702 + J304703 + J304704 + J304705 + J304706 + J304707
                    sSQL = sSQL & ",J3208 =  " & J304801 + J304802 + J304803 + J304804 + J304805 + J304806 + J304807
                    sSQL = sSQL & ",J3205 =  " & J3205
                    sSQL = sSQL & ",J3211 =  " & J3211
                    sSQL = sSQL & ",J3212 =  " & J3212
                    sSQL = sSQL & ",J3217 =  " & J3217
                    sSQL = sSQL & ",J3218 =  " & J3218
                    sSQL = sSQL & ",J3215 =  " & J3215
                    sSQL = sSQL & ",J4212 =  " & J4212
                    sSQL = sSQL & ",J4217 =  " & J4217
                    sSQL = sSQL & ",J4218 =  " & J4218
                    ' J5211 is J2211 from JISY07031 plus the J3211 computed above.
                    sSQL = sSQL & ",J5211 =  " & Refer2("JISY07031", "J2211", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "") + J3211
                    sSQL = sSQL & ",J5212 =  " & J5212
                    sSQL = sSQL & ",J5217 =  " & J5217
                    sSQL = sSQL & ",J5219 =  " & J5219
                    ' J5215 is J2215 from JISY07031 plus the J3215 computed above.
                    sSQL = sSQL & ",J5215 =  " & Refer2("JISY07031", "J2215", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "") + J3215
                    ' A zero divisor writes 0 and skips the division. Otherwise the quotient is
                    ' passed to _common.Round with 3 and ROUND_DOWN. For example, J5212 = 1000 and
                    ' wk_J0011 = 3 give 333.33... before rounding.
                    sSQL = sSQL & ",J5213 =  " & If(wk_J0011 = 0, 0, _common.Round(J5212 / wk_J0011, 3, enmRoundType.ROUND_DOWN)) ' V02_0451
                    ' This is the same guard and rounding, applied to J5217 over wk_J0015.
                    sSQL = sSQL & ",J5218 =  " & If(wk_J0015 = 0, 0, _common.Round(J5217 / wk_J0015, 3, enmRoundType.ROUND_DOWN)) ' V02_0451
                    ' This is the same guard and rounding, applied to J5219 over wk_J0024.
                    sSQL = sSQL & ",J5220 =  " & If(wk_J0024 = 0, 0, _common.Round(J5219 / wk_J0024, 3, enmRoundType.ROUND_DOWN)) ' V02_0451
                    ' J2191, J3191 and J5191 are each the sum of the same column from JISY07012
                    ' and JISY07022, looked up with this row's key.
                    sSQL = sSQL & ",J2191 =  " & Refer2("JISY07012", "J2191", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "") + Refer2("JISY07022", "J2191", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "") ' V1.15
                    sSQL = sSQL & ",J3191 =  " & Refer2("JISY07012", "J3191", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "") + Refer2("JISY07022", "J3191", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "") ' V1.15
                    sSQL = sSQL & ",J5191 =  " & Refer2("JISY07012", "J5191", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "") + Refer2("JISY07022", "J5191", "NENDO = '" & tmpReader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & tmpReader("tb1_TCD") & " And " & "HCD" & " = " & tmpReader("tb1_HCD") & " And " & "DIV" & " = " & "01", "") ' V1.15
                    ' Each statement ends with a semicolon and updates exactly the row identified
                    ' by the PKSEQ read in this iteration.
                    sSQL = sSQL & " where PKSEQ = " & tmpReader("tb1_PKSEQ") & ";"
                    ' Each row's update runs immediately, while the select reader is still open,
                    ' before the next row is read.
                    _database.ExecuteSql(sSQL)
                Loop
            End If

            ' This line is reached only after every selected row has been updated.
            rtn = True
        Catch ex As Exception
            ' The new exception's message starts with the method name, and the original error is
            ' kept as the inner exception.
            Throw New Exception("J06032更52 " & ex.Message, ex)
        Finally
            ' The null check covers a failure inside ExecuteSql2, before any reader has been
            ' assigned.
            If tmpReader IsNot Nothing Then
                tmpReader.Dispose()
            End If
        End Try

        ' Any failure leaves through the Throw above, so this line returns True.
        Return rtn
    End Function

End Class

' Recomputes the derived amount, rate and total columns of JISY0832 for one fiscal year and
' prefecture, then writes them back one row at a time. A single SELECT streams the rows through an
' ODBC reader. It is filtered by the class members FiscalYear, PrefectureNumber and InsurerNumber
' and by the scope argument. For each row the code reads the input columns, fetches coefficients
' from JISY08F22B and the 基礎率 table through Refer2, builds sub-totals block by block, and sends
' one UPDATE keyed by PKSEQ through _database.ExecuteSql while the reader is still open. Every
' block feeds the grand totals J0191 and J0192 and their ratio J0193. Failures are rethrown
' wrapped with the method name, and the reader is disposed on every path.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 chooses the insurer scope. 0 restricts the rows to the insurer in InsurerNumber. 1
    ''' takes every insurer whose 保険者マスタ row has SEL = 1. Any other value makes both branches of the
    ''' filter false, so no row is read or updated and the method still returns True.
    ''' </summary>
    Function J07026更(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 handed back a reader
        ' before an exception. The reader must stay open for the whole loop, because rows are read
        ' and updated in the same pass.
        Dim OdrJ As OdbcDataReader = Nothing

        ' Stays False until the loop finishes without an exception; this is the value the method
        ' actually returns.
        Dim rtn As Boolean = False         '   RETURN CODE

        ' Holds the SELECT first and is then overwritten for each row with that row's UPDATE. This
        ' reuse only works because the SELECT text has already been sent by the time the loop
        ' starts.
        Dim strSQLJ As String

        J07026更 = False

        ' Every column is aliased with a tb1_ prefix, and the loop reads values only by those
        ' alias strings. Renaming a column or alias therefore means changing the matching OdrJ
        ' lookup too.
        strSQLJ = "select "

        ' PKSEQ becomes the key in each UPDATE's WHERE clause. NENDO, TCD and HCD are reused in
        ' every Refer2 filter, so each coefficient lookup matches the same year, prefecture and
        ' insurer as the row being updated.
        strSQLJ = strSQLJ & " tb1.PKSEQ as tb1_PKSEQ"
        strSQLJ = strSQLJ & ",tb1.NENDO as tb1_NENDO"
        strSQLJ = strSQLJ & ",tb1.TUKI as tb1_TUKI"
        strSQLJ = strSQLJ & ",tb1.TCD as tb1_TCD"
        strSQLJ = strSQLJ & ",tb1.HCD as tb1_HCD"
        strSQLJ = strSQLJ & ",tb1.DIV as tb1_DIV"
        strSQLJ = strSQLJ & ",tb1.CHKKEY as tb1_CHKKEY"
        ' J0001 is overwritten with 率 from the 基礎率 table for the row's year and 区分コード 09. The same
        ' rate is used in J0139 and J0169, so it is fetched before those values are computed.
        strSQLJ = strSQLJ & ",tb1.J0001 as tb1_J0001"
        ' In the first block, J0011, J0012, J0015, J0016 and J0017 are inputs. The loop writes
        ' J0013 = J0011 − J0012 − J0015 − J0016, J0018 = J0011 − J0015 and J0019 = J0012 + J0017.
        ' For example, inputs 1,000, 200, 100, 50 and 30 give J0013 = 650, J0018 = 900 and J0019 =
        ' 230.
        strSQLJ = strSQLJ & ",tb1.J0011 as tb1_J0011"
        strSQLJ = strSQLJ & ",tb1.J0012 as tb1_J0012"
        strSQLJ = strSQLJ & ",tb1.J0013 as tb1_J0013"
        strSQLJ = strSQLJ & ",tb1.J0015 as tb1_J0015"
        strSQLJ = strSQLJ & ",tb1.J0016 as tb1_J0016"
        strSQLJ = strSQLJ & ",tb1.J0017 as tb1_J0017"
        strSQLJ = strSQLJ & ",tb1.J0018 as tb1_J0018"
        strSQLJ = strSQLJ & ",tb1.J0019 as tb1_J0019"
        ' J0021–J0023 are replaced with JISY08F22B columns J1501–J1503, and J0025–J0027 with
        ' J1504–J1506. J0028 and J0029 come from J1508 and J1509. These two are held in variables
        ' because they are also added into J0061 and J0062.
        strSQLJ = strSQLJ & ",tb1.J0021 as tb1_J0021"
        strSQLJ = strSQLJ & ",tb1.J0022 as tb1_J0022"
        strSQLJ = strSQLJ & ",tb1.J0023 as tb1_J0023"
        strSQLJ = strSQLJ & ",tb1.J0025 as tb1_J0025"
        strSQLJ = strSQLJ & ",tb1.J0026 as tb1_J0026"
        strSQLJ = strSQLJ & ",tb1.J0027 as tb1_J0027"
        strSQLJ = strSQLJ & ",tb1.J0028 as tb1_J0028"
        strSQLJ = strSQLJ & ",tb1.J0029 as tb1_J0029"
        ' The 30s block follows the first block's pattern: J0033 = J0031 − J0032 − J0035 − J0036
        ' and J0038 = J0031 − J0035. J0039 is 9/10 of J0038, rounded with ROUND_DOWN to whole
        ' units, plus J0037. For example, J0031 = 500,005, J0035 = 5 and J0037 = 1,000 give J0038
        ' = 500,000 and J0039 = 450,000 + 1,000 = 451,000.
        strSQLJ = strSQLJ & ",tb1.J0031 as tb1_J0031"
        strSQLJ = strSQLJ & ",tb1.J0032 as tb1_J0032"
        strSQLJ = strSQLJ & ",tb1.J0033 as tb1_J0033"
        strSQLJ = strSQLJ & ",tb1.J0035 as tb1_J0035"
        strSQLJ = strSQLJ & ",tb1.J0036 as tb1_J0036"
        strSQLJ = strSQLJ & ",tb1.J0037 as tb1_J0037"
        strSQLJ = strSQLJ & ",tb1.J0038 as tb1_J0038"
        strSQLJ = strSQLJ & ",tb1.J0039 as tb1_J0039"
        ' J0041–J0043 take JISY08F22B J2501–J2503, and J0045–J0047 take J2504–J2506. J0048 and
        ' J0049 come from J2508 and J2509 and also feed J0061 and J0062.
        strSQLJ = strSQLJ & ",tb1.J0041 as tb1_J0041"
        strSQLJ = strSQLJ & ",tb1.J0042 as tb1_J0042"
        strSQLJ = strSQLJ & ",tb1.J0043 as tb1_J0043"
        strSQLJ = strSQLJ & ",tb1.J0045 as tb1_J0045"
        strSQLJ = strSQLJ & ",tb1.J0046 as tb1_J0046"
        strSQLJ = strSQLJ & ",tb1.J0047 as tb1_J0047"
        strSQLJ = strSQLJ & ",tb1.J0048 as tb1_J0048"
        strSQLJ = strSQLJ & ",tb1.J0049 as tb1_J0049"
        ' The 50s block mirrors the 30s block: J0053 = J0051 − J0052 − J0055 − J0056 and J0058 =
        ' J0051 − J0055. J0059 is 9/10 of J0058, rounded with ROUND_DOWN, plus J0057. The rounded
        ' part is formatted, converted with CDbl and added as Double before CDec.
        strSQLJ = strSQLJ & ",tb1.J0051 as tb1_J0051"
        strSQLJ = strSQLJ & ",tb1.J0052 as tb1_J0052"
        strSQLJ = strSQLJ & ",tb1.J0053 as tb1_J0053"
        strSQLJ = strSQLJ & ",tb1.J0055 as tb1_J0055"
        strSQLJ = strSQLJ & ",tb1.J0056 as tb1_J0056"
        strSQLJ = strSQLJ & ",tb1.J0057 as tb1_J0057"
        strSQLJ = strSQLJ & ",tb1.J0058 as tb1_J0058"
        strSQLJ = strSQLJ & ",tb1.J0059 as tb1_J0059"
        ' J0061 = J0018 + J0028 + J0038 + J0048 + J0058, and J0062 is the same sum over J0019,
        ' J0029, J0039, J0049 and J0059. For example, 100 + 2 + 300 + 4 + 500 gives J0061 = 906.
        ' The SET clause recomputes these sums inline from the same variables, so a change to one
        ' formula must be mirrored in the other.
        strSQLJ = strSQLJ & ",tb1.J0061 as tb1_J0061"
        strSQLJ = strSQLJ & ",tb1.J0062 as tb1_J0062"
        ' In the 70s block, J0073 = J0071 − J0072 − J0075 − J0076 and J0078 = J0071 − J0075. J0079
        ' is a plain copy of J0072, with no rounding or rate applied.
        strSQLJ = strSQLJ & ",tb1.J0071 as tb1_J0071"
        strSQLJ = strSQLJ & ",tb1.J0072 as tb1_J0072"
        strSQLJ = strSQLJ & ",tb1.J0073 as tb1_J0073"
        strSQLJ = strSQLJ & ",tb1.J0075 as tb1_J0075"
        strSQLJ = strSQLJ & ",tb1.J0076 as tb1_J0076"
        strSQLJ = strSQLJ & ",tb1.J0078 as tb1_J0078"
        strSQLJ = strSQLJ & ",tb1.J0079 as tb1_J0079"
        ' J0081–J0083 take JISY08F22B J3501–J3503, and J0085–J0086 take J3504–J3505. J0088 and
        ' J0089 come from J3508 and J3509 and are also summed into J0121 and J0122.
        strSQLJ = strSQLJ & ",tb1.J0081 as tb1_J0081"
        strSQLJ = strSQLJ & ",tb1.J0082 as tb1_J0082"
        strSQLJ = strSQLJ & ",tb1.J0083 as tb1_J0083"
        strSQLJ = strSQLJ & ",tb1.J0085 as tb1_J0085"
        strSQLJ = strSQLJ & ",tb1.J0086 as tb1_J0086"
        strSQLJ = strSQLJ & ",tb1.J0088 as tb1_J0088"
        strSQLJ = strSQLJ & ",tb1.J0089 as tb1_J0089"
        ' In the 90s block, J0093 = J0091 − J0092 − J0095 − J0096 and J0098 = J0091 − J0095. J0099
        ' is written straight from J0092.
        strSQLJ = strSQLJ & ",tb1.J0091 as tb1_J0091"
        strSQLJ = strSQLJ & ",tb1.J0092 as tb1_J0092"
        strSQLJ = strSQLJ & ",tb1.J0093 as tb1_J0093"
        strSQLJ = strSQLJ & ",tb1.J0095 as tb1_J0095"
        strSQLJ = strSQLJ & ",tb1.J0096 as tb1_J0096"
        strSQLJ = strSQLJ & ",tb1.J0098 as tb1_J0098"
        strSQLJ = strSQLJ & ",tb1.J0099 as tb1_J0099"
        ' J0101–J0103 take JISY08F22B J4501–J4503, and J0105–J0106 take J4504–J4505. J0108 and
        ' J0109 come from J4508 and J4509 and are also summed into J0121 and J0122.
        strSQLJ = strSQLJ & ",tb1.J0101 as tb1_J0101"
        strSQLJ = strSQLJ & ",tb1.J0102 as tb1_J0102"
        strSQLJ = strSQLJ & ",tb1.J0103 as tb1_J0103"
        strSQLJ = strSQLJ & ",tb1.J0105 as tb1_J0105"
        strSQLJ = strSQLJ & ",tb1.J0106 as tb1_J0106"
        strSQLJ = strSQLJ & ",tb1.J0108 as tb1_J0108"
        strSQLJ = strSQLJ & ",tb1.J0109 as tb1_J0109"
        ' In the 110s block, J0113 = J0111 − J0112 − J0115 − J0116 and J0118 = J0111 − J0115.
        ' J0119 is copied from J0112.
        strSQLJ = strSQLJ & ",tb1.J0111 as tb1_J0111"
        strSQLJ = strSQLJ & ",tb1.J0112 as tb1_J0112"
        strSQLJ = strSQLJ & ",tb1.J0113 as tb1_J0113"
        strSQLJ = strSQLJ & ",tb1.J0115 as tb1_J0115"
        strSQLJ = strSQLJ & ",tb1.J0116 as tb1_J0116"
        strSQLJ = strSQLJ & ",tb1.J0118 as tb1_J0118"
        strSQLJ = strSQLJ & ",tb1.J0119 as tb1_J0119"
        ' J0121 = J0078 + J0088 + J0098 + J0108 + J0118, and J0122 is the same sum over J0079,
        ' J0089, J0099, J0109 and J0119. Both totals are computed into variables first because
        ' J0191 and J0192 need them.
        strSQLJ = strSQLJ & ",tb1.J0121 as tb1_J0121"
        strSQLJ = strSQLJ & ",tb1.J0122 as tb1_J0122"
        ' In the 130s block, J0133 = J0131 − J0132 − J0135 − J0136 and J0138 = J0131 − J0135.
        ' J0139 is built from J0138 and the 基礎率 value in two separately rounded parts.
        strSQLJ = strSQLJ & ",tb1.J0131 as tb1_J0131"
        strSQLJ = strSQLJ & ",tb1.J0132 as tb1_J0132"
        strSQLJ = strSQLJ & ",tb1.J0133 as tb1_J0133"
        strSQLJ = strSQLJ & ",tb1.J0135 as tb1_J0135"
        strSQLJ = strSQLJ & ",tb1.J0136 as tb1_J0136"
        strSQLJ = strSQLJ & ",tb1.J0137 as tb1_J0137"
        strSQLJ = strSQLJ & ",tb1.J0138 as tb1_J0138"
        strSQLJ = strSQLJ & ",tb1.J0139 as tb1_J0139"
        ' In the 140s block, J0143 = J0141 − J0142 − J0145 − J0146, J0148 = J0141 − J0145 and
        ' J0149 = J0142 + J0147.
        strSQLJ = strSQLJ & ",tb1.J0141 as tb1_J0141"
        strSQLJ = strSQLJ & ",tb1.J0142 as tb1_J0142"
        strSQLJ = strSQLJ & ",tb1.J0143 as tb1_J0143"
        strSQLJ = strSQLJ & ",tb1.J0145 as tb1_J0145"
        strSQLJ = strSQLJ & ",tb1.J0146 as tb1_J0146"
        strSQLJ = strSQLJ & ",tb1.J0147 as tb1_J0147"
        strSQLJ = strSQLJ & ",tb1.J0148 as tb1_J0148"
        strSQLJ = strSQLJ & ",tb1.J0149 as tb1_J0149"
        ' J0151 = J0138 + J0148 and J0152 = J0139 + J0149. These totals then enter J0191 and
        ' J0192.
        strSQLJ = strSQLJ & ",tb1.J0151 as tb1_J0151"
        strSQLJ = strSQLJ & ",tb1.J0152 as tb1_J0152"
        ' In the 160s block, J0163 = J0161 − J0162 − J0165 − J0166 and J0168 = J0161 − J0165.
        ' J0169 is J0168 × (0.9 + 基礎率), rounded once with ROUND_DOWN. Because 0.9 is a Double
        ' literal, the product is computed in Double and passed through CDec before rounding. For
        ' example, J0168 = 200,000 and a rate of 0.05 give 190,000.
        strSQLJ = strSQLJ & ",tb1.J0161 as tb1_J0161"
        strSQLJ = strSQLJ & ",tb1.J0162 as tb1_J0162"
        strSQLJ = strSQLJ & ",tb1.J0163 as tb1_J0163"
        strSQLJ = strSQLJ & ",tb1.J0165 as tb1_J0165"
        strSQLJ = strSQLJ & ",tb1.J0166 as tb1_J0166"
        strSQLJ = strSQLJ & ",tb1.J0167 as tb1_J0167"
        strSQLJ = strSQLJ & ",tb1.J0168 as tb1_J0168"
        strSQLJ = strSQLJ & ",tb1.J0169 as tb1_J0169"
        ' In the 170s block, J0173 = J0171 − J0172 − J0175 − J0176, J0178 = J0171 − J0175 and
        ' J0179 = J0172 + J0177.
        strSQLJ = strSQLJ & ",tb1.J0171 as tb1_J0171"
        strSQLJ = strSQLJ & ",tb1.J0172 as tb1_J0172"
        strSQLJ = strSQLJ & ",tb1.J0173 as tb1_J0173"
        strSQLJ = strSQLJ & ",tb1.J0175 as tb1_J0175"
        strSQLJ = strSQLJ & ",tb1.J0176 as tb1_J0176"
        strSQLJ = strSQLJ & ",tb1.J0177 as tb1_J0177"
        strSQLJ = strSQLJ & ",tb1.J0178 as tb1_J0178"
        strSQLJ = strSQLJ & ",tb1.J0179 as tb1_J0179"
        ' J0181 = J0168 + J0178 and J0182 = J0169 + J0179. This pairs the 160s and 170s blocks in
        ' the same way that J0151 and J0152 pair the 130s and 140s blocks.
        strSQLJ = strSQLJ & ",tb1.J0181 as tb1_J0181"
        strSQLJ = strSQLJ & ",tb1.J0182 as tb1_J0182"
        ' J0191 = J0061 + J0121 + J0151 + J0181, and J0192 = J0062 + J0122 + J0152 + J0182. J0193
        ' is J0192 / J0191, rounded to 8 decimals in ROUND_OFF mode and formatted with exactly
        ' eight places, or 0 when J0191 is 0. The If operator skips the division in that case,
        ' since Decimal division by zero would throw. For example, J0191 = 3 and J0192 = 1 give
        ' 0.33333333.
        strSQLJ = strSQLJ & ",tb1.J0191 as tb1_J0191"
        strSQLJ = strSQLJ & ",tb1.J0192 as tb1_J0192"
        strSQLJ = strSQLJ & ",tb1.J0193 as tb1_J0193"

        ' The tb1 alias is needed because the correlated subquery in the filter matches 保険者マスタ on
        ' tb1.TCD and tb1.HCD, and every column is read back under its tb1_ alias.
        strSQLJ = strSQLJ & " from JISY0832 as tb1"

        ' FiscalYear is quoted as a string, while PrefectureNumber, InsurerNumber and gikbn1 are
        ' inserted as bare numbers. gikbn1 therefore becomes a constant comparison that the
        ' database evaluates. With gikbn1 = 0 the text reads "(tb1.HCD = n and 0 = 0) or (... and
        ' 0= 1)", leaving only the single-insurer branch. A row with no 保険者マスタ entry gets NULL
        ' from the subquery and never matches branch 1. The final range limits HCD to 1 through
        ' 299 in either mode, since 001 is the numeric literal 1.
        strSQLJ = strSQLJ & "  where tb1.NENDO =  '" & FiscalYear & "' " _
            & " and " _
            & " tb1.TCD =  " & PrefectureNumber.ToString _
            & "  and " _
            & " (" _
            & "(tb1.HCD =  " & InsurerNumber.ToString _
            & "  and   " _
            & gikbn1.ToString & " = 0)" _
            & " or " _
            & "( " _
            & "(select SEL from 保険者マスタ where " _
            & " TCD = tb1.TCD " _
            & " and " _
            & " HCD = tb1.HCD)" _
            & "  = 1 " _
            & " and   " _
            & gikbn1.ToString & "= 1" _
            & ")" _
            & ")" _
            & "  and " _
            & " tb1.HCD between 001 and 299 "


        ' The query, every Refer2 lookup and every per-row UPDATE run inside this block, so a
        ' failure at any of those points reaches the single Catch below.
        Try


            ' The reader returned here is consumed row by row while each row's UPDATE goes through
            ' _database.ExecuteSql. Reading and writing therefore overlap, rather than all rows
            ' being loaded first.
            OdrJ = _database.ExecuteSql2(strSQLJ)

            ' With no matching rows the loop is skipped and rtn is still set to True, so an empty
            ' selection is not reported as an error.
            If OdrJ.HasRows Then

                ' Each pass reads the inputs by alias and fetches the JISY08F22B coefficients with
                ' the row's NENDO, TCD and HCD. It then computes derived values in dependency
                ' order, because later totals use earlier results, and only then assembles the SET
                ' clause. Option Strict Off lets the reader's Object values convert implicitly to
                ' Date and Decimal. A DBNull or non-numeric value therefore raises a cast
                ' exception that stops the whole run through the Catch.
                While OdrJ.Read()

                    '処理年度
                    Dim w_J0010 As Date = OdrJ("tb1_NENDO")

                    'J0011 収入金額(釈前)
                    Dim w_J0011 As Decimal = OdrJ("tb1_J0011")

                    'J0012 収入金額(釈後)
                    Dim w_J0012 As Decimal = OdrJ("tb1_J0012")

                    'J0015 収入金額(除前)	　基礎	　制限法２０の２
                    Dim w_J0015 As Decimal = OdrJ("tb1_J0015")

                    'J0016 収入金額(除後)	　基礎	　制限法２０の２
                    Dim w_J0016 As Decimal = OdrJ("tb1_J0016")

                    'J0017    収入金額（調整）　基礎　制限法２０の２
                    Dim w_J0017 As Decimal = OdrJ("tb1_J0017")

                    'J0028    広域調整率　H　本算定　算出係数（G）
                    Dim w_J0028 As Decimal = Refer2("JISY08F22B", "J1508", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0029    広域調整率　I　本算定　算出係数（H）
                    Dim w_J0029 As Decimal = Refer2("JISY08F22B", "J1509", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0031
                    Dim w_J0031 As Decimal = OdrJ("tb1_J0031")

                    'J0032
                    Dim w_J0032 As Decimal = OdrJ("tb1_J0032")

                    'J0035 収入金額(調整)	　平成22年度以降	(B)
                    Dim w_J0035 As Decimal = OdrJ("tb1_J0035")

                    'J0036 収入金額(調整)	　平成22年度以降	(C)
                    Dim w_J0036 As Decimal = OdrJ("tb1_J0036")

                    'J0037 制限法20の2	（A相当額）の　2
                    Dim w_J0037 As Decimal = OdrJ("tb1_J0037")

                    'J0048    広域調整率　H　平成22年度以降　本算定　算出係数（G）
                    Dim w_J0048 As Decimal = Refer2("JISY08F22B", "J2508", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0049    広域調整率　I　平成22年度以降　本算定　算出係数（H）
                    Dim w_J0049 As Decimal = Refer2("JISY08F22B", "J2509", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0051
                    Dim w_J0051 As Decimal = OdrJ("tb1_J0051")

                    'J0052
                    Dim w_J0052 As Decimal = OdrJ("tb1_J0052")

                    'J0055 収入金額(調整)	　平成23年度以降	(B)
                    Dim w_J0055 As Decimal = OdrJ("tb1_J0055")

                    'J0056 収入金額(調整)	　平成23年度以降	(C)
                    Dim w_J0056 As Decimal = OdrJ("tb1_J0056")

                    'J0057 制限法20の2	（A相当額）の　3
                    Dim w_J0057 As Decimal = OdrJ("tb1_J0057")

                    'J0071 収入金額(調整)	　平成24年度以降	(1群）	(A)
                    Dim w_J0071 As Decimal = OdrJ("tb1_J0071")

                    'J0072 収入金額(調整)	　平成24年度以降	(2群）	(A)
                    Dim w_J0072 As Decimal = OdrJ("tb1_J0072")

                    'J0075 収入金額(調整)	　平成24年度以降	(1群）	(B)
                    Dim w_J0075 As Decimal = OdrJ("tb1_J0075")

                    'J0076 制限法20の2	（A相当額）の　4
                    Dim w_J0076 As Decimal = OdrJ("tb1_J0076")

                    'J0088    広域調整率　H　平成24年度以降　算出係数（G）
                    Dim w_J0088 As Decimal = Refer2("JISY08F22B", "J3508", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0089    広域調整率　I　平成24年度以降	　算出係数（H）
                    Dim w_J0089 As Decimal = Refer2("JISY08F22B", "J3509", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0091
                    Dim w_J0091 As Decimal = OdrJ("tb1_J0091")

                    'J0092    収入金額(調整)	　平成25年度以降	(2群）	(A)
                    Dim w_J0092 As Decimal = OdrJ("tb1_J0092")

                    'J0095    収入金額(調整)	　平成25年度以降	(1群）	(B)
                    Dim w_J0095 As Decimal = OdrJ("tb1_J0095")

                    'J0096    制限法20の2	（A相当額）の　5
                    Dim w_J0096 As Decimal = OdrJ("tb1_J0096")

                    'J0108    広域調整率　H平成25年度以降　算出係数（G）
                    Dim w_J0108 As Decimal = Refer2("JISY08F22B", "J4508", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0109    広域調整率　I平成25年度以降　算出係数（H）
                    Dim w_J0109 As Decimal = Refer2("JISY08F22B", "J4509", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0111
                    Dim w_J0111 As Decimal = OdrJ("tb1_J0111")

                    'J0112    収入金額(調整)	　平成26年度以降	(1群)	(B)
                    Dim w_J0112 As Decimal = OdrJ("tb1_J0112")

                    'J0115 収入金額(調整)	　平成26年度以降	(2群)	(A)
                    Dim w_J0115 As Decimal = OdrJ("tb1_J0115")

                    'J0116 収入金額(調整)	　平成26年度以降	(2群)	(B)
                    Dim w_J0116 As Decimal = OdrJ("tb1_J0116")

                    'J0131
                    Dim w_J0131 As Decimal = OdrJ("tb1_J0131")

                    'J0132 収入金額(調整)	　平成27年度以降	(2群)	(A)
                    Dim w_J0132 As Decimal = OdrJ("tb1_J0132")

                    'J0135
                    Dim w_J0135 As Decimal = OdrJ("tb1_J0135")

                    'J0136 収入金額(調整)	　平成27年度以降	(3群)	(A)
                    Dim w_J0136 As Decimal = OdrJ("tb1_J0136")

                    'J0141
                    Dim w_J0141 As Decimal = OdrJ("tb1_J0141")

                    'J0142
                    Dim w_J0142 As Decimal = OdrJ("tb1_J0142")

                    'J0145
                    Dim w_J0145 As Decimal = OdrJ("tb1_J0145")

                    'J0146
                    Dim w_J0146 As Decimal = OdrJ("tb1_J0146")

                    'J0147
                    Dim w_J0147 As Decimal = OdrJ("tb1_J0147")

                    'J0161
                    Dim w_J0161 As Decimal = OdrJ("tb1_J0161")

                    'J0162    収入金額(調整)	　平成28年度以降	(3群)	(A)
                    Dim w_J0162 As Decimal = OdrJ("tb1_J0162")

                    'J0165    収入金額(調整)	　平成28年度以降	(1)-(2)-(3)	（B)
                    Dim w_J0165 As Decimal = OdrJ("tb1_J0165")

                    'J0166    収入金額(調整)	　平成28年度以降	(4群)	(A)
                    Dim w_J0166 As Decimal = OdrJ("tb1_J0166")

                    'J0171
                    Dim w_J0171 As Decimal = OdrJ("tb1_J0171")

                    'J0172
                    Dim w_J0172 As Decimal = OdrJ("tb1_J0172")

                    'J0175
                    Dim w_J0175 As Decimal = OdrJ("tb1_J0175")

                    'J0176
                    Dim w_J0176 As Decimal = OdrJ("tb1_J0176")

                    'J0177
                    Dim w_J0177 As Decimal = OdrJ("tb1_J0177")

                    '基礎率
                    Dim w_J0001 As Decimal = Refer2("基礎率", "率", "年度 = '" & w_J0010 & "' And 区分コード = 09", "")

                    'J0018 収入金額(調整)	　本算定
                    Dim w_J0018 As Decimal = w_J0011 - w_J0015

                    'J0019 収入金額(調整)	　本算定
                    Dim w_J0019 As Decimal = w_J0012 + w_J0017

                    'J0038 収入金額(調整)	　平成22年度以降	　本算定	　算出係数（A）
                    Dim w_J0038 As Decimal = w_J0031 - w_J0035

                    'J0039 収入金額(調整)	　平成22年度以降	(A')
                    Dim w_J0039 As Decimal = CDec(CDbl(String.Format("{0:###,###,###,##0}", _common.Round(w_J0038 * 9 / 10, 0, enmRoundType.ROUND_DOWN))) + CDbl(w_J0037))

                    'J0058 収入金額(調整)	　平成23年度以降	　本算定	　算出係数（A）
                    Dim w_J0058 As Decimal = w_J0051 - w_J0055

                    'J0059 収入金額(調整)	　平成23年度以降	(A')
                    Dim w_J0059 As Decimal = CDec(CDbl(String.Format("{0:###,###,###,##0}", _common.Round(w_J0058 * 9 / 10, 0, enmRoundType.ROUND_DOWN))) + CDbl(w_J0057))

                    'J0061
                    Dim w_J0061 As Decimal = w_J0018 + w_J0028 + w_J0038 + w_J0048 + w_J0058

                    'J0062
                    Dim w_J0062 As Decimal = w_J0019 + w_J0029 + w_J0039 + w_J0049 + w_J0059

                    'J0078    収入金額(調整)	　平成24年度以降	　本算定	　算出係数（A）
                    Dim w_J0078 As Decimal = w_J0071 - w_J0075

                    'J0079
                    Dim w_J0079 As Decimal = w_J0072

                    'J0098    収入金額(調整)	　平成25年度以降	(1群)	　算出係数（A）
                    Dim w_J0098 As Decimal = w_J0091 - w_J0095

                    'J0099 収入金額(調整)	　平成25年度以降	(2群）	(A')
                    Dim w_J0099 As Decimal = w_J0092

                    'J0118    収入金額(調整)	　平成26年度以降	(1)-(2)
                    Dim w_J0118 As Decimal = w_J0111 - w_J0115

                    'J0119
                    Dim w_J0119 As Decimal = w_J0112

                    'J0121
                    Dim w_J0121 As Decimal = w_J0078 + w_J0088 + w_J0098 + w_J0108 + w_J0118

                    'J0122
                    Dim w_J0122 As Decimal = w_J0079 + w_J0089 + w_J0099 + w_J0109 + w_J0119

                    'J0138
                    Dim w_J0138 As Decimal = w_J0131 - w_J0135

                    'J0139    収入金額(調整)	　平成27年度以降	(1)-(2)	(B)
                    Dim w_J0139_1 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(w_J0138 * 9 / 10, 0, enmRoundType.ROUND_DOWN)))
                    ' J0139 is built from two halves of J0138, each rounded separately with
                    ' ROUND_DOWN to whole units: 9/10 of J0138 on the previous line, and J0138 ×
                    ' 基礎率 here. For example, J0138 = 1,000,000 with a rate of 0.05 gives 900,000
                    ' and 50,000. Each half is formatted with thousand separators and parsed back
                    ' with CDec. Because the halves are rounded separately, the sum can differ by
                    ' one from the single rounding used for J0169.
                    Dim w_J0139_2 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(w_J0138 * w_J0001, 0, enmRoundType.ROUND_DOWN)))
                    ' In the example above J0139 = 950,000. It is written to J0139 and also
                    ' carried into J0152 = J0139 + J0149, and from there into J0192 and J0193.
                    Dim w_J0139 As Decimal = w_J0139_1 + w_J0139_2

                    'J0148
                    Dim w_J0148 As Decimal = w_J0141 - w_J0145

                    'J0149
                    Dim w_J0149 As Decimal = w_J0142 + w_J0147

                    'J0151
                    Dim w_J0151 As Decimal = w_J0138 + w_J0148

                    'J0152
                    Dim w_J0152 As Decimal = w_J0139 + w_J0149

                    'J0168    収入金額(調整)	　平成28年度以降	(1)-(2)-(3)	(B)
                    Dim w_J0168 As Decimal = w_J0161 - w_J0165

                    'J0169    収入金額(調整)	　平成28年度以降	(1)-(2)	(B')	　本算定	　算出係数（ＢE')
                    Dim w_J0169 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(CDec(w_J0168 * (0.9 + w_J0001)), 0, enmRoundType.ROUND_DOWN)))

                    'J0178
                    Dim w_J0178 As Decimal = w_J0171 - w_J0175

                    'J0179
                    Dim w_J0179 As Decimal = w_J0172 + w_J0177

                    'J0181    広域調整率　K　（２）の調整額（B)に対応	　平成28年度以降	　本算定	　算出係数（BG）
                    Dim w_J0181 As Decimal = w_J0168 + w_J0178

                    'J0182    広域調整率　L　（２）の調整額（B)に対応	　平成28年度以降	　本算定	　算出係数（BH）
                    Dim w_J0182 As Decimal = w_J0169 + w_J0179

                    'J0191
                    Dim w_J0191 As Decimal = w_J0061 + w_J0121 + w_J0151 + w_J0181

                    'J0192
                    Dim w_J0192 As Decimal = w_J0062 + w_J0122 + w_J0152 + w_J0182


                    'set文の生成

                    strSQLJ = "UPDATE JISY0832 SET "

                    '基礎率
                    strSQLJ = strSQLJ & " J0001 =  " & w_J0001

                    'J0013 収入金額(調整)	　基礎
                    strSQLJ = strSQLJ & ",J0013 =  " & (w_J0011 - w_J0012 - w_J0015 - w_J0016)

                    'J0018 収入金額(調整)	　本算定
                    strSQLJ = strSQLJ & ",J0018 =  " & (w_J0011 - w_J0015)

                    'J0019 収入金額(調整)	　本算定
                    strSQLJ = strSQLJ & ",J0019 =  " & (w_J0012 + w_J0017)

                    'J0021 国調率（A）	　本算定
                    strSQLJ = strSQLJ & ",J0021 =  " & Refer2("JISY08F22B", "J1501", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0022 国調率（B）	　本算定
                    strSQLJ = strSQLJ & ",J0022 =  " & Refer2("JISY08F22B", "J1502", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0023 国調率（C）	　本算定
                    strSQLJ = strSQLJ & ",J0023 =  " & Refer2("JISY08F22B", "J1503", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0025 広域調整率　本算定
                    strSQLJ = strSQLJ & ",J0025 =  " & Refer2("JISY08F22B", "J1504", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0026 広域調整率　本算定
                    strSQLJ = strSQLJ & ",J0026 =  " & Refer2("JISY08F22B", "J1505", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0027 広域調整率　本算定
                    strSQLJ = strSQLJ & ",J0027 =  " & Refer2("JISY08F22B", "J1506", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0028    広域調整率　H　本算定　算出係数（G）
                    strSQLJ = strSQLJ & ",J0028 =  " & w_J0028

                    'J0029    広域調整率　I　本算定　算出係数（H）
                    strSQLJ = strSQLJ & ",J0029 =  " & w_J0029

                    'J0033 収入金額(調整)	　平成22年度以降　算出係数（A）
                    strSQLJ = strSQLJ & ",J0033 =  " & (w_J0031 - w_J0032 - w_J0035 - w_J0036)

                    'J0038 収入金額(調整)	　平成22年度以降	　本算定	　算出係数（A）
                    strSQLJ = strSQLJ & ",J0038 =  " & (w_J0031 - w_J0035)

                    'J0039 収入金額(調整)	　平成22年度以降	(A’)
                    strSQLJ = strSQLJ & ",J0039 =  " & w_J0039

                    'J0041 国調率（A）	　平成22年度以降	　本算定	　算出係数（D）
                    strSQLJ = strSQLJ & ",J0041 =  " & Refer2("JISY08F22B", "J2501", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0042 国調率（B）	　平成22年度以降	　本算定	　算出係数（E）
                    strSQLJ = strSQLJ & ",J0042 =  " & Refer2("JISY08F22B", "J2502", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0043 国調率（C）	　平成22年度以降	　本算定	　算出係数（F）
                    strSQLJ = strSQLJ & ",J0043 =  " & Refer2("JISY08F22B", "J2503", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0045 広域調整率　平成22年度以降	　本算定	　算出係数（G）
                    strSQLJ = strSQLJ & ",J0045 =  " & Refer2("JISY08F22B", "J2504", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0046 広域調整率　平成22年度以降	　本算定	　算出係数（H）
                    strSQLJ = strSQLJ & ",J0046 =  " & Refer2("JISY08F22B", "J2505", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0047 広域調整率　平成22年度以降　本算定　算出係数（I）
                    strSQLJ = strSQLJ & ",J0047 =  " & Refer2("JISY08F22B", "J2506", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0048    広域調整率　H　本算定　算出係数（G）
                    strSQLJ = strSQLJ & ",J0048 =  " & w_J0048

                    'J0049    広域調整率　I　本算定　算出係数（H）
                    strSQLJ = strSQLJ & ",J0049 =  " & w_J0049

                    'J0053 収入金額(調整)	　平成23年度以降　算出係数（A）
                    strSQLJ = strSQLJ & ",J0053 =  " & (w_J0051 - w_J0052 - w_J0055 - w_J0056)

                    'J0058 収入金額(調整)	　平成23年度以降	　本算定	　算出係数（A）
                    strSQLJ = strSQLJ & ",J0058 =  " & (w_J0051 - w_J0055)

                    'J0059 収入金額(調整)	　平成23年度以降	(A’)
                    strSQLJ = strSQLJ & ",J0059 =  " & w_J0059

                    'J0061
                    strSQLJ = strSQLJ & ",J0061 =  " & (w_J0018 + w_J0028 + w_J0038 + w_J0048 + w_J0058)

                    'J0062
                    strSQLJ = strSQLJ & ",J0062 =  " & (w_J0019 + w_J0029 + w_J0039 + w_J0049 + w_J0059)

                    'J0073 収入金額(調整)	　平成24年度以降(1群）算出係数（A）
                    strSQLJ = strSQLJ & ",J0073 =  " & (w_J0071 - w_J0072 - w_J0075 - w_J0076)

                    'J0078 収入金額(調整)	　平成24年度以降(1群）本算定	　算出係数（A）
                    strSQLJ = strSQLJ & ",J0078 =  " & (w_J0071 - w_J0075)

                    'J0079 収入金額(調整)	　平成24年度以降(2群）本算定	　算出係数（A）
                    strSQLJ = strSQLJ & ",J0079 =  " & (w_J0072)

                    'J0081    国調率（A）	　平成24年度以降	　算出係数（D）
                    strSQLJ = strSQLJ & ",J0081 =  " & Refer2("JISY08F22B", "J3501", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0082    国調率（B）	　平成24年度以降	　算出係数（E）
                    strSQLJ = strSQLJ & ",J0082 =  " & Refer2("JISY08F22B", "J3502", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0083    国調率（C）	　平成24年度以降	　算出係数（F）
                    strSQLJ = strSQLJ & ",J0083 =  " & Refer2("JISY08F22B", "J3503", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0085    広域調整率　平成24年度以降	　算出係数（G）
                    strSQLJ = strSQLJ & ",J0085 =  " & Refer2("JISY08F22B", "J3504", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0086    広域調整率　平成24年度以降	　算出係数（H）
                    strSQLJ = strSQLJ & ",J0086 =  " & Refer2("JISY08F22B", "J3505", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0088    広域調整率　H　平成24年度以降	　算出係数（G）
                    strSQLJ = strSQLJ & ",J0088 =  " & w_J0088

                    'J0089    広域調整率　I　平成24年度以降	　算出係数（H）
                    strSQLJ = strSQLJ & ",J0089 =  " & w_J0089

                    'J0093    収入金額(調整)	　平成25年度以降	(１）算出係数（A）
                    strSQLJ = strSQLJ & ",J0093 =  " & (w_J0091 - w_J0092 - w_J0095 - w_J0096)

                    'J0098    収入金額(調整)	　平成25年度以降	(１）本算定	　算出係数（A）
                    strSQLJ = strSQLJ & ",J0098 =  " & (w_J0091 - w_J0095)

                    'J0099    収入金額(調整)	　平成25年度以降	　算出係数（A’）
                    strSQLJ = strSQLJ & ",J0099 =  " & w_J0092

                    'J0101    国調率（A）	　平成25年度以降	　算出係数（D）
                    strSQLJ = strSQLJ & ",J0101 =  " & Refer2("JISY08F22B", "J4501", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0102    国調率（B）	　平成25年度以降	　算出係数（E）
                    strSQLJ = strSQLJ & ",J0102 =  " & Refer2("JISY08F22B", "J4502", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0103    国調率（C）	　平成25年度以降	　算出係数（F）
                    strSQLJ = strSQLJ & ",J0103 =  " & Refer2("JISY08F22B", "J4503", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0105    広域調整率　平成25年度以降	　算出係数（G）
                    strSQLJ = strSQLJ & ",J0105 =  " & Refer2("JISY08F22B", "J4504", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0106    広域調整率　平成25年度以降	　算出係数（H）
                    strSQLJ = strSQLJ & ",J0106 =  " & Refer2("JISY08F22B", "J4505", "NENDO = " _
                                                & "'" & OdrJ("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & OdrJ("tb1_TCD") _
                                                & " And " & "HCD" & " = " & OdrJ("tb1_HCD"), "")

                    'J0108    広域調整率　H平成25年度以降　算出係数（G）
                    strSQLJ = strSQLJ & ",J0108 =  " & w_J0108

                    'J0109    広域調整率　I平成25年度以降　算出係数（H）
                    strSQLJ = strSQLJ & ",J0109 =  " & w_J0109

                    'J0113 収入金額(調整)	　平成26年度以降
                    strSQLJ = strSQLJ & ",J0113 =  " & (w_J0111 - w_J0112 - w_J0115 - w_J0116)

                    'J0118 収入金額(調整)	　平成26年度以降	(1)-(2)
                    strSQLJ = strSQLJ & ",J0118 =  " & (w_J0111 - w_J0115)

                    'J0119
                    strSQLJ = strSQLJ & ",J0119 =  " & w_J0112

                    'J0121
                    strSQLJ = strSQLJ & ",J0121 =  " & (w_J0078 + w_J0088 + w_J0098 + w_J0108 + w_J0118)

                    'J0122
                    strSQLJ = strSQLJ & ",J0122 =  " & (w_J0079 + w_J0089 + w_J0099 + w_J0109 + w_J0119)

                    'J0133    収入金額(調整)	(1)-(2)-(3)	(1群)	算出係数（A）
                    strSQLJ = strSQLJ & ",J0133 =  " & (w_J0131 - w_J0132 - w_J0135 - w_J0136)

                    'J0138    収入金額(調整)	　平成27年度以降	(１）—（２）本算定	　算出係数（A）
                    strSQLJ = strSQLJ & ",J0138 =  " & (w_J0131 - w_J0135)

                    'J0139 収入金額(調整)	　平成27年度以降
                    strSQLJ = strSQLJ & ",J0139 =  " & w_J0139

                    'J0143 収入金額(調整)	　平成27年度以降
                    strSQLJ = strSQLJ & ",J0143 =  " & (w_J0141 - w_J0142 - w_J0145 - w_J0146)

                    'J0148 収入金額(調整)	　平成27年度以降　　（１）−（２）	（Ｂ）本算定	　算出係数（Ａ）
                    strSQLJ = strSQLJ & ",J0148 =  " & (w_J0141 - w_J0145)

                    'J0149 収入金額(調整)	　平成27年度以降
                    strSQLJ = strSQLJ & ",J0149 =  " & (w_J0142 + w_J0147)

                    'J0151 収入金額(調整)	　平成27年度以降
                    strSQLJ = strSQLJ & ",J0151 =  " & (w_J0138 + w_J0148)

                    'J0152 収入金額(調整)	　平成27年度以降
                    strSQLJ = strSQLJ & ",J0152 =  " & (w_J0139 + w_J0149)

                    'J0163 収入金額(調整)	　平成28年度以降
                    strSQLJ = strSQLJ & ",J0163 =  " & (w_J0161 - w_J0162 - w_J0165 - w_J0166)

                    'J0168 収入金額(調整)	　平成28年度以降　本算定	　算出係数（A）
                    strSQLJ = strSQLJ & ",J0168 =  " & (w_J0161 - w_J0165)

                    'J0169 収入金額(調整)	　平成28年度以降	(1)-(2)	(B')	算出係数（BE'）
                    strSQLJ = strSQLJ & ",J0169 =  " & w_J0169

                    'J0173 収入金額(調整)	　平成28年度以降
                    strSQLJ = strSQLJ & ",J0173 =  " & (w_J0171 - w_J0172 - w_J0175 - w_J0176)

                    'J0178    収入金額(調整)	　平成28年度以降		　円単位
                    strSQLJ = strSQLJ & ",J0178 =  " & (w_J0171 - w_J0175)

                    'J0179 収入金額(調整)	　平成28年度以降
                    strSQLJ = strSQLJ & ",J0179 =  " & (w_J0172 + w_J0177)

                    'J0181
                    strSQLJ = strSQLJ & ",J0181 =  " & (w_J0168 + w_J0178)

                    'J0182
                    strSQLJ = strSQLJ & ",J0182 =  " & (w_J0169 + w_J0179)

                    'J0191
                    strSQLJ = strSQLJ & ",J0191 =  " & (w_J0061 + w_J0121 + w_J0151 + w_J0181)

                    'J0192
                    strSQLJ = strSQLJ & ",J0192 =  " & (w_J0062 + w_J0122 + w_J0152 + w_J0182)

                    'J0193    J0192 / J0191
                    strSQLJ = strSQLJ & ",J0193 =  " & If(w_J0191 = 0, 0, String.Format("{0:###########0.00000000}", _common.Round(w_J0192 / w_J0191, 8, enmRoundType.ROUND_OFF)))

                    'キー項目
                    strSQLJ = strSQLJ & " where PKSEQ = " & OdrJ("tb1_PKSEQ") & ";"

                    ' The UPDATE runs before the next Read, so each row is saved as soon as it is
                    ' computed. This method issues no rollback, so rows updated before a later
                    ' failure keep their new values.
                    _database.ExecuteSql(strSQLJ)

                End While
            End If

            ' Reached only when every selected row, or none, has been processed without an
            ' exception.
            rtn = True

        Catch ex As Exception

            ' Every exception is rethrown with the method name prepended and the original kept as
            ' InnerException. Callers therefore never receive False from a failure and must catch
            ' to detect one.
            Throw New Exception("J07026更 " & ex.Message, ex)

        Finally

            ' Runs on success and failure alike. The Nothing check covers a failure inside
            ' ExecuteSql2 that happens before any reader was assigned.
            If OdrJ IsNot Nothing Then
                OdrJ.Dispose()
            End If

        End Try

        ' Because the Catch always rethrows, any value that reaches this line is True.
        Return (rtn)

    End Function

End Class

' Recalculates stored figures in JISK04 rows for the current fiscal year and prefecture. It works
' either on the single insurer in InsurerNumber or on every insurer whose 保険者マスタ record has SEL =
' 1. JK44更 reads the matching rows and pulls per-insurer values from JISY01 through Refer2. It
' places each value into one of two column sets, depending on whether HCD is in 1–299 or above,
' and writes four totals back along with address text fetched through Refer. Each row is updated
' by its PKSEQ right after it is read, while the select reader is still open, and the reader is
' disposed on every exit path.
Partial Public Class ClsKousinJ


    ''' <summary>
    ''' gikbn1 sets the scope. 0 limits the select to InsurerNumber, 1 takes every insurer flagged
    ''' SEL = 1, and any other value makes both branches false, so nothing is selected and True is
    ''' still returned. True comes back once every selected row has been updated; any failure is
    ''' rethrown as an exception, so False is never returned.
    ''' </summary>
    Function JK44更(gikbn1 As Integer) As Boolean
        ' Declared outside Try so the Finally block can dispose it; it stays Nothing if
        ' ExecuteSql2 throws before assigning it.
        Dim cn01_READ As Odbc.OdbcDataReader = Nothing
        Dim RetBool As Boolean = False
        Dim sSql As String
        ' Of the selected columns, only PKSEQ, NENDO, TCD, HCD and the four text columns are read
        ' back below; every numeric J column is recomputed rather than read.
        sSql = "select "
        sSql += " tb1.PKSEQ as tb1_PKSEQ"
        sSql += ",tb1.NENDO as tb1_NENDO"
        sSql += ",tb1.TUKI as tb1_TUKI"
        sSql += ",tb1.TCD as tb1_TCD"
        sSql += ",tb1.HCD as tb1_HCD"
        sSql += ",tb1.DIV as tb1_DIV"
        sSql += ",tb1.CHKKEY as tb1_CHKKEY"
        sSql += ",tb1.J0002 as tb1_J0002"
        sSql += ",tb1.J0003 as tb1_J0003"
        sSql += ",tb1.J0004 as tb1_J0004"
        sSql += ",tb1.J0151 as tb1_J0151"
        sSql += ",tb1.J0152 as tb1_J0152"
        sSql += ",tb1.J0153 as tb1_J0153"
        sSql += ",tb1.J0154 as tb1_J0154"
        sSql += ",tb1.J0011 as tb1_J0011"
        sSql += ",tb1.J0012 as tb1_J0012"
        sSql += ",tb1.J0013 as tb1_J0013"
        sSql += ",tb1.J0014 as tb1_J0014"
        sSql += ",tb1.J0021 as tb1_J0021"
        sSql += ",tb1.J0022 as tb1_J0022"
        sSql += ",tb1.J0023 as tb1_J0023"
        sSql += ",tb1.J0024 as tb1_J0024"
        sSql += ",tb1.J0031 as tb1_J0031"
        sSql += ",tb1.J0032 as tb1_J0032"
        sSql += ",tb1.J0033 as tb1_J0033"
        sSql += ",tb1.J0034 as tb1_J0034"
        sSql += ",tb1.J0041 as tb1_J0041"
        sSql += ",tb1.J0042 as tb1_J0042"
        sSql += ",tb1.J0043 as tb1_J0043"
        sSql += ",tb1.J0044 as tb1_J0044"
        sSql += ",tb1.J0051 as tb1_J0051"
        sSql += ",tb1.J0052 as tb1_J0052"
        sSql += ",tb1.J0053 as tb1_J0053"
        sSql += ",tb1.J0054 as tb1_J0054"
        sSql += ",tb1.J0061 as tb1_J0061"
        sSql += ",tb1.J0062 as tb1_J0062"
        sSql += ",tb1.J0063 as tb1_J0063"
        sSql += ",tb1.J0064 as tb1_J0064"
        sSql += ",tb1.J0081 as tb1_J0081"
        sSql += ",tb1.J0082 as tb1_J0082"
        sSql += ",tb1.J0083 as tb1_J0083"
        sSql += ",tb1.J0084 as tb1_J0084"
        sSql += ",tb1.J0091 as tb1_J0091"
        sSql += ",tb1.J0092 as tb1_J0092"
        sSql += ",tb1.J0093 as tb1_J0093"
        sSql += ",tb1.J0094 as tb1_J0094"
        sSql += ",tb1.J0101 as tb1_J0101"
        sSql += ",tb1.J0102 as tb1_J0102"
        sSql += ",tb1.J0103 as tb1_J0103"
        sSql += ",tb1.J0104 as tb1_J0104"
        sSql += ",tb1.J0111 as tb1_J0111"
        sSql += ",tb1.J0112 as tb1_J0112"
        sSql += ",tb1.J0113 as tb1_J0113"
        sSql += ",tb1.J0114 as tb1_J0114"
        sSql += ",tb1.SEL as tb1_SEL"
        sSql += ",tb1.CDATE as tb1_CDATE"
        sSql += " from JISK04 as tb1"
        ' FiscalYear is quoted with embedded single quotes doubled, so NENDO is compared as text;
        ' each row's own NENDO is later reused to key the JISY01 lookups.
        sSql += "  where tb1.NENDO =  '" & Replace(CStr(FiscalYear), "'", "''") & "'" '年度コード
        ' PrefectureNumber is appended without quotes, so TCD is compared as a number.
        sSql += " " & " and" & " " & " tb1.TCD =  " & PrefectureNumber.ToString '都道府県コード
        ' gikbn1 is written into the SQL as a literal, giving conditions such as 0 = 0 or 1 = 1
        ' that switch the two branches on or off. In the second branch the correlated subquery
        ' reads SEL for the row's own TCD and HCD; with no master row it yields NULL, the
        ' comparison is not true, and the row is skipped.
        sSql += " " & " and" & " " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and" & " " & " " & " " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where" & " " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)  = 1 " & " and" & " " & " " & " " & gikbn1.ToString & "= 1))" '保険社番号
        ' Limits insurer codes to 1–887 in both modes; with the 299 split used in the loop, the
        ' above-299 branch therefore covers codes 300 through 887.
        sSql += " " & " and" & " " & " tb1.HCD between 001 and 887 "
        Try
            ' The reader is consumed forward-only, and each UPDATE below is sent through
            ' ExecuteSql while it is still open.
            cn01_READ = _database.ExecuteSql2(sSql)
            ' With no matching rows nothing is written and control falls through to return True.
            If cn01_READ.HasRows = True Then
                While cn01_READ.Read
                    ' TCD and HCD are kept as Decimal for the address lookups; the HCD range tests
                    ' further down read the reader item again instead of this variable.
                    Dim TCD As Decimal = cn01_READ.Item("tb1_TCD")
                    Dim HCD As Decimal = cn01_READ.Item("tb1_HCD")
                    ' NULL text columns become empty strings, so the UPDATE writes '' for them;
                    ' otherwise these four text columns are written back unchanged.
                    Dim J0002 As String = If(IsDBNull(cn01_READ.Item("tb1_J0002")), "", cn01_READ.Item("tb1_J0002"))
                    Dim J0003 As String = If(IsDBNull(cn01_READ.Item("tb1_J0003")), "", cn01_READ.Item("tb1_J0003"))
                    Dim J0153 As String = If(IsDBNull(cn01_READ.Item("tb1_J0153")), "", cn01_READ.Item("tb1_J0153"))
                    Dim J0154 As String = If(IsDBNull(cn01_READ.Item("tb1_J0154")), "", cn01_READ.Item("tb1_J0154"))
                    ' These b values stay zero, so the J002x and J003x columns, filled only for
                    ' codes 1–299, are written as 0 for codes above 299.
                    Dim J0021b As Decimal = 0
                    Dim J0022b As Decimal = 0
                    Dim J0023b As Decimal = 0
                    Dim J0024b As Decimal = 0
                    Dim J0031b As Decimal = 0
                    Dim J0032b As Decimal = 0
                    Dim J0033b As Decimal = 0
                    Dim J0034b As Decimal = 0
                    ' These a values stay zero, so J004x, J005x and J006x, filled only for codes
                    ' above 299, are written as 0 for codes 1–299.
                    Dim J0041a As Decimal = 0
                    Dim J0042a As Decimal = 0
                    Dim J0043a As Decimal = 0
                    Dim J0044a As Decimal = 0
                    Dim J0051a As Decimal = 0
                    Dim J0052a As Decimal = 0
                    Dim J0053a As Decimal = 0
                    Dim J0054a As Decimal = 0
                    Dim J0061a As Decimal = 0
                    Dim J0062a As Decimal = 0
                    Dim J0063a As Decimal = 0
                    Dim J0064a As Decimal = 0
                    ' Like J002x, J008x and the J010x group below write 0 for codes above 299.
                    Dim J0081b As Decimal = 0
                    Dim J0082b As Decimal = 0
                    Dim J0083b As Decimal = 0
                    Dim J0084b As Decimal = 0
                    ' J0091a–J0094a are never reassigned, so J009x is 0 for codes 1–299.
                    Dim J0091a As Decimal = 0
                    Dim J0092a As Decimal = 0
                    Dim J0093a As Decimal = 0
                    Dim J0094a As Decimal = 0
                    Dim J0101b As Decimal = 0
                    Dim J0102b As Decimal = 0
                    Dim J0103b As Decimal = 0
                    Dim J0104b As Decimal = 0
                    ' J0111a–J0114a likewise stay zero, so J011x is 0 for codes 1–299.
                    Dim J0111a As Decimal = 0
                    Dim J0112a As Decimal = 0
                    Dim J0113a As Decimal = 0
                    Dim J0114a As Decimal = 0
                    ' Every lookup keys JISY01 by the row's NENDO (quoted), TCD and HCD
                    ' (unquoted). All 36 Refer2 calls run for each row whichever branch applies,
                    ' so the half not used is fetched and discarded.
                    Dim J0021a As Decimal = Refer2("JISY01", "J0081", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    ' Chooses per column: for HCD 1–299 the looked-up a value, for larger codes
                    ' the b default of 0. The combined variable is what the totals below add up.
                    Dim J0021 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0021a, J0021b)
                    Dim J0022a As Decimal = Refer2("JISY01", "J0082", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0022 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0022a, J0022b)
                    Dim J0023a As Decimal = Refer2("JISY01", "J0083", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0023 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0023a, J0023b)
                    Dim J0024a As Decimal = Refer2("JISY01", "J0084", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0024 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0024a, J0024b)
                    ' J003x for codes 1–299 comes from JISY01 J0141–J0144.
                    Dim J0031a As Decimal = Refer2("JISY01", "J0141", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0031 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0031a, J0031b)
                    Dim J0032a As Decimal = Refer2("JISY01", "J0142", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0032 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0032a, J0032b)
                    Dim J0033a As Decimal = Refer2("JISY01", "J0143", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0033 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0033a, J0033b)
                    Dim J0034a As Decimal = Refer2("JISY01", "J0144", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0034 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0034a, J0034b)
                    ' J004x is the only group taken from JISY01 J0051–J0054, and only for codes
                    ' above 299.
                    Dim J0041b As Decimal = Refer2("JISY01", "J0051", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0041 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0041a, J0041b)
                    Dim J0042b As Decimal = Refer2("JISY01", "J0052", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0042 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0042a, J0042b)
                    Dim J0043b As Decimal = Refer2("JISY01", "J0053", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0043 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0043a, J0043b)
                    Dim J0044b As Decimal = Refer2("JISY01", "J0054", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0044 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0044a, J0044b)
                    ' JISY01 J0081–J0084 are fetched a second time: the values that feed J002x for
                    ' codes 1–299 feed J005x for codes above 299, so each range stores them in a
                    ' different column group.
                    Dim J0051b As Decimal = Refer2("JISY01", "J0081", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0051 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0051a, J0051b)
                    Dim J0052b As Decimal = Refer2("JISY01", "J0082", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0052 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0052a, J0052b)
                    Dim J0053b As Decimal = Refer2("JISY01", "J0083", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0053 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0053a, J0053b)
                    Dim J0054b As Decimal = Refer2("JISY01", "J0084", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0054 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0054a, J0054b)
                    ' Likewise JISY01 J0141–J0144 go to J003x for codes 1–299 and to J006x above
                    ' 299.
                    Dim J0061b As Decimal = Refer2("JISY01", "J0141", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0061 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0061a, J0061b)
                    Dim J0062b As Decimal = Refer2("JISY01", "J0142", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0062 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0062a, J0062b)
                    Dim J0063b As Decimal = Refer2("JISY01", "J0143", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0063 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0063a, J0063b)
                    Dim J0064b As Decimal = Refer2("JISY01", "J0144", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0064 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0064a, J0064b)
                    ' JISY01 J0091–J0094 go to J008x for codes 1–299; for codes above 299 they are
                    ' fetched again below and go to J009x instead.
                    Dim J0081a As Decimal = Refer2("JISY01", "J0091", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0081 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0081a, J0081b)
                    Dim J0082a As Decimal = Refer2("JISY01", "J0092", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0082 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0082a, J0082b)
                    Dim J0083a As Decimal = Refer2("JISY01", "J0093", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0083 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0083a, J0083b)
                    Dim J0084a As Decimal = Refer2("JISY01", "J0094", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0084 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0084a, J0084b)
                    ' No combined J009x variable is built; the UPDATE chooses between a and b
                    ' directly, and J009x is not part of either total.
                    Dim J0091b As Decimal = Refer2("JISY01", "J0091", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0092b As Decimal = Refer2("JISY01", "J0092", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0093b As Decimal = Refer2("JISY01", "J0093", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0094b As Decimal = Refer2("JISY01", "J0094", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    ' JISY01 J0121–J0124 go to J010x for codes 1–299 and, from J0111b on, to J011x
                    ' for codes above 299.
                    Dim J0101a As Decimal = Refer2("JISY01", "J0121", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0101 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0101a, J0101b)
                    Dim J0102a As Decimal = Refer2("JISY01", "J0122", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0102 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0102a, J0102b)
                    Dim J0103a As Decimal = Refer2("JISY01", "J0123", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0103 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0103a, J0103b)
                    Dim J0104a As Decimal = Refer2("JISY01", "J0124", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0104 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0104a, J0104b)
                    Dim J0111b As Decimal = Refer2("JISY01", "J0121", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0111 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0111a, J0111b)
                    Dim J0112b As Decimal = Refer2("JISY01", "J0122", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0112 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0112a, J0112b)
                    Dim J0113b As Decimal = Refer2("JISY01", "J0123", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0113 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0113a, J0113b)
                    Dim J0114b As Decimal = Refer2("JISY01", "J0124", "NENDO = '" & cn01_READ.Item("tb1_NENDO") & "'" & " And " & "TCD" & " = " & cn01_READ.Item("tb1_TCD") & " And " & "HCD" & " = " & cn01_READ.Item("tb1_HCD"), "")
                    Dim J0114 As Decimal = If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0114a, J0114b)
                    ' For codes 1–299 each total adds J002x + J008x + J003x + J010x of the same
                    ' suffix, that is JISY01 J0081 + J0091 + J0141 + J0121 for J0011. Example:
                    ' with those at 10, 20, 30 and 40 and HCD = 150, J0011a = 100.
                    Dim J0011a As Decimal
                    J0011a = J0021 + J0081 + J0031 + J0101
                    ' For codes above 299 the total adds J005x + J006x + J011x + J004x, that is
                    ' JISY01 J0081 + J0141 + J0121 + J0051 for J0011. Example: HCD = 500 with 10,
                    ' 30, 40 and J0051 = 5 gives J0011b = 85; J0091's 20 is stored in J0091 but
                    ' not counted.
                    Dim J0011b As Decimal
                    J0011b = J0051 + J0061 + J0111 + J0041
                    ' J0012 to J0014 repeat the same two sums for suffixes 2, 3 and 4; both sums
                    ' are computed for every row, and only the one matching HCD is written.
                    Dim J0012a As Decimal
                    J0012a = J0022 + J0082 + J0032 + J0102
                    Dim J0012b As Decimal
                    J0012b = J0052 + J0062 + J0112 + J0042
                    Dim J0013a As Decimal
                    J0013a = J0023 + J0083 + J0033 + J0103
                    Dim J0013b As Decimal
                    J0013b = J0053 + J0063 + J0113 + J0043
                    Dim J0014a As Decimal
                    J0014a = J0024 + J0084 + J0034 + J0104
                    Dim J0014b As Decimal
                    J0014b = J0054 + J0064 + J0114 + J0044

                    ' Builds one UPDATE per row with every value inlined as literal text rather
                    ' than as parameters.
                    sSql = "UPDATE JISK04 SET "
                    ' J0151 and J0152 are refreshed from ADD1 and ADD2 of the insurer's 保険者マスタ
                    ' record, keyed by TCD and HCD, with single quotes doubled for the SQL
                    ' literal.
                    sSql += " J0151 =  '" & Replace(Refer("保険者マスタ", "ADD1", "TCD = " & TCD & " And " & "HCD = " & HCD, ""), "'", "''") & "'"
                    sSql += ",J0152 =  '" & Replace(Refer("保険者マスタ", "ADD2", "TCD = " & TCD & " And " & "HCD = " & HCD, ""), "'", "''") & "'"
                    ' J0002, J0003, J0153 and J0154 get back the values just read, so NULLs in
                    ' these columns become empty strings.
                    sSql += ",J0002 =  '" & Replace(J0002, "'", "''") & "'"
                    sSql += ",J0003 =  '" & Replace(J0003, "'", "''") & "'"
                    sSql += ",J0153 =  '" & Replace(J0153, "'", "''") & "'"
                    sSql += ",J0154 =  '" & Replace(J0154, "'", "''") & "'"
                    ' Each total picks its a or b sum by the same HCD test used for the column
                    ' groups.
                    sSql += ",J0011 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0011a, J0011b)
                    sSql += ",J0012 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0012a, J0012b)
                    sSql += ",J0013 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0013a, J0013b)
                    sSql += ",J0014 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0014a, J0014b)
                    ' Each group column stores its a value for HCD 1–299 and its b value
                    ' otherwise. Every row therefore ends with one set of groups filled and the
                    ' other set at 0.
                    sSql += ",J0021 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0021a, J0021b)
                    sSql += ",J0022 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0022a, J0022b)
                    sSql += ",J0023 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0023a, J0023b)
                    sSql += ",J0024 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0024a, J0024b)
                    sSql += ",J0031 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0031a, J0031b)
                    sSql += ",J0032 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0032a, J0032b)
                    sSql += ",J0033 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0033a, J0033b)
                    sSql += ",J0034 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0034a, J0034b)
                    sSql += ",J0041 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0041a, J0041b)
                    sSql += ",J0042 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0042a, J0042b)
                    sSql += ",J0043 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0043a, J0043b)
                    sSql += ",J0044 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0044a, J0044b)
                    sSql += ",J0051 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0051a, J0051b)
                    sSql += ",J0052 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0052a, J0052b)
                    sSql += ",J0053 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0053a, J0053b)
                    sSql += ",J0054 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0054a, J0054b)
                    sSql += ",J0061 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0061a, J0061b)
                    sSql += ",J0062 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0062a, J0062b)
                    sSql += ",J0063 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0063a, J0063b)
                    sSql += ",J0064 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0064a, J0064b)
                    sSql += ",J0081 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0081a, J0081b)
                    sSql += ",J0082 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0082a, J0082b)
                    sSql += ",J0083 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0083a, J0083b)
                    sSql += ",J0084 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0084a, J0084b)
                    ' J009x chooses here between the zero a variables and the fetched b values.
                    sSql += ",J0091 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0091a, J0091b)
                    sSql += ",J0092 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0092a, J0092b)
                    sSql += ",J0093 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0093a, J0093b)
                    sSql += ",J0094 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0094a, J0094b)
                    sSql += ",J0101 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0101a, J0101b)
                    sSql += ",J0102 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0102a, J0102b)
                    sSql += ",J0103 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0103a, J0103b)
                    sSql += ",J0104 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0104a, J0104b)
                    sSql += ",J0111 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0111a, J0111b)
                    sSql += ",J0112 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0112a, J0112b)
                    sSql += ",J0113 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0113a, J0113b)
                    sSql += ",J0114 =  " & If(cn01_READ.Item("tb1_HCD") >= 1 And cn01_READ.Item("tb1_HCD") <= 299, J0114a, J0114b)
                    ' The row is addressed by the PKSEQ just read, so each pass updates the row
                    ' the reader is positioned on.
                    sSql += " where PKSEQ = " & cn01_READ.Item("tb1_PKSEQ") & ";"
                    ' Runs at once for each row; rows already updated stay updated if a later row
                    ' throws, as nothing here undoes them.
                    _database.ExecuteSql(sSql)
                End While
            End If
            ' Reached only when every selected row has been processed without an exception.
            RetBool = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the caught exception as
            ' InnerException, so callers can tell which update failed.
            Throw New Exception("JK44更 " & ex.Message, ex)
        Finally
            ' Disposes the reader whether the loop completed or threw, before any exception leaves
            ' the method.
            If cn01_READ IsNot Nothing Then
                cn01_READ.Dispose()
            End If
        End Try
        ' Always True when reached; failures leave through the rethrow above.
        Return RetBool
    End Function
End Class

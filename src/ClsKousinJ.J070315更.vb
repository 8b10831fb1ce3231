' Recomputes the derived columns of each JISY08K7 row of category 7315 for the current fiscal year
' and prefecture, and writes them back one row at a time. One query picks the target rows: either
' the single current insurer or every insurer flagged in 保険者マスタ, as chosen by gikbn1. For each row
' the method reads its amount columns, pulls companion figures from JISY08KF732 and the 区分コード 13
' rate from 基礎率 through Refer2, then derives per-category totals, four subtotals, grand totals and
' a ratio. It issues one UPDATE keyed on PKSEQ for each row while the reader stays open. The
' reader is disposed in Finally, and any failure is rethrown with the method name as a prefix.
Option Explicit On
Option Infer Off

Imports System.Data.Odbc


Partial Public Class ClsKousinJ

    ''' <summary>
    ''' 国保集約（07　７３１５）更新
    ''' </summary>
    Public Function J070315更(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside Try so Finally can test and dispose it even when the query itself
        ' throws and it is still Nothing.
        Dim rcdJISY08K7 As OdbcDataReader = Nothing
        ' Becomes True only after the loop completes; because the Catch always throws, the
        ' function either returns True or raises, and never returns False.
        Dim rtn As Boolean = False
        Dim WhereSql As String = ""
        Dim UpdSql As String = ""
        ' Receives the row's NENDO through an implicit conversion to Date, and its string form
        ' later becomes the year filter of the 基礎率 lookup; a NENDO value that cannot convert to
        ' Date makes that assignment throw.
        Dim wk制度日 As Date = Nothing
        ' Declared once for the whole method but reloaded from 基礎率 on every row before any use, so
        ' no previous row's rate reaches the next row.
        Dim 総合戻り率 As Decimal = 0D

        ' 2015/08/26 タイムラグ Add S
        WhereSql = "select "
        ' The loop reads columns by the tb1_ aliases built here; renaming an alias without
        ' changing the matching Item call makes the lookup fail at run time.
        WhereSql &= " tb1.PKSEQ as tb1_PKSEQ"                   '#Pk
        WhereSql &= ",tb1.NENDO as tb1_NENDO"                   '1:J150111:年度
        WhereSql &= ",tb1.TUKI as tb1_TUKI"                     '2:J150112:月
        WhereSql &= ",tb1.TCD as tb1_TCD"                       '3:J150113:事業所
        WhereSql &= ",tb1.HCD as tb1_HCD"                       '4:J150114:保険者
        WhereSql &= ",tb1.DIV as tb1_DIV"                       '5:J150115:共通項目.ﾃﾞｰﾀ区分
        WhereSql &= ",tb1.KBN as tb1_KBN"                       '6:J150121:高齢ɑ・老人ﾃﾞｲ・老人訪問ｲ・基金ﾎｹﾝ
        WhereSql &= ",tb1.CHKKEY as tb1_CHKKEY"
        WhereSql &= ",tb1.J0001 as tb1_J0001"
        WhereSql &= ",tb1.J0011 as tb1_J0011"
        WhereSql &= ",tb1.J0012 as tb1_J0012"
        WhereSql &= ",tb1.J0013 as tb1_J0013"
        WhereSql &= ",tb1.J0015 as tb1_J0015"
        WhereSql &= ",tb1.J0016 as tb1_J0016"
        WhereSql &= ",tb1.J0017 as tb1_J0017"
        WhereSql &= ",tb1.J0018 as tb1_J0018"
        WhereSql &= ",tb1.J0019 as tb1_J0019"
        WhereSql &= ",tb1.J0021 as tb1_J0021"
        WhereSql &= ",tb1.J0022 as tb1_J0022"
        WhereSql &= ",tb1.J0023 as tb1_J0023"
        WhereSql &= ",tb1.J0025 as tb1_J0025"
        WhereSql &= ",tb1.J0026 as tb1_J0026"
        WhereSql &= ",tb1.J0027 as tb1_J0027"
        WhereSql &= ",tb1.J0028 as tb1_J0028"
        WhereSql &= ",tb1.J0029 as tb1_J0029"
        WhereSql &= ",tb1.J0031 as tb1_J0031"
        WhereSql &= ",tb1.J0032 as tb1_J0032"
        WhereSql &= ",tb1.J0033 as tb1_J0033"
        WhereSql &= ",tb1.J0035 as tb1_J0035"
        WhereSql &= ",tb1.J0036 as tb1_J0036"
        WhereSql &= ",tb1.J0037 as tb1_J0037"
        WhereSql &= ",tb1.J0038 as tb1_J0038"
        WhereSql &= ",tb1.J0039 as tb1_J0039"
        WhereSql &= ",tb1.J0041 as tb1_J0041"
        WhereSql &= ",tb1.J0042 as tb1_J0042"
        WhereSql &= ",tb1.J0043 as tb1_J0043"
        WhereSql &= ",tb1.J0045 as tb1_J0045"
        WhereSql &= ",tb1.J0046 as tb1_J0046"
        WhereSql &= ",tb1.J0047 as tb1_J0047"
        WhereSql &= ",tb1.J0048 as tb1_J0048"
        WhereSql &= ",tb1.J0049 as tb1_J0049"
        WhereSql &= ",tb1.J0051 as tb1_J0051"
        WhereSql &= ",tb1.J0052 as tb1_J0052"
        WhereSql &= ",tb1.J0053 as tb1_J0053"
        WhereSql &= ",tb1.J0055 as tb1_J0055"
        WhereSql &= ",tb1.J0056 as tb1_J0056"
        WhereSql &= ",tb1.J0057 as tb1_J0057"
        WhereSql &= ",tb1.J0058 as tb1_J0058"
        WhereSql &= ",tb1.J0059 as tb1_J0059"
        WhereSql &= ",tb1.J0061 as tb1_J0061"
        WhereSql &= ",tb1.J0062 as tb1_J0062"
        WhereSql &= ",tb1.J0063 as tb1_J0063"
        WhereSql &= ",tb1.J0071 as tb1_J0071"
        WhereSql &= ",tb1.J0072 as tb1_J0072"
        WhereSql &= ",tb1.J0073 as tb1_J0073"
        WhereSql &= ",tb1.J0075 as tb1_J0075"
        WhereSql &= ",tb1.J0076 as tb1_J0076"
        WhereSql &= ",tb1.J0078 as tb1_J0078"
        WhereSql &= ",tb1.J0079 as tb1_J0079"
        WhereSql &= ",tb1.J0081 as tb1_J0081"
        WhereSql &= ",tb1.J0082 as tb1_J0082"
        WhereSql &= ",tb1.J0083 as tb1_J0083"
        WhereSql &= ",tb1.J0085 as tb1_J0085"
        WhereSql &= ",tb1.J0086 as tb1_J0086"
        WhereSql &= ",tb1.J0088 as tb1_J0088"
        WhereSql &= ",tb1.J0089 as tb1_J0089"
        WhereSql &= ",tb1.J0091 as tb1_J0091"
        WhereSql &= ",tb1.J0092 as tb1_J0092"
        WhereSql &= ",tb1.J0093 as tb1_J0093"
        WhereSql &= ",tb1.J0095 as tb1_J0095"
        WhereSql &= ",tb1.J0096 as tb1_J0096"
        WhereSql &= ",tb1.J0098 as tb1_J0098"
        WhereSql &= ",tb1.J0099 as tb1_J0099"
        WhereSql &= ",tb1.J0101 as tb1_J0101"
        WhereSql &= ",tb1.J0102 as tb1_J0102"
        WhereSql &= ",tb1.J0103 as tb1_J0103"
        WhereSql &= ",tb1.J0105 as tb1_J0105"
        WhereSql &= ",tb1.J0106 as tb1_J0106"
        WhereSql &= ",tb1.J0108 as tb1_J0108"
        WhereSql &= ",tb1.J0109 as tb1_J0109"
        WhereSql &= ",tb1.J0111 as tb1_J0111"
        WhereSql &= ",tb1.J0112 as tb1_J0112"
        WhereSql &= ",tb1.J0113 as tb1_J0113"
        WhereSql &= ",tb1.J0115 as tb1_J0115"
        WhereSql &= ",tb1.J0116 as tb1_J0116"
        WhereSql &= ",tb1.J0118 as tb1_J0118"
        WhereSql &= ",tb1.J0119 as tb1_J0119"
        WhereSql &= ",tb1.J0121 as tb1_J0121"
        WhereSql &= ",tb1.J0122 as tb1_J0122"
        WhereSql &= ",tb1.J0123 as tb1_J0123"
        WhereSql &= ",tb1.J0131 as tb1_J0131"
        WhereSql &= ",tb1.J0132 as tb1_J0132"
        WhereSql &= ",tb1.J0133 as tb1_J0133"
        WhereSql &= ",tb1.J0135 as tb1_J0135"
        WhereSql &= ",tb1.J0136 as tb1_J0136"
        WhereSql &= ",tb1.J0137 as tb1_J0137"
        WhereSql &= ",tb1.J0138 as tb1_J0138"
        WhereSql &= ",tb1.J0139 as tb1_J0139"
        WhereSql &= ",tb1.J0141 as tb1_J0141"
        WhereSql &= ",tb1.J0142 as tb1_J0142"
        WhereSql &= ",tb1.J0143 as tb1_J0143"
        WhereSql &= ",tb1.J0145 as tb1_J0145"
        WhereSql &= ",tb1.J0146 as tb1_J0146"
        WhereSql &= ",tb1.J0147 as tb1_J0147"
        WhereSql &= ",tb1.J0148 as tb1_J0148"
        WhereSql &= ",tb1.J0149 as tb1_J0149"
        WhereSql &= ",tb1.J0151 as tb1_J0151"
        WhereSql &= ",tb1.J0152 as tb1_J0152"
        WhereSql &= ",tb1.J0161 as tb1_J0161"
        WhereSql &= ",tb1.J0162 as tb1_J0162"
        WhereSql &= ",tb1.J0163 as tb1_J0163"
        WhereSql &= ",tb1.J0165 as tb1_J0165"
        WhereSql &= ",tb1.J0166 as tb1_J0166"
        WhereSql &= ",tb1.J0167 as tb1_J0167"
        WhereSql &= ",tb1.J0168 as tb1_J0168"
        WhereSql &= ",tb1.J0169 as tb1_J0169"
        WhereSql &= ",tb1.J0171 as tb1_J0171"
        WhereSql &= ",tb1.J0172 as tb1_J0172"
        WhereSql &= ",tb1.J0173 as tb1_J0173"
        WhereSql &= ",tb1.J0175 as tb1_J0175"
        WhereSql &= ",tb1.J0176 as tb1_J0176"
        WhereSql &= ",tb1.J0177 as tb1_J0177"
        WhereSql &= ",tb1.J0178 as tb1_J0178"
        WhereSql &= ",tb1.J0179 as tb1_J0179"
        WhereSql &= ",tb1.J0181 as tb1_J0181"
        WhereSql &= ",tb1.J0182 as tb1_J0182"
        WhereSql &= ",tb1.J0191 as tb1_J0191"
        WhereSql &= ",tb1.J0192 as tb1_J0192"
        WhereSql &= ",tb1.J0193 as tb1_J0193"
        WhereSql &= " from JISY08K7 as tb1"
        ' FiscalYear, PrefectureNumber and InsurerNumber are instance members concatenated
        ' straight into the SQL text; NENDO is compared as a quoted string while TCD and HCD are
        ' compared as bare numbers.
        WhereSql &= "  where tb1.NENDO =  '" & FiscalYear & "' "
        WhereSql &= " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 is embedded as a literal, so at most one branch of the OR can hold: 0 keeps only
        ' rows whose HCD equals InsurerNumber, and 1 keeps every insurer whose 保険者マスタ row for the
        ' same TCD and HCD has SEL = 1. Any other value matches neither branch and selects
        ' nothing. With 1, an insurer with no master row yields a NULL subquery, which is not
        ' equal to 1, so that insurer is excluded.
        WhereSql &= " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        WhereSql &= " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " _
                  & " TCD = tb1.TCD " _
                  & " and  HCD = tb1.HCD)  = 1 " _
                  & " and   " & gikbn1.ToString & "= 1))"
        ' 2015/08/26 タイムラグ Add E
        WhereSql &= " and  tb1.HCD between 300 and 887 "
        ' Together with the inclusive HCD range 300 to 887 just before it, this fixes KBN to 7315,
        ' so wk区分 in the loop is always 7315 and every JISY08KF732 lookup keys on that category.
        WhereSql &= " and  tb1.KBN = '7315' "

        Try
            ' ExecuteSql2 returns the reader the loop consumes; the per-row UPDATEs later go
            ' through ExecuteSql while this reader is still open.
            rcdJISY08K7 = _database.ExecuteSql2(WhereSql)

            ' When no row matches, nothing is updated and the function still returns True.
            If rcdJISY08K7.HasRows = True Then
                While rcdJISY08K7.Read = True
                    wk制度日 = rcdJISY08K7.Item("tb1_NENDO")
                    ' Reused as the KBN part of every JISY08KF732 lookup key below, alongside the
                    ' row's NENDO, TCD and HCD.
                    Dim wk区分 As String = CStr(rcdJISY08K7.Item("tb1_KBN"))

                    ' Each category reads its amounts from fixed offsets in its block of columns:
                    ' income at 1, re-examination change at 2, receipt return at 5, error
                    ' adjustment at 6 and assessment reduction at 7 (J0011, J0012, J0015, J0016,
                    ' J0017 here). CDec on a DBNull column throws InvalidCastException, which the
                    ' Catch rewraps, so every column read this way must be non-null.
                    Dim wk断端義手義足収入額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0011"))
                    Dim wk断端義手義足再審査による増減 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0012"))
                    Dim wk断端義手義足レセプト返戻額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0015"))
                    Dim wk断端義手義足過誤調整額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0016"))
                    Dim wk断端義手義足査定減 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0017"))
                    ' J1508 and J1509 are fetched once into variables because each is used twice:
                    ' written unchanged to J0028 and J0029, and added into subtotal 1 on the 請求分
                    ' and 返戻未収分 sides respectively.
                    Dim wk断端義手義足食事療養標準負担額 As Decimal = Refer2("JISY08KF732", "J1508",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    Dim wk断端義手義足生活療養標準負担額 As Decimal = Refer2("JISY08KF732", "J1509",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    ' The short-stay block follows the same offsets starting at J0031, and its 査定減
                    ' from J0037 is later added to the 70 percent figure rather than to a plain
                    ' sum.
                    Dim wk身体障害者短期入所収入額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0031"))
                    Dim wk身体障害者短期入所再審査による増減 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0032"))
                    Dim wk身体障害者短期入所レセプト返戻額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0035"))
                    Dim wk身体障害者短期入所過誤調整額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0036"))
                    Dim wk身体障害者短期入所査定減 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0037"))
                    ' J2508 feeds subtotal 1 on the 請求分 side and is also written to J0048.
                    Dim wk身体障害者短期入所食事療養標準負担額 As Decimal = Refer2("JISY08KF732", "J2508",
                                            "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                            "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                            "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                            "KBN" & " = '" & wk区分 & "'", "")
                    ' J2509 feeds subtotal 1 on the 返戻未収分 side and is also written to J0049.
                    Dim wk身体障害者短期入所生活療養標準負担額 As Decimal = Refer2("JISY08KF732", "J2509",
                                            "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                            "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                            "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                            "KBN" & " = '" & wk区分 & "'", "")
                    ' 施設入所支援 uses the same offsets from J0051; its 査定減 in J0057 is added to its
                    ' truncated 70 percent figure for J0059.
                    Dim wk身体障害者施設入所支援収入額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0051"))
                    Dim wk身体障害者施設入所支援再審査による増減 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0052"))
                    Dim wk身体障害者施設入所支援レセプト返戻額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0055"))
                    Dim wk身体障害者施設入所支援過誤調整額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0056"))
                    Dim wk身体障害者施設入所支援査定減 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0057"))
                    ' The 区分14 block starts at J0071, and only income, re-examination, return and
                    ' error adjustment are read; no 査定減 column is taken for it.
                    Dim wk区分14収入額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0071"))
                    Dim wk区分14再審査による増減 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0072"))
                    Dim wk区分14レセプト返戻額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0075"))
                    Dim wk区分14過誤調整額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0076"))
                    ' The J3508 and J3509 values carry the 施設入所支援 name but join subtotal 2, not
                    ' subtotal 1, alongside the 区分14 and 重度心身障害者 figures.
                    Dim wk身体障害者施設入所支援食事療養費標準負担額 As Decimal = Refer2("JISY08KF732", "J3508",
                                          "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                          "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                          "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                          "KBN" & " = '" & wk区分 & "'", "")
                    Dim wk身体障害者施設入所支援生活療養費標準負担額 As Decimal = Refer2("JISY08KF732", "J3509",
                                         "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                         "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                         "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                         "KBN" & " = '" & wk区分 & "'", "")
                    ' For this block column J0096, offset 6, is read into the 査定減 variable, and
                    ' the J0093 update subtracts it in the place where other blocks subtract the
                    ' error adjustment.
                    Dim wk重度心身障害者特別給付事業収入額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0091"))
                    Dim wk重度心身障害者特別給付事業再審査による増減 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0092"))
                    Dim wk重度心身障害者特別給付事業レセプト返戻額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0095"))
                    Dim wk重度心身障害者特別給付事業査定減 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0096"))
                    ' J4508 and J4509 also feed subtotal 2 and are written unchanged to J0108 and
                    ' J0109.
                    Dim wk重度心身障害者特別給付事業食事療養標準負担額 As Decimal = Refer2("JISY08KF732", "J4508",
                                            "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                            "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                            "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                            "KBN" & " = '" & wk区分 & "'", "")
                    Dim wk重度心身障害者特別給付事業生活療養標準負担額 As Decimal = Refer2("JISY08KF732", "J4509",
                                            "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                            "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                            "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                            "KBN" & " = '" & wk区分 & "'", "")
                    ' 居住支援事業 has no JISY08KF732 lookups; all of its totals come from these four
                    ' columns, with 査定減 taken from J0116.
                    Dim wk重度心身障害者居住支援事業収入額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0111"))
                    Dim wk重度心身障害者居住支援事業再審査による増減 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0112"))
                    Dim wk重度心身障害者居住支援事業レセプト返戻額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0115"))
                    Dim wk重度心身障害者居住支援事業査定減 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0116"))
                    ' 更生医療 reads four columns only; its 返戻未収分 figure comes from the 70 percent
                    ' factor and the 総合戻り率 rate, not from re-examination or assessment columns.
                    Dim wk身体障害者更生医療収入額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0131"))
                    Dim wk身体障害者更生医療再審査による増減 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0132"))
                    Dim wk身体障害者更生医療レセプト返戻額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0135"))
                    Dim wk身体障害者更生医療過誤調整額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0136"))
                    ' 精神通院 reads all five slots; its 返戻未収分 is re-examination change plus 査定減, like
                    ' 断端義手義足.
                    Dim wk精神通院収入額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0141"))
                    Dim wk精神通院再審査による増減 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0142"))
                    Dim wk精神通院レセプト返戻額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0145"))
                    Dim wk精神通院過誤調整額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0146"))
                    Dim wk精神通院査定減 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0147"))
                    ' 育成医療 has no 査定減 either; its 返戻未収分 side is rate-based, using 0.7 plus 総合戻り率
                    ' in a single product.
                    Dim wk育成医療収入額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0161"))
                    Dim wk育成医療再審査による増減 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0162"))
                    Dim wk育成医療レセプト返戻額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0165"))
                    Dim wk育成医療過誤調整額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0166"))
                    ' The re-examination value for 療養介護医療 comes from J0172 and is used both in the
                    ' net amount for J0173 and in the 返戻未収分 sum for J0179.
                    Dim wk療養介護医療収入額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0171"))
                    Dim wk療養介護医療再審査による増差減 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0172"))
                    Dim wk療養介護医療レセプト返戻額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0175"))
                    Dim wk療養介護医療過誤調整額 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0176"))
                    Dim wk療養介護医療査定減 As Decimal = CDec(rcdJISY08K7.Item("tb1_J0177"))

                    '総合戻り率
                    総合戻り率 = Refer2("基礎率", "率", "年度 = '" & wk制度日 & "' And " & "区分コード = 13", "")

                    '断端義手義足計
                    Dim wk断端義手義足計_JISY08KF732_修正前請求分 As Decimal = wk断端義手義足収入額 - wk断端義手義足レセプト返戻額

                    ' 断端義手義足 返戻未収分 is re-examination change plus assessment reduction, for example
                    ' 200 + 50 = 250, while the 請求分 line above is income minus receipt return,
                    ' such as 10000 - 1000 = 9000.
                    Dim wk断端義手義足計_JISY08KF732_修正前返戻未収分 As Decimal = wk断端義手義足再審査による増減 + wk断端義手義足査定減

                    '身体障害者短期入所計_JISY08KF732_修正前請求分
                    Dim wk身体障害者短期入所計_JISY08KF732_修正前請求分 As Decimal = wk身体障害者短期入所収入額 - wk身体障害者短期入所レセプト返戻額

                    '身体障害者短期入所_減額認定適用者数_修正前請求分
                    Dim wk身体障害者短期入所_減額認定適用者数_修正前請求分 As Decimal = _common.Round((wk身体障害者短期入所計_JISY08KF732_修正前請求分) * 7 / 10, 0, enmRoundType.ROUND_DOWN) + wk身体障害者短期入所査定減

                    '身体障害者施設入所支援計_JISY08KF732_修正前請求分
                    Dim wk身体障害者施設入所支援計_JISY08KF732_修正前請求分 As Decimal = wk身体障害者施設入所支援収入額 - wk身体障害者施設入所支援レセプト返戻額

                    '身体障害者施設入所支援_減額認定適用者数_修正前請求分
                    Dim wk身体障害者施設入所支援_減額認定適用者数_修正前請求分 As Decimal = _common.Round((wk身体障害者施設入所支援計_JISY08KF732_修正前請求分) * 7 / 10, 0, enmRoundType.ROUND_DOWN) + wk身体障害者施設入所支援査定減

                    '小計1_修正前請求分
                    Dim wk小計1_修正前請求分 As Decimal = wk断端義手義足計_JISY08KF732_修正前請求分 + wk断端義手義足食事療養標準負担額 + wk身体障害者短期入所計_JISY08KF732_修正前請求分 + wk身体障害者短期入所食事療養標準負担額 + wk身体障害者施設入所支援計_JISY08KF732_修正前請求分

                    '小計1_修正前返戻未収分
                    Dim wk小計1_修正前返戻未収分 As Decimal = wk断端義手義足計_JISY08KF732_修正前返戻未収分 + wk断端義手義足生活療養標準負担額 + wk身体障害者短期入所_減額認定適用者数_修正前請求分 + wk身体障害者短期入所生活療養標準負担額 + wk身体障害者施設入所支援_減額認定適用者数_修正前請求分

                    '区分14計_修正前請求分
                    Dim wk区分14計_修正前請求分 As Decimal = wk区分14収入額 - wk区分14レセプト返戻額

                    '区分14_減額認定適用者数_修正前請求分
                    Dim wk区分14_減額認定適用者数_修正前請求分 As Decimal = wk区分14再審査による増減

                    '重度心身障害者特別給付事業計_JISY08KF732_修正前請求分
                    Dim wk重度心身障害者特別給付事業計_JISY08KF732_修正前請求分 As Decimal = wk重度心身障害者特別給付事業収入額 - wk重度心身障害者特別給付事業レセプト返戻額

                    '重度心身障害者特別給付事業_減額認定適用者数_修正前請求分
                    Dim wk重度心身障害者特別給付事業_減額認定適用者数_修正前請求分 As Decimal = wk重度心身障害者特別給付事業再審査による増減

                    '重度心身障害者居住支援事業計_JISY08KF732_修正前請求分
                    Dim wk重度心身障害者居住支援事業計_JISY08KF732_修正前請求分 As Decimal = wk重度心身障害者居住支援事業収入額 - wk重度心身障害者居住支援事業レセプト返戻額

                    '重度心身障害者居住支援事業計_JISY08KF732_修正前返戻未収分
                    Dim wk重度心身障害者居住支援事業計_JISY08KF732_修正前返戻未収分 As Decimal = wk重度心身障害者居住支援事業再審査による増減

                    '小計2_修正前請求分
                    Dim wk小計2_修正前請求分 As Decimal = wk区分14計_修正前請求分 + wk身体障害者施設入所支援食事療養費標準負担額 + wk重度心身障害者特別給付事業計_JISY08KF732_修正前請求分 + wk重度心身障害者特別給付事業食事療養標準負担額 + wk重度心身障害者居住支援事業計_JISY08KF732_修正前請求分

                    '小計2_修正前返戻未収分
                    Dim wk小計2_修正前返戻未収分 As Decimal = wk区分14_減額認定適用者数_修正前請求分 + wk身体障害者施設入所支援生活療養費標準負担額 + wk重度心身障害者特別給付事業_減額認定適用者数_修正前請求分 + wk重度心身障害者特別給付事業生活療養標準負担額 + wk重度心身障害者居住支援事業計_JISY08KF732_修正前返戻未収分

                    '身体障害者更生医療計_修正前請求分
                    Dim wk身体障害者更生医療計_修正前請求分 As Decimal = wk身体障害者更生医療収入額 - wk身体障害者更生医療レセプト返戻額

                    '身体障害者更生医療_更生医療減額認定所有者_修正前請求分
                    Dim wk身体障害者更生医療_更生医療減額認定所有者_修正前請求分 As Decimal = _common.Round((wk身体障害者更生医療計_修正前請求分) * 7 / 10, 0, enmRoundType.ROUND_DOWN) + _common.Round((wk身体障害者更生医療計_修正前請求分) * 総合戻り率, 0, enmRoundType.ROUND_DOWN)

                    '精神通院_精神通院公費減額認定所有者_修正前請求分
                    Dim wk精神通院_精神通院公費減額認定所有者_修正前請求分 As Decimal = wk精神通院収入額 - wk精神通院レセプト返戻額

                    '精神通院_精神通院公費減額認定所有者_修正前返戻未収分
                    Dim wk精神通院_精神通院公費減額認定所有者_修正前返戻未収分 As Decimal = wk精神通院再審査による増減 + wk精神通院査定減

                    '小計3_修正前請求分
                    Dim wk小計3_修正前請求分 As Decimal = wk身体障害者更生医療計_修正前請求分 + wk精神通院_精神通院公費減額認定所有者_修正前請求分

                    '小計3_修正前返戻未収分
                    Dim wk小計3_修正前返戻未収分 As Decimal = wk身体障害者更生医療_更生医療減額認定所有者_修正前請求分 + wk精神通院_精神通院公費減額認定所有者_修正前返戻未収分

                    '育成医療計_修正前請求分
                    Dim wk育成医療計_修正前請求分 As Decimal = wk育成医療収入額 - wk育成医療レセプト返戻額

                    '育成医療_育成医療自立支援医療費減額認定所有者_修正前請求分
                    Dim wk育成医療_育成医療自立支援医療費減額認定所有者_修正前請求分 As Decimal = _common.Round(CDec((wk育成医療計_修正前請求分) * (0.7 + 総合戻り率)), 0, enmRoundType.ROUND_DOWN)

                    '療養介護医療_療養減額認定所有者_修正前請求分
                    Dim wk療養介護医療_療養減額認定所有者_修正前請求分 As Decimal = wk療養介護医療収入額 - wk療養介護医療レセプト返戻額

                    '療養介護医療_療養減額認定所有者_修正前返戻未収分
                    Dim wk療養介護医療_療養減額認定所有者_修正前返戻未収分 As Decimal = wk療養介護医療再審査による増差減 + wk療養介護医療査定減

                    '小計4_修正前請求分
                    Dim wk小計4_修正前請求分 As Decimal = wk育成医療計_修正前請求分 + wk療養介護医療_療養減額認定所有者_修正前請求分

                    '小計4_修正前返戻未収分
                    Dim wk小計4_修正前返戻未収分 As Decimal = wk育成医療_育成医療自立支援医療費減額認定所有者_修正前請求分 + wk療養介護医療_療養減額認定所有者_修正前返戻未収分

                    '合計_修正前請求分
                    Dim wk合計_修正前請求分 As Decimal = wk小計1_修正前請求分 + wk小計2_修正前請求分 + wk小計3_修正前請求分 + wk小計4_修正前請求分

                    '合計_修正前返戻未収分
                    Dim wk合計_修正前返戻未収分 As Decimal = wk小計1_修正前返戻未収分 + wk小計2_修正前返戻未収分 + wk小計3_修正前返戻未収分 + wk小計4_修正前返戻未収分


                    ' The statement is rebuilt from scratch for every row, so no value from the
                    ' previous row carries over; every number is concatenated as a literal using
                    ' its default string conversion.
                    UpdSql = "UPDATE JISY08K7 SET "
                    ' Storing the rate beside the totals records which 基礎率 value the 更生医療 and 育成医療
                    ' figures of this row were computed with.
                    UpdSql &= " J0001 =  " & 総合戻り率
                    ' Net after all four deductions, e.g. 10000 - 200 - 1000 - 300 = 8500; the 請求分
                    ' total in J0018 subtracts only the receipt return, giving 9000 for the same
                    ' row.
                    UpdSql &= ",J0013 =  " & wk断端義手義足収入額 - wk断端義手義足再審査による増減 - wk断端義手義足レセプト返戻額 - wk断端義手義足過誤調整額  'Ⅰ1101まで - Ⅰ1102まで  - Ⅰ1105まで - Ⅰ1106まで
                    UpdSql &= ",J0018 =  " & wk断端義手義足計_JISY08KF732_修正前請求分
                    UpdSql &= ",J0019 =  " & wk断端義手義足計_JISY08KF732_修正前返戻未収分
                    ' J0021 to J0027 copy JISY08KF732 columns J1501 to J1506 one for one, skipping
                    ' J0024, each fetched with the same composite key as the 食事 and 生活 lookups.
                    UpdSql &= ",J0021 =  " & Refer2("JISY08KF732", "J1501",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0022 =  " & Refer2("JISY08KF732", "J1502",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0023 =  " & Refer2("JISY08KF732", "J1503",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0025 =  " & Refer2("JISY08KF732", "J1504",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0026 =  " & Refer2("JISY08KF732", "J1505",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0027 =  " & Refer2("JISY08KF732", "J1506",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0028 =  " & wk断端義手義足食事療養標準負担額
                    UpdSql &= ",J0029 =  " & wk断端義手義足生活療養標準負担額
                    UpdSql &= ",J0033 =  " & wk身体障害者短期入所収入額 - wk身体障害者短期入所再審査による増減 - wk身体障害者短期入所レセプト返戻額 - wk身体障害者短期入所過誤調整額  'Ⅰ1201まで - Ⅰ1202まで - Ⅰ1205まで - Ⅰ1206まで
                    UpdSql &= ",J0038 =  " & wk身体障害者短期入所計_JISY08KF732_修正前請求分
                    ' Truncated 70 percent of the 請求分 total plus 査定減: with income 10005 and return
                    ' 1000 the total is 9005, 9005 * 7 / 10 = 6303.5 rounds down to 6303, and 査定減
                    ' 100 brings it to 6403.
                    UpdSql &= ",J0039 =  " & wk身体障害者短期入所_減額認定適用者数_修正前請求分
                    ' Same one-for-one copy for the short-stay block: J2501 to J2506 go into J0041
                    ' to J0047, skipping J0044.
                    UpdSql &= ",J0041 =  " & Refer2("JISY08KF732", "J2501",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0042 =  " & Refer2("JISY08KF732", "J2502",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0043 =  " & Refer2("JISY08KF732", "J2503",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0045 =  " & Refer2("JISY08KF732", "J2504",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0046 =  " & Refer2("JISY08KF732", "J2505",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0047 =  " & Refer2("JISY08KF732", "J2506",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0048 =  " & wk身体障害者短期入所食事療養標準負担額
                    UpdSql &= ",J0049 =  " & wk身体障害者短期入所生活療養標準負担額
                    UpdSql &= ",J0053 =  " & wk身体障害者施設入所支援収入額 - wk身体障害者施設入所支援再審査による増減 - wk身体障害者施設入所支援レセプト返戻額 - wk身体障害者施設入所支援過誤調整額  'Ⅰ1301まで - Ⅰ1302まで - Ⅰ1305まで - Ⅰ1306まで
                    UpdSql &= ",J0058 =  " & wk身体障害者施設入所支援計_JISY08KF732_修正前請求分
                    ' Same rule as J0039: the 施設入所支援 請求分 total times 7/10, truncated, plus the
                    ' J0057 査定減.
                    UpdSql &= ",J0059 =  " & wk身体障害者施設入所支援_減額認定適用者数_修正前請求分
                    ' Subtotal 1 請求分 adds the 断端義手義足, 短期入所 and 施設入所支援 totals plus the 食事 amounts
                    ' of the first two blocks; J0062 adds the matching 返戻未収分 figures plus their 生活
                    ' amounts.
                    UpdSql &= ",J0061 =  " & wk小計1_修正前請求分
                    UpdSql &= ",J0062 =  " & wk小計1_修正前返戻未収分
                    ' Written as a constant 0 whatever the row holds; J0123 is treated the same
                    ' way for subtotal 2.
                    UpdSql &= ",J0063 =  " & 0  '0固定
                    UpdSql &= ",J0073 =  " & wk区分14収入額 - wk区分14再審査による増減 - wk区分14レセプト返戻額 - wk区分14過誤調整額  'Ⅰ1401まで - Ⅰ1402まで - Ⅰ1405まで - Ⅰ1406まで
                    UpdSql &= ",J0078 =  " & wk区分14計_修正前請求分
                    ' For 区分14 this column is just the re-examination change, with no 70 percent
                    ' factor and no 査定減.
                    UpdSql &= ",J0079 =  " & wk区分14_減額認定適用者数_修正前請求分
                    ' J3501 to J3505 go into J0081 to J0086, skipping J0084; J3506 is never read.
                    UpdSql &= ",J0081 =  " & Refer2("JISY08KF732", "J3501",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0082 =  " & Refer2("JISY08KF732", "J3502",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0083 =  " & Refer2("JISY08KF732", "J3503",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0085 =  " & Refer2("JISY08KF732", "J3504",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0086 =  " & Refer2("JISY08KF732", "J3505",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0088 =  " & wk身体障害者施設入所支援食事療養費標準負担額
                    UpdSql &= ",J0089 =  " & wk身体障害者施設入所支援生活療養費標準負担額
                    UpdSql &= ",J0093 =  " & wk重度心身障害者特別給付事業収入額 - wk重度心身障害者特別給付事業再審査による増減 - wk重度心身障害者特別給付事業レセプト返戻額 - wk重度心身障害者特別給付事業査定減  'Ⅰ1501まで - Ⅰ1502まで - Ⅰ1505まで - Ⅰ1506まで
                    UpdSql &= ",J0098 =  " & wk重度心身障害者特別給付事業計_JISY08KF732_修正前請求分
                    UpdSql &= ",J0099 =  " & wk重度心身障害者特別給付事業_減額認定適用者数_修正前請求分
                    ' J4501 to J4505 go into J0101 to J0106, skipping J0104, with the same key as
                    ' the other lookups.
                    UpdSql &= ",J0101 =  " & Refer2("JISY08KF732", "J4501",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0102 =  " & Refer2("JISY08KF732", "J4502",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0103 =  " & Refer2("JISY08KF732", "J4503",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0105 =  " & Refer2("JISY08KF732", "J4504",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0106 =  " & Refer2("JISY08KF732", "J4505",
                                    "NENDO = '" & rcdJISY08K7.Item("tb1_NENDO") & "'" & " And " &
                                    "TCD" & " = " & rcdJISY08K7.Item("tb1_TCD") & " And " &
                                    "HCD" & " = " & rcdJISY08K7.Item("tb1_HCD") & " And " &
                                    "KBN" & " = '" & wk区分 & "'", "")
                    UpdSql &= ",J0108 =  " & wk重度心身障害者特別給付事業食事療養標準負担額
                    UpdSql &= ",J0109 =  " & wk重度心身障害者特別給付事業生活療養標準負担額
                    ' Fourth deduction here is the 査定減 read from J0116, mirroring the pattern of
                    ' J0093.
                    UpdSql &= ",J0113 =  " & wk重度心身障害者居住支援事業収入額 - wk重度心身障害者居住支援事業再審査による増減 - wk重度心身障害者居住支援事業レセプト返戻額 - wk重度心身障害者居住支援事業査定減
                    UpdSql &= ",J0118 =  " & wk重度心身障害者居住支援事業計_JISY08KF732_修正前請求分
                    UpdSql &= ",J0119 =  " & wk重度心身障害者居住支援事業計_JISY08KF732_修正前返戻未収分
                    ' Subtotal 2 adds the 区分14, 特別給付事業 and 居住支援事業 totals plus the 施設入所支援 and
                    ' 特別給付事業 食事 amounts; J0122 is the 返戻未収分 counterpart built from the
                    ' re-examination figures and the 生活 amounts.
                    UpdSql &= ",J0121 =  " & wk小計2_修正前請求分
                    UpdSql &= ",J0122 =  " & wk小計2_修正前返戻未収分
                    UpdSql &= ",J0123 =  " & 0  '0固定
                    UpdSql &= ",J0133 =  " & wk身体障害者更生医療収入額 - wk身体障害者更生医療再審査による増減 - wk身体障害者更生医療レセプト返戻額 - wk身体障害者更生医療過誤調整額
                    UpdSql &= ",J0138 =  " & wk身体障害者更生医療計_修正前請求分
                    ' Two separately truncated parts are added: 70 percent of the total and the
                    ' total times 総合戻り率. With total 9005 and rate 0.05 this is 6303 (from 6303.5)
                    ' + 450 (from 450.25) = 6753.
                    UpdSql &= ",J0139 =  " & wk身体障害者更生医療_更生医療減額認定所有者_修正前請求分
                    UpdSql &= ",J0143 =  " & wk精神通院収入額 - wk精神通院再審査による増減 - wk精神通院レセプト返戻額 - wk精神通院過誤調整額
                    UpdSql &= ",J0148 =  " & wk精神通院_精神通院公費減額認定所有者_修正前請求分
                    UpdSql &= ",J0149 =  " & wk精神通院_精神通院公費減額認定所有者_修正前返戻未収分
                    ' Subtotal 3 is 更生医療 plus 精神通院; its 返戻未収分 in J0152 adds the rate-based 更生医療
                    ' figure to 精神通院 re-examination plus assessment.
                    UpdSql &= ",J0151 =  " & wk小計3_修正前請求分
                    UpdSql &= ",J0152 =  " & wk小計3_修正前返戻未収分
                    UpdSql &= ",J0163 =  " & wk育成医療収入額 - wk育成医療再審査による増減 - wk育成医療レセプト返戻額 - wk育成医療過誤調整額
                    UpdSql &= ",J0168 =  " & wk育成医療計_修正前請求分
                    ' Unlike J0139, the factor 0.7 + 総合戻り率 is applied once and truncated once.
                    ' Because 0.7 is a Double literal, the product is computed in Double and
                    ' converted back with CDec. With total 19 and rate 0.05 this gives 19 * 0.75 =
                    ' 14.25, truncated to 14, whereas the two-part J0139 rule would give 13 + 0 =
                    ' 13.
                    UpdSql &= ",J0169 =  " & wk育成医療_育成医療自立支援医療費減額認定所有者_修正前請求分
                    UpdSql &= ",J0173 =  " & wk療養介護医療収入額 - wk療養介護医療再審査による増差減 - wk療養介護医療レセプト返戻額 - wk療養介護医療過誤調整額
                    UpdSql &= ",J0178 =  " & wk療養介護医療_療養減額認定所有者_修正前請求分
                    UpdSql &= ",J0179 =  " & wk療養介護医療_療養減額認定所有者_修正前返戻未収分
                    ' Subtotal 4 is 育成医療 plus 療養介護医療; J0182 adds the rate-based 育成医療 figure to
                    ' 療養介護医療 re-examination plus assessment.
                    UpdSql &= ",J0181 =  " & wk小計4_修正前請求分
                    UpdSql &= ",J0182 =  " & wk小計4_修正前返戻未収分
                    ' Grand totals add the four subtotals on each side, so any change to a
                    ' subtotal formula flows into J0191, J0192 and the ratio in J0193.
                    UpdSql &= ",J0191 =  " & wk合計_修正前請求分
                    UpdSql &= ",J0192 =  " & wk合計_修正前返戻未収分
                    ' Ratio of 返戻未収分 to 請求分 grand totals, rounded to 8 decimals with ROUND_OFF;
                    ' for example 1500 / 60000 = 0.025 is stored as 0.02500000. A zero 請求分 total
                    ' writes 0 instead of dividing, because Decimal division by zero would throw
                    ' DivideByZeroException.
                    UpdSql &= ",J0193 =  " & If(wk合計_修正前請求分 = 0, 0, _common.Round(wk合計_修正前返戻未収分 / wk合計_修正前請求分, 8, enmRoundType.ROUND_OFF))

                    ' PKSEQ from the same reader row ties the UPDATE to exactly the row whose
                    ' values were read.
                    UpdSql += " where PKSEQ = " & rcdJISY08K7.Item("tb1_PKSEQ") & ";"
                    ' Runs once per row inside the loop; rows already updated before a later row
                    ' fails are not reverted by this method.
                    _database.ExecuteSql(UpdSql)

                End While
            End If
            rtn = True
        Catch ex As Exception
            ' Prefixing the method name marks which step failed while the original exception is
            ' kept as InnerException; conversion errors, SQL errors and Refer2 failures all arrive
            ' here.
            Throw New Exception("J070315更 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure; the Nothing check covers ExecuteSql2 throwing
            ' before the reader was ever assigned.
            If rcdJISY08K7 IsNot Nothing Then
                rcdJISY08K7.Dispose()
            End If
        End Try

        Return rtn
    End Function

End Class

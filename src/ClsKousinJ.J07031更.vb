' Recalculates derived columns of the JISY0813 rows that match the class's FiscalYear,
' PrefectureNumber and, depending on gikbn1, InsurerNumber or the 保険者マスタ SEL flag. A single reader
' walks the matching rows. For each row it reads the stored source columns, fetches further
' figures from JISY08F32 and a rate from 基礎率 through Refer2, and derives differences, rounded
' shares, section totals and a final ratio. It then writes one UPDATE per row, keyed by PKSEQ,
' through _database.ExecuteSql while the reader is still open. The method returns True after the
' loop ends, wraps any exception with its own name, and disposes the reader in Finally.
Option Strict Off
Option Explicit On
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

        ''' <summary>
        ''' gikbn1 is pasted into the WHERE clause as a bare number and compared with 0 and with 1.
        ''' A value of 0 selects only rows for InsurerNumber. A value of 1 selects every insurer
        ''' whose 保険者マスタ SEL is 1. Any other value matches neither branch, so no rows are read and
        ''' the method still returns True. Failures are rethrown rather than reported as False.
        ''' </summary>
        Public Function J07031更(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever produced a
        ' reader before disposing it.
        Dim read1 As OdbcDataReader = Nothing
        ' Holds the SELECT text first and is then reused for each row's UPDATE. The SELECT is no
        ' longer needed once ExecuteSql2 has run.
        Dim sSql As String
        J07031更 = False

        ' Every selected column gets a tb1_ alias, and the loop reads values only through those
        ' aliases. Renaming an alias here without changing the matching read1("tb1_...") lookup
        ' makes that lookup fail at run time.
        sSql = "select "
        sSql = sSql & " tb1.PKSEQ" & " as tb1_PKSEQ"
        sSql = sSql & ",tb1.NENDO" & " as tb1_NENDO"
        sSql = sSql & ",tb1.TUKI" & " as tb1_TUKI"
        sSql = sSql & ",tb1.TCD" & " as tb1_TCD"
        sSql = sSql & ",tb1.HCD" & " as tb1_HCD"
        sSql = sSql & ",tb1.DIV" & " as tb1_DIV"
        sSql = sSql & ",tb1.CHKKEY" & " as tb1_CHKKEY"
        sSql = sSql & ",tb1.J0001" & " as tb1_J0001"
        sSql = sSql & ",tb1.J0011" & " as tb1_J0011"
        sSql = sSql & ",tb1.J0012" & " as tb1_J0012"
        sSql = sSql & ",tb1.J0013" & " as tb1_J0013"
        sSql = sSql & ",tb1.J0015" & " as tb1_J0015"
        sSql = sSql & ",tb1.J0016" & " as tb1_J0016"
        sSql = sSql & ",tb1.J0017" & " as tb1_J0017"
        sSql = sSql & ",tb1.J0018" & " as tb1_J0018"
        sSql = sSql & ",tb1.J0019" & " as tb1_J0019"
        sSql = sSql & ",tb1.J0021" & " as tb1_J0021"
        sSql = sSql & ",tb1.J0022" & " as tb1_J0022"
        sSql = sSql & ",tb1.J0023" & " as tb1_J0023"
        sSql = sSql & ",tb1.J0025" & " as tb1_J0025"
        sSql = sSql & ",tb1.J0026" & " as tb1_J0026"
        sSql = sSql & ",tb1.J0027" & " as tb1_J0027"
        sSql = sSql & ",tb1.J0028" & " as tb1_J0028"
        sSql = sSql & ",tb1.J0029" & " as tb1_J0029"
        sSql = sSql & ",tb1.J0031" & " as tb1_J0031"
        sSql = sSql & ",tb1.J0032" & " as tb1_J0032"
        sSql = sSql & ",tb1.J0033" & " as tb1_J0033"
        sSql = sSql & ",tb1.J0035" & " as tb1_J0035"
        sSql = sSql & ",tb1.J0036" & " as tb1_J0036"
        sSql = sSql & ",tb1.J0037" & " as tb1_J0037"
        sSql = sSql & ",tb1.J0038" & " as tb1_J0038"
        sSql = sSql & ",tb1.J0039" & " as tb1_J0039"
        sSql = sSql & ",tb1.J0041" & " as tb1_J0041"
        sSql = sSql & ",tb1.J0042" & " as tb1_J0042"
        sSql = sSql & ",tb1.J0043" & " as tb1_J0043"
        sSql = sSql & ",tb1.J0045" & " as tb1_J0045"
        sSql = sSql & ",tb1.J0046" & " as tb1_J0046"
        sSql = sSql & ",tb1.J0047" & " as tb1_J0047"
        sSql = sSql & ",tb1.J0048" & " as tb1_J0048"
        sSql = sSql & ",tb1.J0049" & " as tb1_J0049"
        sSql = sSql & ",tb1.J0051" & " as tb1_J0051"
        sSql = sSql & ",tb1.J0052" & " as tb1_J0052"
        sSql = sSql & ",tb1.J0053" & " as tb1_J0053"
        sSql = sSql & ",tb1.J0055" & " as tb1_J0055"
        sSql = sSql & ",tb1.J0056" & " as tb1_J0056"
        sSql = sSql & ",tb1.J0057" & " as tb1_J0057"
        sSql = sSql & ",tb1.J0058" & " as tb1_J0058"
        sSql = sSql & ",tb1.J0059" & " as tb1_J0059"
        sSql = sSql & ",tb1.J0061" & " as tb1_J0061"
        sSql = sSql & ",tb1.J0062" & " as tb1_J0062"
        sSql = sSql & ",tb1.J0063" & " as tb1_J0063"
        sSql = sSql & ",tb1.J0071" & " as tb1_J0071"
        sSql = sSql & ",tb1.J0072" & " as tb1_J0072"
        sSql = sSql & ",tb1.J0073" & " as tb1_J0073"
        sSql = sSql & ",tb1.J0075" & " as tb1_J0075"
        sSql = sSql & ",tb1.J0076" & " as tb1_J0076"
        sSql = sSql & ",tb1.J0078" & " as tb1_J0078"
        sSql = sSql & ",tb1.J0079" & " as tb1_J0079"
        sSql = sSql & ",tb1.J0081" & " as tb1_J0081"
        sSql = sSql & ",tb1.J0082" & " as tb1_J0082"
        sSql = sSql & ",tb1.J0083" & " as tb1_J0083"
        sSql = sSql & ",tb1.J0085" & " as tb1_J0085"
        sSql = sSql & ",tb1.J0086" & " as tb1_J0086"
        sSql = sSql & ",tb1.J0088" & " as tb1_J0088"
        sSql = sSql & ",tb1.J0089" & " as tb1_J0089"
        sSql = sSql & ",tb1.J0091" & " as tb1_J0091"
        sSql = sSql & ",tb1.J0092" & " as tb1_J0092"
        sSql = sSql & ",tb1.J0093" & " as tb1_J0093"
        sSql = sSql & ",tb1.J0095" & " as tb1_J0095"
        sSql = sSql & ",tb1.J0096" & " as tb1_J0096"
        sSql = sSql & ",tb1.J0098" & " as tb1_J0098"
        sSql = sSql & ",tb1.J0099" & " as tb1_J0099"
        sSql = sSql & ",tb1.J0101" & " as tb1_J0101"
        sSql = sSql & ",tb1.J0102" & " as tb1_J0102"
        sSql = sSql & ",tb1.J0103" & " as tb1_J0103"
        sSql = sSql & ",tb1.J0105" & " as tb1_J0105"
        sSql = sSql & ",tb1.J0106" & " as tb1_J0106"
        sSql = sSql & ",tb1.J0108" & " as tb1_J0108"
        sSql = sSql & ",tb1.J0109" & " as tb1_J0109"
        sSql = sSql & ",tb1.J0111" & " as tb1_J0111"
        sSql = sSql & ",tb1.J0112" & " as tb1_J0112"
        sSql = sSql & ",tb1.J0113" & " as tb1_J0113"
        sSql = sSql & ",tb1.J0115" & " as tb1_J0115"
        sSql = sSql & ",tb1.J0116" & " as tb1_J0116"
        sSql = sSql & ",tb1.J0118" & " as tb1_J0118"
        sSql = sSql & ",tb1.J0119" & " as tb1_J0119"
        sSql = sSql & ",tb1.J0121" & " as tb1_J0121"
        sSql = sSql & ",tb1.J0122" & " as tb1_J0122"
        sSql = sSql & ",tb1.J0123" & " as tb1_J0123"
        sSql = sSql & ",tb1.J0131" & " as tb1_J0131"
        sSql = sSql & ",tb1.J0132" & " as tb1_J0132"
        sSql = sSql & ",tb1.J0133" & " as tb1_J0133"
        sSql = sSql & ",tb1.J0135" & " as tb1_J0135"
        sSql = sSql & ",tb1.J0136" & " as tb1_J0136"
        sSql = sSql & ",tb1.J0137" & " as tb1_J0137"
        sSql = sSql & ",tb1.J0138" & " as tb1_J0138"
        sSql = sSql & ",tb1.J0139" & " as tb1_J0139"
        sSql = sSql & ",tb1.J0141" & " as tb1_J0141"
        sSql = sSql & ",tb1.J0142" & " as tb1_J0142"
        sSql = sSql & ",tb1.J0143" & " as tb1_J0143"
        sSql = sSql & ",tb1.J0145" & " as tb1_J0145"
        sSql = sSql & ",tb1.J0146" & " as tb1_J0146"
        sSql = sSql & ",tb1.J0147" & " as tb1_J0147"
        sSql = sSql & ",tb1.J0148" & " as tb1_J0148"
        sSql = sSql & ",tb1.J0149" & " as tb1_J0149"
        sSql = sSql & ",tb1.J0151" & " as tb1_J0151"
        sSql = sSql & ",tb1.J0152" & " as tb1_J0152"
        sSql = sSql & ",tb1.J0161" & " as tb1_J0161"
        sSql = sSql & ",tb1.J0162" & " as tb1_J0162"
        sSql = sSql & ",tb1.J0163" & " as tb1_J0163"
        sSql = sSql & ",tb1.J0165" & " as tb1_J0165"
        sSql = sSql & ",tb1.J0166" & " as tb1_J0166"
        sSql = sSql & ",tb1.J0167" & " as tb1_J0167"
        sSql = sSql & ",tb1.J0168" & " as tb1_J0168"
        sSql = sSql & ",tb1.J0169" & " as tb1_J0169"
        sSql = sSql & ",tb1.J0171" & " as tb1_J0171"
        sSql = sSql & ",tb1.J0172" & " as tb1_J0172"
        sSql = sSql & ",tb1.J0173" & " as tb1_J0173"
        sSql = sSql & ",tb1.J0175" & " as tb1_J0175"
        sSql = sSql & ",tb1.J0176" & " as tb1_J0176"
        sSql = sSql & ",tb1.J0177" & " as tb1_J0177"
        sSql = sSql & ",tb1.J0178" & " as tb1_J0178"
        sSql = sSql & ",tb1.J0179" & " as tb1_J0179"
        sSql = sSql & ",tb1.J0181" & " as tb1_J0181"
        sSql = sSql & ",tb1.J0182" & " as tb1_J0182"
        sSql = sSql & ",tb1.J0191" & " as tb1_J0191"
        sSql = sSql & ",tb1.J0192" & " as tb1_J0192"
        sSql = sSql & ",tb1.J0193" & " as tb1_J0193"

        ' Only JISY0813 is scanned. The extra figures come later, per row, from JISY08F32 and 基礎率
        ' rather than through a join.
        sSql = sSql & " from JISY0813" & " as tb1"
        ' NENDO is compared as a quoted literal. TCD and HCD on the following lines are compared
        ' as unquoted numbers taken from ToString of the class members.
        sSql = sSql & "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        sSql = sSql & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString & " "
        ' The parenthesised OR works as follows. With gikbn1 = 0 it reads "(HCD = n and 0 = 0) or
        ' (SEL = 1 and 0 = 1)", so only insurer n matches. With gikbn1 = 1 the first branch
        ' becomes "1 = 0", so only rows whose 保険者マスタ SEL is 1 match. The subquery must yield at
        ' most one row per TCD/HCD pair.
        sSql = sSql & " and " & " (" & "(tb1.HCD = " & " " & InsurerNumber.ToString & " "
        sSql = sSql & " and " & " " & " " & gikbn1.ToString & "" & " = 0)" & " or (" & " (select SEL from 保険者マスタ where " & " TCD" & " = tb1.TCD " & " and " & " HCD" & " = tb1.HCD)" & "  = 1 " & " and " & " " & " " & gikbn1.ToString & "" & "= 1" & ")" & ")" & " "
        ' The literal 001 is read as the number 1, so the range is 1 to 887. This covers both HCD
        ' bands that the rate selection below distinguishes (1–299 and 300–887).
        sSql = sSql & " and " & " tb1.HCD" & " between 001" & " and 887 "
        Try
            ' The reader stays open for the whole loop while each row's UPDATE is sent through
            ' ExecuteSql on the same _database object.
            read1 = _database.ExecuteSql2(sSql)
            ' With no matching rows the loop is skipped entirely, and the method still reaches the
            ' True assignment.
            If read1.HasRows = True Then
                Do While read1.Read = True
                        ' Each column is converted implicitly under Option Strict Off. A NULL
                        ' column makes the conversion throw, which aborts the whole run through
                        ' the Catch below. NENDO becomes a DateTime here, and this DateTime's
                        ' string form is what the 基礎率 filter on the rate line receives.
                        Dim F08F_NENDO As DateTime = read1("tb1_NENDO")
                        Dim F08F_HCD As Decimal = read1("tb1_HCD")
                        Dim F31_J0011 As Decimal = read1("tb1_J0011")
                        Dim F31_J0012 As Decimal = read1("tb1_J0012")
                        Dim F31_J0015 As Decimal = read1("tb1_J0015")
                        Dim F31_J0016 As Decimal = read1("tb1_J0016")
                        Dim F31_J0017 As Decimal = read1("tb1_J0017")
                        ' Each Refer2 call fetches a single JISY08F32 column. Its filter is built
                        ' from the raw reader values of NENDO, TCD and HCD, not from the converted
                        ' locals. Per row the method makes thirty such JISY08F32 lookups, each a
                        ' separate call.
                        Dim F31_J1502 As Decimal = Refer2("JISY08F32", "J1502", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim F31_J1506 As Decimal = Refer2("JISY08F32", "J1506", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim F31_J1508 As Decimal = Refer2("JISY08F32", "J1508", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim F31_J1509 As Decimal = Refer2("JISY08F32", "J1509", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim F31_J0031 As Decimal = read1("tb1_J0031")
                        Dim F31_J0032 As Decimal = read1("tb1_J0032")
                        Dim F31_J0035 As Decimal = read1("tb1_J0035")
                        Dim F31_J0036 As Decimal = read1("tb1_J0036")
                        Dim F31_J0037 As Decimal = read1("tb1_J0037")
                        Dim F31_J2502 As Decimal = Refer2("JISY08F32", "J2502", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim F31_J2506 As Decimal = Refer2("JISY08F32", "J2506", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim F31_J2508 As Decimal = Refer2("JISY08F32", "J2508", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim F31_J2509 As Decimal = Refer2("JISY08F32", "J2509", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim F31_J0051 As Decimal = read1("tb1_J0051")
                        Dim F31_J0052 As Decimal = read1("tb1_J0052")
                        Dim F31_J0055 As Decimal = read1("tb1_J0055")
                        Dim F31_J0056 As Decimal = read1("tb1_J0056")
                        Dim F31_J0057 As Decimal = read1("tb1_J0057")
                        Dim F31_J0071 As Decimal = read1("tb1_J0071")
                        Dim F31_J0072 As Decimal = read1("tb1_J0072")
                        Dim F31_J0075 As Decimal = read1("tb1_J0075")
                        Dim F31_J0076 As Decimal = read1("tb1_J0076")
                        Dim F31_J3502 As Decimal = Refer2("JISY08F32", "J3502", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim F31_J3508 As Decimal = Refer2("JISY08F32", "J3508", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim F31_J3509 As Decimal = Refer2("JISY08F32", "J3509", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim F31_J0091 As Decimal = read1("tb1_J0091")
                        Dim F31_J0092 As Decimal = read1("tb1_J0092")
                        Dim F31_J0095 As Decimal = read1("tb1_J0095")
                        Dim F31_J0096 As Decimal = read1("tb1_J0096")
                        Dim F31_J4502 As Decimal = Refer2("JISY08F32", "J4502", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim F31_J4508 As Decimal = Refer2("JISY08F32", "J4508", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim F31_J4509 As Decimal = Refer2("JISY08F32", "J4509", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim F31_J0111 As Decimal = read1("tb1_J0111")
                        Dim F31_J0112 As Decimal = read1("tb1_J0112")
                        Dim F31_J0115 As Decimal = read1("tb1_J0115")
                        Dim F31_J0116 As Decimal = read1("tb1_J0116")
                        Dim F31_J0131 As Decimal = read1("tb1_J0131")
                        Dim F31_J0132 As Decimal = read1("tb1_J0132")
                        Dim F31_J0135 As Decimal = read1("tb1_J0135")
                        Dim F31_J0136 As Decimal = read1("tb1_J0136")
                        Dim F31_J0141 As Decimal = read1("tb1_J0141")
                        Dim F31_J0142 As Decimal = read1("tb1_J0142")
                        Dim F31_J0145 As Decimal = read1("tb1_J0145")
                        Dim F31_J0146 As Decimal = read1("tb1_J0146")
                        Dim F31_J0147 As Decimal = read1("tb1_J0147")
                        Dim F31_J0161 As Decimal = read1("tb1_J0161")
                        Dim F31_J0162 As Decimal = read1("tb1_J0162")
                        Dim F31_J0165 As Decimal = read1("tb1_J0165")
                        Dim F31_J0166 As Decimal = read1("tb1_J0166")
                        Dim F31_J0171 As Decimal = read1("tb1_J0171")
                        Dim F31_J0172 As Decimal = read1("tb1_J0172")
                        Dim F31_J0175 As Decimal = read1("tb1_J0175")
                        Dim F31_J0176 As Decimal = read1("tb1_J0176")
                        Dim F31_J0177 As Decimal = read1("tb1_J0177")
                        ' The rate is chosen by HCD band: 1–299 reads 基礎率 with 区分コード 09, and
                        ' 300–887 reads it with 区分コード 13. Any other HCD gets 0. The If operator
                        ' evaluates only the chosen branch, so at most one 基礎率 lookup runs per
                        ' row.
                        Dim F31_J0001 As Decimal = If(F08F_HCD >= 1 And F08F_HCD <= 299, Refer2("基礎率", "率", "年度 = '" & F08F_NENDO & "' And 区分コード = 09", ""), If(F08F_HCD >= 300 And F08F_HCD <= 887, Refer2("基礎率", "率", "年度 = '" & F08F_NENDO & "' And 区分コード = 13", ""), 0))

                        ' In the 一般 section the total is J0011 minus J0015, and 基本計1 is simply
                        ' J0012 plus J0017, with no 7/10 share applied.
                        Dim Kei一般_当月給付費総額 As Decimal = F31_J0011 - F31_J0015
                        Dim Kei一般_当月基本計1 As Decimal = F31_J0012 + F31_J0017
                        Dim Kei施設_当月給付費総額 As Decimal = F31_J0031 - F31_J0035
                        ' For 施設, 基本計1 is 7/10 of the total, rounded with ROUND_DOWN at zero
                        ' decimals. The rounded value is formatted with group separators, parsed
                        ' back through CDbl, and added to J0037. For example, a total of 12,345
                        ' gives 8,641.5 before rounding; 8,641 is formatted as "8,641" and read
                        ' back as 8641.
                        Dim Kei施設_当月基本計1 As Decimal = CDec(CDbl(String.Format("{0:###,###,###,##0}", _common.Round(Kei施設_当月給付費総額 * 7 / 10, 0, enmRoundType.ROUND_DOWN))) + CDbl(F31_J0037))
                        Dim Kei特施_当月給付費総額 As Decimal = F31_J0051 - F31_J0055
                        ' 特施 repeats the 施設 rule on J0051/J0055, adding J0057 after the rounded
                        ' 7/10 share.
                        Dim Kei特施_当月基本計1 As Decimal = CDec(CDbl(String.Format("{0:###,###,###,##0}", _common.Round(Kei特施_当月給付費総額 * 7 / 10, 0, enmRoundType.ROUND_DOWN))) + CDbl(F31_J0057))

                        ' The combined total interleaves the three section totals with the
                        ' JISY08F32 columns J1508 and J2508. The 基本計1 total on the next line does
                        ' the same with J1509 and J2509.
                        Dim Kei計_当月給付費総額 As Decimal = Kei一般_当月給付費総額 + F31_J1508 + Kei施設_当月給付費総額 + F31_J2508 + Kei特施_当月給付費総額
                        Dim Kei計_当月基本計1 As Decimal = Kei一般_当月基本計1 + F31_J1509 + Kei施設_当月基本計1 + F31_J2509 + Kei特施_当月基本計1

                        ' The adjusted totals use the 071/091/111 column groups in the same "first
                        ' minus fifth" pattern. 減額等 is taken directly from the second column of
                        ' each group.
                        Dim Kei一般_当月調整後給付費総額 As Decimal = F31_J0071 - F31_J0075
                        Dim Kei一般_減額等 As Decimal = F31_J0072
                        Dim Kei施設_当月調整後給付費総額 As Decimal = F31_J0091 - F31_J0095
                        Dim Kei施設_減額等 As Decimal = F31_J0092
                        Dim Kei特施_当月調整後給付費総額 As Decimal = F31_J0111 - F31_J0115
                        Dim Kei特施_減額等 As Decimal = F31_J0112

                        ' The combined adjusted figures add J3508/J4508 to the totals and
                        ' J3509/J4509 to 減額等. The lookup for the third section has no counterpart
                        ' in these sums.
                        Dim Kei計_当月調整後給付費総額 As Decimal = Kei一般_当月調整後給付費総額 + F31_J3508 + Kei施設_当月調整後給付費総額 + F31_J4508 + Kei特施_当月調整後給付費総額
                        Dim Kei計_減額等 As Decimal = Kei一般_減額等 + F31_J3509 + Kei施設_減額等 + F31_J4509 + Kei特施_減額等

                        ' The 一般 municipal base is J0131 minus J0135.
                        Dim Kei一般_市町村負担_基本額 As Decimal = F31_J0131 - F31_J0135
                        ' The two shares are rounded separately and then added. For example, a
                        ' base of 1,000 at a rate of 0.125 gives 700 + 125 = 825.
                        Dim Kei一般_市町村負担_緩和後 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(Kei一般_市町村負担_基本額 * 7 / 10, 0, enmRoundType.ROUND_DOWN)))
                        Dim Kei一般_市町村負担_緩和後1 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(Kei一般_市町村負担_基本額 * F31_J0001, 0, enmRoundType.ROUND_DOWN)))
                        Dim Kei一般_市町村負担額 As Decimal = Kei一般_市町村負担_緩和後 + Kei一般_市町村負担_緩和後1

                        ' The cash and 第1号 figures use the 141 group: first minus fifth, and
                        ' second plus seventh. They are then added onto the municipal base and
                        ' burden.
                        Dim Kei一般_現金収入額 As Decimal = F31_J0141 - F31_J0145
                        Dim Kei一般_第1号保険者負担相当額 As Decimal = F31_J0142 + F31_J0147

                        Dim Kei一般_市町村負担_基本額1 As Decimal = Kei一般_市町村負担_基本額 + Kei一般_現金収入額
                        Dim Kei一般_市町村負担額1 As Decimal = Kei一般_市町村負担額 + Kei一般_第1号保険者負担相当額

                        ' The 施設 municipal base uses the 161 group in the same way as the 一般 base.
                        Dim Kei施設_市町村負担_基本額 As Decimal = F31_J0161 - F31_J0165
                        ' Unlike 一般, this multiplies by 0.7 plus the rate and rounds once, so
                        ' results can differ by one. For example, with a base of 1,005 and a rate
                        ' of 0.125, the 一般 method gives 703 + 125 = 828, while this one gives
                        ' 829.125, rounded down to 829. The 0.7 literal is a Double, so this
                        ' product is computed in Double.
                        Dim Kei施設_市町村負担額 As Decimal = CDec(String.Format("{0:###,###,###,##0}", _common.Round(Kei施設_市町村負担_基本額 * (0.7 + F31_J0001), 0, enmRoundType.ROUND_DOWN)))
                        ' The 施設 cash and 第1号 figures mirror the 一般 ones on the 171 group and are
                        ' added the same way.
                        Dim Kei施設_現金収入額 As Decimal = F31_J0171 - F31_J0175
                        Dim Kei施設_第1号保険者負担相当額 As Decimal = F31_J0172 + F31_J0177

                        Dim Kei施設_市町村負担_基本額1 As Decimal = Kei施設_市町村負担_基本額 + Kei施設_現金収入額
                        Dim Kei施設_市町村負担額1 As Decimal = Kei施設_市町村負担額 + Kei施設_第1号保険者負担相当額

                        ' These grand totals feed J0191 and J0192. Their ratio becomes J0193 in
                        ' the UPDATE.
                        Dim Kei計_市町村負担_基本額 As Decimal = Kei計_当月給付費総額 + Kei計_当月調整後給付費総額 + Kei一般_市町村負担_基本額1 + Kei施設_市町村負担_基本額1
                        Dim Kei計_市町村負担額 As Decimal = Kei計_当月基本計1 + Kei計_減額等 + Kei一般_市町村負担額1 + Kei施設_市町村負担額1

                        ' Each local below feeds the SET column with the same suffix. Within each
                        ' group, "3" is first minus second minus fifth minus sixth, "8" is first
                        ' minus fifth, and "9" is the 基本計1 or 減額等 figure.
                        Dim J07031更_J0001 As Decimal = F31_J0001
                        ' For example, if J0011 = 500, J0012 = 100, J0015 = 50 and J0016 = 20,
                        ' then J0013 is 330 and J0018 is 450.
                        Dim J07031更_J0013 As Decimal = F31_J0011 - F31_J0012 - F31_J0015 - F31_J0016
                        Dim J07031更_J0018 As Decimal = F31_J0011 - F31_J0015
                        Dim J07031更_J0019 As Decimal = F31_J0012 + F31_J0017
                        ' Each stored JISY08F32 column maps to a J00xx column. J0021, J0022,
                        ' J0023, J0025, J0026, J0027, J0028 and J0029 receive J1501, J1502, J1503,
                        ' J1504, J1505, J1506, J1508 and J1509. The 2501, 3501 and 4501 groups map
                        ' the same way.
                        Dim J07031更_J0021 As Decimal = Refer2("JISY08F32", "J1501", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim J07031更_J0022 As Decimal = F31_J1502
                        Dim J07031更_J0023 As Decimal = Refer2("JISY08F32", "J1503", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim J07031更_J0025 As Decimal = Refer2("JISY08F32", "J1504", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim J07031更_J0026 As Decimal = Refer2("JISY08F32", "J1505", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim J07031更_J0027 As Decimal = F31_J1506
                        Dim J07031更_J0028 As Decimal = F31_J1508
                        Dim J07031更_J0029 As Decimal = F31_J1509
                        Dim J07031更_J0033 As Decimal = F31_J0031 - F31_J0032 - F31_J0035 - F31_J0036
                        Dim J07031更_J0038 As Decimal = F31_J0031 - F31_J0035
                        ' J0039 reuses the rounded 7/10 figure computed for 施設, not a plain sum
                        ' like J0019.
                        Dim J07031更_J0039 As Decimal = Kei施設_当月基本計1
                        Dim J07031更_J0041 As Decimal = Refer2("JISY08F32", "J2501", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim J07031更_J0042 As Decimal = F31_J2502
                        Dim J07031更_J0043 As Decimal = Refer2("JISY08F32", "J2503", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim J07031更_J0045 As Decimal = Refer2("JISY08F32", "J2504", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim J07031更_J0046 As Decimal = Refer2("JISY08F32", "J2505", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim J07031更_J0047 As Decimal = F31_J2506
                        Dim J07031更_J0048 As Decimal = F31_J2508
                        Dim J07031更_J0049 As Decimal = F31_J2509
                        Dim J07031更_J0053 As Decimal = F31_J0051 - F31_J0052 - F31_J0055 - F31_J0056
                        Dim J07031更_J0058 As Decimal = F31_J0051 - F31_J0055
                        Dim J07031更_J0059 As Decimal = Kei特施_当月基本計1
                        Dim J07031更_J0061 As Decimal = Kei計_当月給付費総額
                        Dim J07031更_J0062 As Decimal = Kei計_当月基本計1
                        ' J0063 is filled only for HCD 1–299 and is 0 otherwise. For example,
                        ' J1502 100, J1506 20, J1509 30, J2502 50, J2506 10 and J2509 5 give 90 +
                        ' 55 = 145.
                        Dim J07031更_J0063 As Decimal = If(F08F_HCD >= 1 And F08F_HCD <= 299, F31_J1502 + F31_J1506 - F31_J1509 + (F31_J2502 + F31_J2506 - F31_J2509), 0)
                        Dim J07031更_J0073 As Decimal = F31_J0071 - F31_J0072 - F31_J0075 - F31_J0076
                        Dim J07031更_J0078 As Decimal = F31_J0071 - F31_J0075
                        ' J0079, J0099 and J0119 copy the second column of their group unchanged,
                        ' matching the 減額等 values used in the totals.
                        Dim J07031更_J0079 As Decimal = F31_J0072
                        Dim J07031更_J0081 As Decimal = Refer2("JISY08F32", "J3501", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim J07031更_J0082 As Decimal = F31_J3502
                        Dim J07031更_J0083 As Decimal = Refer2("JISY08F32", "J3503", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim J07031更_J0085 As Decimal = Refer2("JISY08F32", "J3504", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim J07031更_J0086 As Decimal = Refer2("JISY08F32", "J3505", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim J07031更_J0088 As Decimal = F31_J3508
                        Dim J07031更_J0089 As Decimal = F31_J3509
                        Dim J07031更_J0093 As Decimal = F31_J0091 - F31_J0092 - F31_J0095 - F31_J0096
                        Dim J07031更_J0098 As Decimal = F31_J0091 - F31_J0095
                        Dim J07031更_J0099 As Decimal = F31_J0092
                        Dim J07031更_J0101 As Decimal = Refer2("JISY08F32", "J4501", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim J07031更_J0102 As Decimal = F31_J4502
                        Dim J07031更_J0103 As Decimal = Refer2("JISY08F32", "J4503", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim J07031更_J0105 As Decimal = Refer2("JISY08F32", "J4504", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim J07031更_J0106 As Decimal = Refer2("JISY08F32", "J4505", "NENDO = '" & read1("tb1_NENDO") & "'" & " And " & "TCD" & " = " & read1("tb1_TCD") & " And " & "HCD" & " = " & read1("tb1_HCD"), "")
                        Dim J07031更_J0108 As Decimal = F31_J4508
                        Dim J07031更_J0109 As Decimal = F31_J4509
                        Dim J07031更_J0113 As Decimal = F31_J0111 - F31_J0112 - F31_J0115 - F31_J0116
                        Dim J07031更_J0118 As Decimal = F31_J0111 - F31_J0115
                        Dim J07031更_J0119 As Decimal = F31_J0112
                        Dim J07031更_J0121 As Decimal = Kei計_当月調整後給付費総額
                        Dim J07031更_J0122 As Decimal = Kei計_減額等
                        ' J0123 follows the J0063 band rule, but only the 02 and 09 columns of the
                        ' 3500 and 4500 groups enter it.
                        Dim J07031更_J0123 As Decimal = If(F08F_HCD >= 1 And F08F_HCD <= 299, F31_J3502 - F31_J3509 + (F31_J4502 - F31_J4509), 0)
                        Dim J07031更_J0133 As Decimal = F31_J0131 - F31_J0132 - F31_J0135 - F31_J0136
                        Dim J07031更_J0138 As Decimal = F31_J0131 - F31_J0135
                        ' J0139 receives the sum of the separately rounded shares computed above.
                        Dim J07031更_J0139 As Decimal = Kei一般_市町村負担額
                        Dim J07031更_J0143 As Decimal = F31_J0141 - F31_J0142 - F31_J0145 - F31_J0146
                        Dim J07031更_J0148 As Decimal = F31_J0141 - F31_J0145
                        Dim J07031更_J0149 As Decimal = F31_J0142 + F31_J0147
                        Dim J07031更_J0151 As Decimal = Kei一般_市町村負担_基本額1
                        Dim J07031更_J0152 As Decimal = Kei一般_市町村負担額1
                        Dim J07031更_J0163 As Decimal = F31_J0161 - F31_J0162 - F31_J0165 - F31_J0166
                        Dim J07031更_J0168 As Decimal = F31_J0161 - F31_J0165
                        ' J0169 receives the single-rounding 施設 burden, so it may differ by one
                        ' from the 一般-style calculation on the same base.
                        Dim J07031更_J0169 As Decimal = Kei施設_市町村負担額
                        Dim J07031更_J0173 As Decimal = F31_J0171 - F31_J0172 - F31_J0175 - F31_J0176
                        Dim J07031更_J0178 As Decimal = F31_J0171 - F31_J0175
                        Dim J07031更_J0179 As Decimal = F31_J0172 + F31_J0177
                        Dim J07031更_J0181 As Decimal = Kei施設_市町村負担_基本額1
                        Dim J07031更_J0182 As Decimal = Kei施設_市町村負担額1
                        Dim J07031更_J0191 As Decimal = Kei計_市町村負担_基本額
                        Dim J07031更_J0192 As Decimal = Kei計_市町村負担額

                        ' Only derived columns are overwritten. The source columns the loop reads,
                        ' such as J0011 or J0031, are left untouched, so running the method again
                        ' recomputes the same results from the same inputs unless JISY08F32 or 基礎率
                        ' change.
                        sSql = "UPDATE JISY0813 SET "
                        ' J0001 stores the 基礎率 rate picked by HCD band, or 0 outside the bands, on
                        ' every run.
                        sSql = sSql & " J0001 = " & " " & J07031更_J0001
                        sSql = sSql & ",J0013 = " & " " & J07031更_J0013
                        sSql = sSql & ",J0018 = " & " " & J07031更_J0018
                        sSql = sSql & ",J0019 = " & " " & J07031更_J0019
                        sSql = sSql & ",J0021 = " & " " & J07031更_J0021
                        sSql = sSql & ",J0022 = " & " " & J07031更_J0022
                        sSql = sSql & ",J0023 = " & " " & J07031更_J0023
                        sSql = sSql & ",J0025 = " & " " & J07031更_J0025
                        sSql = sSql & ",J0026 = " & " " & J07031更_J0026
                        sSql = sSql & ",J0027 = " & " " & J07031更_J0027
                        sSql = sSql & ",J0028 = " & " " & J07031更_J0028
                        sSql = sSql & ",J0029 = " & " " & J07031更_J0029
                        sSql = sSql & ",J0033 = " & " " & J07031更_J0033
                        sSql = sSql & ",J0038 = " & " " & J07031更_J0038
                        sSql = sSql & ",J0039 = " & " " & J07031更_J0039
                        sSql = sSql & ",J0041 = " & " " & J07031更_J0041
                        sSql = sSql & ",J0042 = " & " " & J07031更_J0042
                        sSql = sSql & ",J0043 = " & " " & J07031更_J0043
                        sSql = sSql & ",J0045 = " & " " & J07031更_J0045
                        sSql = sSql & ",J0046 = " & " " & J07031更_J0046
                        sSql = sSql & ",J0047 = " & " " & J07031更_J0047
                        sSql = sSql & ",J0048 = " & " " & J07031更_J0048
                        sSql = sSql & ",J0049 = " & " " & J07031更_J0049
                        sSql = sSql & ",J0053 = " & " " & J07031更_J0053
                        sSql = sSql & ",J0058 = " & " " & J07031更_J0058
                        sSql = sSql & ",J0059 = " & " " & J07031更_J0059
                        sSql = sSql & ",J0061 = " & " " & J07031更_J0061
                        sSql = sSql & ",J0062 = " & " " & J07031更_J0062
                        sSql = sSql & ",J0063 = " & " " & J07031更_J0063
                        sSql = sSql & ",J0073 = " & " " & J07031更_J0073
                        sSql = sSql & ",J0078 = " & " " & J07031更_J0078
                        sSql = sSql & ",J0079 = " & " " & J07031更_J0079
                        sSql = sSql & ",J0081 = " & " " & J07031更_J0081
                        sSql = sSql & ",J0082 = " & " " & J07031更_J0082
                        sSql = sSql & ",J0083 = " & " " & J07031更_J0083
                        sSql = sSql & ",J0085 = " & " " & J07031更_J0085
                        sSql = sSql & ",J0086 = " & " " & J07031更_J0086
                        sSql = sSql & ",J0088 = " & " " & J07031更_J0088
                        sSql = sSql & ",J0089 = " & " " & J07031更_J0089
                        sSql = sSql & ",J0093 = " & " " & J07031更_J0093
                        sSql = sSql & ",J0098 = " & " " & J07031更_J0098
                        sSql = sSql & ",J0099 = " & " " & J07031更_J0099
                        sSql = sSql & ",J0101 = " & " " & J07031更_J0101
                        sSql = sSql & ",J0102 = " & " " & J07031更_J0102
                        sSql = sSql & ",J0103 = " & " " & J07031更_J0103
                        sSql = sSql & ",J0105 = " & " " & J07031更_J0105
                        sSql = sSql & ",J0106 = " & " " & J07031更_J0106
                        sSql = sSql & ",J0108 = " & " " & J07031更_J0108
                        sSql = sSql & ",J0109 = " & " " & J07031更_J0109
                        sSql = sSql & ",J0113 = " & " " & J07031更_J0113
                        sSql = sSql & ",J0118 = " & " " & J07031更_J0118
                        sSql = sSql & ",J0119 = " & " " & J07031更_J0119
                        sSql = sSql & ",J0121 = " & " " & J07031更_J0121
                        sSql = sSql & ",J0122 = " & " " & J07031更_J0122
                        sSql = sSql & ",J0123 = " & " " & J07031更_J0123
                        sSql = sSql & ",J0133 = " & " " & J07031更_J0133
                        sSql = sSql & ",J0138 = " & " " & J07031更_J0138
                        sSql = sSql & ",J0139 = " & " " & J07031更_J0139
                        sSql = sSql & ",J0143 = " & " " & J07031更_J0143
                        sSql = sSql & ",J0148 = " & " " & J07031更_J0148
                        sSql = sSql & ",J0149 = " & " " & J07031更_J0149
                        sSql = sSql & ",J0151 = " & " " & J07031更_J0151
                        sSql = sSql & ",J0152 = " & " " & J07031更_J0152
                        sSql = sSql & ",J0163 = " & " " & J07031更_J0163
                        sSql = sSql & ",J0168 = " & " " & J07031更_J0168
                        sSql = sSql & ",J0169 = " & " " & J07031更_J0169
                        sSql = sSql & ",J0173 = " & " " & J07031更_J0173
                        sSql = sSql & ",J0178 = " & " " & J07031更_J0178
                        sSql = sSql & ",J0179 = " & " " & J07031更_J0179
                        sSql = sSql & ",J0181 = " & " " & J07031更_J0181
                        sSql = sSql & ",J0182 = " & " " & J07031更_J0182
                        sSql = sSql & ",J0191 = " & " " & J07031更_J0191
                        sSql = sSql & ",J0192 = " & " " & J07031更_J0192
                        ' J0193 is the burden divided by the base, rounded to eight places with
                        ' ROUND_OFF and written with eight decimals. For example, 825 / 1,000 is
                        ' written as 0.82500000. A zero base writes 0 instead, because Decimal
                        ' division by zero would throw.
                        sSql = sSql & ",J0193 = " & " " & If(Kei計_市町村負担_基本額 = 0, 0, String.Format("{0:###########0.00000000}", _common.Round(Kei計_市町村負担額 / Kei計_市町村負担_基本額, 8, enmRoundType.ROUND_OFF)))
                        ' The key comes from the current reader row, so each UPDATE touches only
                        ' the row just read.
                        sSql = sSql & " where PKSEQ = " & read1("tb1_PKSEQ") & ";"
                        ' Each row's UPDATE is sent before the next row is read. Within this
                        ' method nothing rolls back rows already written if a later row throws.
                        _database.ExecuteSql(sSql)
                Loop
            End If
                ' Reached after the last row, or at once when no rows matched.
                J07031更 = True
            Exit Function
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("J07031更 " & ex.Message, ex)
        Finally
            ' Runs on every exit, including Exit Function and the rethrow, so the open reader is
            ' released either way.
            If read1 IsNot Nothing Then
                read1.Dispose()
            End If
        End Try
    End Function

End Class

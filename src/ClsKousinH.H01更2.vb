' Recalculates the derived columns of each HENY01 row selected for FiscalYear and PrefectureNumber
' and writes them back. H01更2 reads the qualifying rows with one query. For each row it looks up
' related figures with Refer2, giving a table, a column and a condition. The sources are HENY02,
' HENY051, HENY13, HENY111, HENY112, HENY08032, 保険者マスタ, 組合調整率 and the banded tables 別表06 and 別表07.
' From these it derives two groups of tiered amounts, their totals, a capped rate-scaled amount
' and several report-versus-row differences. It then runs one UPDATE per row, keyed by PKSEQ.
Option Explicit On
Imports System.Web.HttpContext
Imports System.Data.Odbc
Imports System.Data.SqlClient
Partial Public Class ClsKousinH
    ''' <summary>
    ''' Category chooses the row set: 0 for the current insurer only, 1 for every insurer flagged in
    ''' 保険者マスタ. The result is True when the loop completes, and any failure is rethrown.
    ''' </summary>
    Public Function H01更2(Category As Integer) As Boolean
        Dim Rs5 As OdbcDataReader = Nothing
        Dim rtn As Boolean = False
        Dim SQL As String

        ' Every column gets a tb1_ alias, and the loop below reads values only by those aliases.
        SQL = "select "
        SQL += " tb1.PKSEQ as tb1_PKSEQ"
        SQL += ",tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.CHKKEY as tb1_CHKKEY"
        SQL += ",tb1.H0012 as tb1_H0012"
        SQL += ",tb1.H0021 as tb1_H0021"
        SQL += ",tb1.H0022 as tb1_H0022"
        SQL += ",tb1.H0031 as tb1_H0031"
        SQL += ",tb1.H0038 as tb1_H0038"
        SQL += ",tb1.H0039 as tb1_H0039"
        SQL += ",tb1.H0040 as tb1_H0040"
        SQL += ",tb1.H0041 as tb1_H0041"
        SQL += ",tb1.H0042 as tb1_H0042"
        SQL += ",tb1.H0043 as tb1_H0043"
        SQL += ",tb1.H0044 as tb1_H0044"
        SQL += ",tb1.H0051 as tb1_H0051"
        SQL += ",tb1.H0052 as tb1_H0052"
        SQL += ",tb1.H0053 as tb1_H0053"
        SQL += ",tb1.H0160 as tb1_H0160"
        SQL += ",tb1.H0901 as tb1_H0901"
        SQL += ",tb1.H0061 as tb1_H0061"
        SQL += ",tb1.H0062 as tb1_H0062"
        SQL += ",tb1.H0063 as tb1_H0063"
        SQL += ",tb1.H0064 as tb1_H0064"
        SQL += ",tb1.H0065 as tb1_H0065"
        SQL += ",tb1.H0071 as tb1_H0071"
        SQL += ",tb1.H0073 as tb1_H0073"
        SQL += ",tb1.H0074 as tb1_H0074"
        SQL += ",tb1.H0075 as tb1_H0075"
        SQL += ",tb1.H0081 as tb1_H0081"
        SQL += ",tb1.H0082 as tb1_H0082"
        SQL += ",tb1.H0083 as tb1_H0083"
        SQL += ",tb1.H0084 as tb1_H0084"
        SQL += ",tb1.H0085 as tb1_H0085"
        SQL += ",tb1.H0091 as tb1_H0091"
        SQL += ",tb1.H0092 as tb1_H0092"
        SQL += ",tb1.H0093 as tb1_H0093"
        SQL += ",tb1.H0094 as tb1_H0094"
        SQL += ",tb1.H0095 as tb1_H0095"
        SQL += ",tb1.H0101_A as tb1_H0101_A"
        SQL += ",tb1.H0111 as tb1_H0111"
        SQL += ",tb1.H0121 as tb1_H0121"
        SQL += ",tb1.H0122 as tb1_H0122"
        SQL += ",tb1.H0123 as tb1_H0123"
        SQL += ",tb1.H0124 as tb1_H0124"
        SQL += ",tb1.H0125 as tb1_H0125"
        SQL += ",tb1.H0131 as tb1_H0131"
        SQL += ",tb1.H0132 as tb1_H0132"
        SQL += ",tb1.H0133 as tb1_H0133"
        SQL += ",tb1.H0134 as tb1_H0134"
        SQL += ",tb1.H0135 as tb1_H0135"
        SQL += ",tb1.H0136 as tb1_H0136"
        SQL += ",tb1.H0137 as tb1_H0137"
        SQL += ",tb1.H0138 as tb1_H0138"
        SQL += ",tb1.H0139 as tb1_H0139"
        SQL += ",tb1.H0141 as tb1_H0141"
        SQL += ",tb1.H0142 as tb1_H0142"
        SQL += ",tb1.H0143 as tb1_H0143"
        SQL += ",tb1.H0144 as tb1_H0144"
        SQL += ",tb1.H0145 as tb1_H0145"
        SQL += ",tb1.H0309 as tb1_H0309"
        SQL += " from HENY01 as tb1"
        ' Category is written into the SQL as a literal, so Category 0 gives "0 = 0" and keeps
        ' only rows with HCD = InsurerNumber. Category 1 keeps rows whose 保険者マスタ.SEL is 1 for
        ' their TCD and HCD. Any other Category value matches no rows. Both cases also need HCD
        ' between 300 and 887 inclusive.
        SQL += "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " (" & "(tb1.HCD =  " & InsurerNumber.ToString & " " & " and " & "  " & Category.ToString & " = 0)" & " or " & "( " & "(select SEL from 保険者マスタ where  TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)" & "  = 1 " & " and " & "  " & Category.ToString & "= 1" & ")" & ")" & " " & " and " & " tb1.HCD between 300 and 887 "

        Dim updxx62 As String
        Try

            Rs5 = _database.ExecuteSql2(SQL)
            ' With no rows the loop is skipped and the method still returns True.
            If Rs5.HasRows Then
                While Rs5.Read

                    ' These converted copies are used only in the 組合調整率 lookup for s082.
                    Dim w_nendo = CDate(Rs5("tb1_NENDO"))
                    Dim w_tcd = CDec(Rs5("tb1_TCD"))
                    Dim w_hcd = CDec(Rs5("tb1_HCD"))
                    ' When w_pk (保険者マスタ.ZKM) is 1, every tier code below is forced to 0. The
                    ' amounts H0040, H0043, H0133 and H0137 then keep their stored values instead
                    ' of being recomputed.
                    Dim w_pk = Refer2("保険者マスタ", "ZKM", "TCD = " & Rs5("tb1_TCD") & " And " & "HCD" & " = " & Rs5("tb1_HCD"), "")
                    ' w_ay1 (HENY02.H0141) selects the 別表06 band whose SH..EH range contains it,
                    ' and it is stored back into H0022.
                    Dim w_ay1 = Refer2("HENY02", "H0141", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs5("tb1_TCD") & " And " & "HCD" & " = " & Rs5("tb1_HCD"), "")
                    ' The 加算金額, 増加被保険者 and SH lookups share one condition (DIV 1, 区分 00, band
                    ' containing w_ay1), so all three come from the same band row.
                    Dim w_kfeat = Refer2("別表06", "加算金額", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "00" & " And " & w_ay1 & " >= " & "SH" & " And " & w_ay1 & " <= " & "EH", "")
                    Dim w_ghn = Refer2("別表06", "増加被保険者", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "00" & " And " & w_ay1 & " >= " & "SH" & " And " & w_ay1 & " <= " & "EH", "")
                    Dim w_sh = Refer2("別表06", "SH", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "00" & " And " & w_ay1 & " >= " & "SH" & " And " & w_ay1 & " <= " & "EH", "")
                    ' Step add-on: floor((w_ay1 - SH) / 増加被保険者) * 加算金額, or 0 when 増加被保険者 is 0,
                    ' which also prevents dividing by zero. Example: SH 100, 増加被保険者 50, 加算金額 1000,
                    ' w_ay1 260 gives floor(160/50) = 3, so 3000.
                    Dim w_hoj01 = If(w_ghn <> 0, _commonHelper.Round((w_ay1 - w_sh) / w_ghn, 0, enmRoundType.ROUND_DOWN) * w_kfeat, 0)
                    ' The 金額 base plus add-on is used only when the stored H0022 differs from
                    ' w_ay1; otherwise H0031 is kept. H0022 is overwritten with w_ay1 below, so a
                    ' rerun with HENY02 unchanged keeps H0031. With 金額 20000 and the add-on above,
                    ' updH22 is 23000.
                    Dim updH22 As Decimal = If(Rs5("tb1_H0022") <> w_ay1, Refer2("別表06", "金額", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "00" & " And " & w_ay1 & " >= " & "SH" & " And " & w_ay1 & " <= " & "EH", "") + w_hoj01, Rs5("tb1_H0031"))
                    Dim nkai As Decimal = Rs5("tb1_H0038")
                    ' H0039 is reduced to "1" through "7". It becomes "0" when it is null, when
                    ' w_pk is 1, or when it holds any other value, and the result is written back
                    ' as H0039.
                    Dim w_tki As String = If(IsDBNull(Rs5("tb1_H0039")) = True, "0", If(w_pk = 1 = True,
                          "0", If(Rs5("tb1_H0039") <> "1" And Rs5("tb1_H0039") <> "2" And Rs5("tb1_H0039") <> "3" And Rs5("tb1_H0039") <> "4" And Rs5("tb1_H0039") <> "5" And Rs5("tb1_H0039") <> "6" And Rs5("tb1_H0039") <> "7", "0", Rs5("tb1_H0039"))))
                    ' Numeric form of the tier code: 1 through 7, or 99 for "0". It is used as the
                    ' quoted 区分 in the 別表06 lookups.
                    Dim w_kjk As Decimal = If(w_tki = "1", 1, If(w_tki = "2", 2, If(w_tki = "3", 3, If(w_tki = "4", 4, If(w_tki = "5", 5, If(w_tki = "6", 6, If(w_tki = "7", 7, 99)))))))
                    ' These three lookups are skipped, leaving 0, unless w_tki is "1" through "7".
                    Dim w_hoj02 = If(w_tki <> "1" And w_tki <> "2" And w_tki <> "3" And w_tki <> "4" And w_tki <> "5" And w_tki <> "6" And w_tki <> "7", 0, Refer2("別表06", "加算金額", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "'" & w_kjk & "'" & " And " & w_ay1 & " >= " & "SH" & " And " & w_ay1 & " <= " & "EH", ""))
                    Dim w_ghn2 = If(w_tki <> "1" And w_tki <> "2" And w_tki <> "3" And w_tki <> "4" And w_tki <> "5" And w_tki <> "6" And w_tki <> "7", 0, Refer2("別表06", "増加被保険者", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "'" & w_kjk & "'" & " And " & w_ay1 & " >= " & "SH" & " And " & w_ay1 & " <= " & "EH", ""))
                    Dim w_sh2 = If(w_tki <> "1" And w_tki <> "2" And w_tki <> "3" And w_tki <> "4" And w_tki <> "5" And w_tki <> "6" And w_tki <> "7", 0, Refer2("別表06", "SH", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "'" & w_kjk & "'" & " And " & w_ay1 & " >= " & "SH" & " And " & w_ay1 & " <= " & "EH", ""))
                    Dim w_hoj02_1 = If(w_ghn2 <> 0, _commonHelper.Round((w_ay1 - w_sh2) / w_ghn2, 0, enmRoundType.ROUND_DOWN) * w_hoj02, 0)
                    Dim nkin As Decimal = Rs5("tb1_H0040")
                    ' H0040 is kept when w_pk is 1. It is rebuilt from 金額 plus w_hoj02_1 when
                    ' w_ay1 changed or the stored amount is 0, and kept otherwise. With w_tki "0",
                    ' the 金額 lookup still runs with 区分 '99', and the add-on is 0 because w_ghn2 is
                    ' 0.
                    Dim updH40 As Decimal = If(w_pk = 1 = True, nkin, If(Rs5("tb1_H0022") <> w_ay1 Or nkin = 0, Refer2("別表06", "金額", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "'" & w_kjk & "'" & " And " & w_ay1 & " >= " & "SH" & " And " & w_ay1 & " <= " & "EH", "") + w_hoj02_1, Rs5("tb1_H0040")))
                    Dim hknnd As Decimal
                    ' H0042 is reduced to 1 through 4. Null, w_pk = 1, or any other value becomes
                    ' 0, which is written back as H0042.
                    If IsDBNull(Rs5("tb1_H0042")) Then
                        hknnd = 0
                    Else
                        hknnd = If(w_pk = 1 = True,
                             0, If(Rs5("tb1_H0042") <> 1 And Rs5("tb1_H0042") <> 2 And Rs5("tb1_H0042") <> 3 And Rs5("tb1_H0042") <> 4, 0, Rs5("tb1_H0042")))
                    End If
                    ' The tier code is shifted into 区分 11 through 14, with 99 when it is 0.
                    ' Example: H0042 = 3 looks up 区分 '13'.
                    Dim w_hkn As Decimal = If(CDbl(hknnd) >= "1" And CDbl(hknnd) <= "4", hknnd + 10, 99)
                    ' These lookups are skipped, leaving 0, when hknnd is 0.
                    Dim w_hoj03 = If(hknnd = 0, 0, Refer2("別表06", "加算金額", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "'" & w_hkn & "'" & " And " & w_ay1 & " >= " & "SH" & " And " & w_ay1 & " <= " & "EH", ""))
                    Dim w_ghn3 = If(hknnd = 0, 0, Refer2("別表06", "増加被保険者", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "'" & w_hkn & "'" & " And " & w_ay1 & " >= " & "SH" & " And " & w_ay1 & " <= " & "EH", ""))
                    Dim w_sh3 = If(hknnd = 0, 0, Refer2("別表06", "SH", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "'" & w_hkn & "'" & " And " & w_ay1 & " >= " & "SH" & " And " & w_ay1 & " <= " & "EH", ""))
                    Dim w_hoj03_1 = If(w_ghn3 <> 0, _commonHelper.Round((w_ay1 - w_sh3) / w_ghn3, 0, enmRoundType.ROUND_DOWN) * w_hoj03, 0)
                    Dim nKAigai As Decimal = Rs5("tb1_H0043")
                    ' Follows the same keep-or-rebuild rule as updH40, with 区分 w_hkn.
                    Dim updH43 As Decimal = If(w_pk = 1 = True, nKAigai, If(Rs5("tb1_H0022") <> w_ay1 Or nKAigai = 0, Refer2("別表06", "金額", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "'" & w_hkn & "'" & " And " & w_ay1 & " >= " & "SH" & " And " & w_ay1 & " <= " & "EH", "") + w_hoj03_1, Rs5("tb1_H0043")))
                    ' The HENY051 values H0053 and H0143 are stored as H0051 and H0052. Their sum,
                    ' updH53, caps the base of LASTH74.
                    Dim updsp = Refer2("HENY051", "H0053", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs5("tb1_TCD") & " And " & "HCD" & " = " & Rs5("tb1_HCD"), "")
                    Dim updtr = Refer2("HENY051", "H0143", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs5("tb1_TCD") & " And " & "HCD" & " = " & Rs5("tb1_HCD"), "")
                    ' When H0901 is 1 the stored rate H0160 is reused. Otherwise 支給調整率 comes from
                    ' 組合調整率 with HJKBN 1. The chosen rate is written back to H0160.
                    Dim s082 As Decimal =
                    If(Rs5("tb1_H0901") = 1,
                    Rs5("tb1_H0160"),
                        Refer2("組合調整率", "支給調整率", "NENDO = '" & w_nendo & "'" & " And " & "HJKBN = 1" & " And " & "TCD = " & w_tcd & " And " & "HCD = " & w_hcd, ""))
                    Dim sg1262 As Decimal = Rs5("tb1_H0062")
                    ' report62 (HENY13.H0062) is compared with C07 (row H0092) to give w84 and
                    ' w85.
                    Dim report62 = Refer2("HENY13", "H0062", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs5("tb1_TCD") & " And " & "HCD" & " = " & Rs5("tb1_HCD"), "")
                    Dim C07 As Decimal = Rs5("tb1_H0092")
                    ' C08 truncates H0093 toward the lower whole number (1234.9 becomes 1234). It
                    ' feeds H0083 and the H0309 flag.
                    Dim C08 = _commonHelper.Round(CDec(Rs5("tb1_H0093")), 0, enmRoundType.ROUND_DOWN)
                    ' s142 (HENY02.H0142) plays the role for 別表07 that w_ay1 plays for 別表06, and
                    ' it is stored as H0111.
                    Dim s142 = Refer2("HENY02", "H0142", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs5("tb1_TCD") & " And " & "HCD" & " = " & Rs5("tb1_HCD"), "")
                    Dim sReport142 = Refer2("HENY13", "H0142", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs5("tb1_TCD") & " And " & "HCD" & " = " & Rs5("tb1_HCD"), "")
                    Dim w_ay2 As Decimal = Rs5("tb1_H0122")
                    Dim w_a2 = _commonHelper.Round(CDec(Rs5("tb1_H0123")), 0, enmRoundType.ROUND_DOWN)
                    ' The 別表07 block repeats the 別表06 calculations, with s142 choosing the band.
                    Dim w_kf2_2 = Refer2("別表07", "加算金額", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "00" & " And " & s142 & " >= " & "SH" & " And " & s142 & " <= " & "EH", "")
                    Dim w_ghn4 = Refer2("別表07", "増加被保険者", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "00" & " And " & s142 & " >= " & "SH" & " And " & s142 & " <= " & "EH", "")
                    Dim w_sh4 = Refer2("別表07", "SH", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "00" & " And " & s142 & " >= " & "SH" & " And " & s142 & " <= " & "EH", "")
                    Dim w_hojo07 = If(w_ghn4 <> 0, _commonHelper.Round((s142 - w_sh4) / w_ghn4, 0, enmRoundType.ROUND_DOWN) * w_kf2_2, 0)
                    ' updH131 is rebuilt only when the stored H0111 differs from s142; otherwise
                    ' H0131 is kept.
                    Dim updH131 As Decimal = If(Rs5("tb1_H0111") <> s142, Refer2("別表07", "金額", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "00" & " And " & s142 & " >= " & "SH" & " And " & s142 & " <= " & "EH", "") + w_hojo07, Rs5("tb1_H0131"))
                    ' H0132 is normalised to "0" through "7" the same way as H0039.
                    Dim w_tki_2 As String = If(IsDBNull(Rs5("tb1_H0132")) = True, "0", If(w_pk = 1 = True,
                          "0", If(Rs5("tb1_H0132") <> "1" And Rs5("tb1_H0132") <> "2" And Rs5("tb1_H0132") <> "3" And Rs5("tb1_H0132") <> "4" And Rs5("tb1_H0132") <> "5" And Rs5("tb1_H0132") <> "6" And Rs5("tb1_H0132") <> "7", "0", Rs5("tb1_H0132"))))
                    Dim w_kjk2 As Decimal = If(w_tki_2 = "1", 1, If(w_tki_2 = "2", 2, If(w_tki_2 = "3", 3, If(w_tki_2 = "4", 4, If(w_tki_2 = "5", 5, If(w_tki_2 = "6", 6, If(w_tki_2 = "7", 7, 99)))))))
                    Dim w_hojo07_2_1 = If(w_tki_2 <> "1" And w_tki_2 <> "2" And w_tki_2 <> "3" And w_tki_2 <> "4" And w_tki_2 <> "5" And w_tki_2 <> "6" And w_tki_2 <> "7", 0, Refer2("別表07", "加算金額", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "'" & w_kjk2 & "'" & " And " & s142 & " >= " & "SH" & " And " & s142 & " <= " & "EH", ""))
                    Dim w_ghn5 = If(w_tki_2 <> "1" And w_tki_2 <> "2" And w_tki_2 <> "3" And w_tki_2 <> "4" And w_tki_2 <> "5" And w_tki_2 <> "6" And w_tki_2 <> "7", 0, Refer2("別表07", "増加被保険者", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "'" & w_kjk2 & "'" & " And " & s142 & " >= " & "SH" & " And " & s142 & " <= " & "EH", ""))
                    Dim w_sh5 = If(w_tki_2 <> "1" And w_tki_2 <> "2" And w_tki_2 <> "3" And w_tki_2 <> "4" And w_tki_2 <> "5" And w_tki_2 <> "6" And w_tki_2 <> "7", 0, Refer2("別表07", "SH", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "'" & w_kjk2 & "'" & " And " & s142 & " >= " & "SH" & " And " & s142 & " <= " & "EH", ""))
                    Dim w_hojo07_2 = If(w_ghn5 <> 0, _commonHelper.Round((s142 - w_sh5) / w_ghn5, 0, enmRoundType.ROUND_DOWN) * w_hojo07_2_1, 0)
                    Dim nkai3 As Decimal = Rs5("tb1_H0133")
                    ' Follows the same keep-or-rebuild rule as updH40, against H0111 and H0133.
                    Dim updH133 As Decimal = If(w_pk = 1 = True, nkai3, If(Rs5("tb1_H0111") <> s142 Or nkai3 = 0, Refer2("別表07", "金額", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "'" & w_kjk2 & "'" & " And " & s142 & " >= " & "SH" & " And " & s142 & " <= " & "EH", "") + w_hojo07_2, Rs5("tb1_H0133")))
                    ' H0134 goes into LASTH74 unchanged, as H0038 (nkai) does for GAKU32.
                    Dim nkai4 As Decimal = Rs5("tb1_H0134")
                    Dim hknnd62 As Decimal
                    ' H0136 is normalised to 0 through 4 the same way as H0042.
                    If IsDBNull(Rs5("tb1_H0136")) Then
                        hknnd62 = 0
                    Else
                        hknnd62 = If(w_pk = 1 = True,
                                0, If(Rs5("tb1_H0136") <> 1 And Rs5("tb1_H0136") <> 2 And Rs5("tb1_H0136") <> 3 And Rs5("tb1_H0136") <> 4, 0, Rs5("tb1_H0136")))
                    End If
                    ' Maps to 区分 11 through 14, or 99 when the code is 0.
                    Dim w_hkn62 As Decimal = If(CDbl(hknnd62) >= "1" And CDbl(hknnd62) <= "4", hknnd62 + 10, 99)
                    Dim w_hojo07_3 = If(hknnd62 = 0, 0, Refer2("別表07", "加算金額", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "'" & w_hkn62 & "'" & " And " & s142 & " >= " & "SH" & " And " & s142 & " <= " & "EH", ""))
                    Dim w_ghn_d62 = If(hknnd62 = 0, 0, Refer2("別表07", "増加被保険者", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "'" & w_hkn62 & "'" & " And " & s142 & " >= " & "SH" & " And " & s142 & " <= " & "EH", ""))
                    Dim w_sh_d62 = If(hknnd62 = 0, 0, Refer2("別表07", "SH", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "'" & w_hkn62 & "'" & " And " & s142 & " >= " & "SH" & " And " & s142 & " <= " & "EH", ""))
                    Dim w_hoj07_d62 = If(w_ghn_d62 <> 0, _commonHelper.Round((s142 - w_sh_d62) / w_ghn_d62, 0, enmRoundType.ROUND_DOWN) * w_hojo07_3, 0)
                    Dim nkai5 As Decimal = Rs5("tb1_H0137")
                    ' Follows the same keep-or-rebuild rule, with 区分 w_hkn62 and the stored H0137.
                    Dim updH137 As Decimal = If(w_pk = 1 = True, nkai5, If(Rs5("tb1_H0111") <> s142 Or nkai5 = 0, Refer2("別表07", "金額", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "DIV" & " = " & "1" & " And " & "区分" & " = " & "'" & w_hkn62 & "'" & " And " & s142 & " >= " & "SH" & " And " & s142 & " <= " & "EH", "") + w_hoj07_d62, Rs5("tb1_H0137")))
                    ' sgak_h172 (HENY13.H0172) is compared with row H0142 to give W124 and w125.
                    Dim sgak_h172 = Refer2("HENY13", "H0172", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs5("tb1_TCD") & " And " & "HCD" & " = " & Rs5("tb1_HCD"), "")
                    Dim w_h142 As Decimal = Rs5("tb1_H0142")
                    Dim w_h143 As Decimal = Rs5("tb1_H0143")
                    ' Example: updH22 23000, nkai 1000, updH40 5000 and updH43 0 give 29000, which
                    ' is stored as H0044.
                    Dim GAKU32 As Decimal = updH22 + nkai + updH40 + updH43
                    Dim updH53 As Decimal = updsp + updtr
                    ' Each pair splits one difference into excess and shortfall, so at most one
                    ' side is nonzero. Example: report62 500 and C07 420 give w84 80 and w85 0.
                    Dim w84 = If(report62 > C07, report62 - C07, 0)
                    Dim w85 = If(C07 > report62, C07 - report62, 0)
                    Dim w94 = If(sReport142 > w_ay2, sReport142 - w_ay2, 0)
                    Dim w95 = If(w_ay2 > sReport142, w_ay2 - sReport142, 0)
                    Dim LASTH73 As Decimal = updH131 + updH133 + nkai4 + updH137
                    Dim H73SUM As Decimal = GAKU32 + LASTH73
                    ' Takes floor(min(H73SUM, updH53) * s082 / 100). Example: H73SUM 500000,
                    ' updH53 400000 and s082 80 give 320000.
                    Dim LASTH74 = _commonHelper.Round(If(H73SUM > updH53, updH53 * s082 / 100, H73SUM * s082 / 100), 0, enmRoundType.ROUND_DOWN)
                    Dim W124 = If(sgak_h172 > w_h142, sgak_h172 - w_h142, 0)
                    Dim w125 = If(w_h142 > sgak_h172, w_h142 - sgak_h172, 0)

                    ' The statement is rebuilt for each row from that row's values.
                    updxx62 = "UPDATE HENY01 SET "

                    ' H0012 is reset to 0, and H0041 and H0135 are emptied on every run.
                    updxx62 += " H0012 =  " & 0

                    ' H0021 is copied straight from HENY02.H0131.
                    updxx62 += ",H0021 =  " & Refer2("HENY02", "H0131", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs5("tb1_TCD") & " And " & "HCD" & " = " & Rs5("tb1_HCD"), "")
                    ' Storing w_ay1 here, and s142 in H0111, sets the baseline that the next run
                    ' compares against.
                    updxx62 += ",H0022 =  " & w_ay1
                    updxx62 += ",H0031 =  " & updH22
                    updxx62 += ",H0039 =  " & "'" & w_tki & "'"
                    updxx62 += ",H0040 =  " & updH40
                    updxx62 += ",H0041 =  " & "''"
                    updxx62 += ",H0042 =  " & hknnd
                    updxx62 += ",H0043 =  " & updH43
                    updxx62 += ",H0044 =  " & GAKU32
                    updxx62 += ",H0051 =  " & updsp
                    updxx62 += ",H0052 =  " & updtr
                    updxx62 += ",H0053 =  " & updH53
                    updxx62 += ",H0160 =  " & s082
                    ' LASTH74 is already truncated, so this second rounding leaves it unchanged.
                    updxx62 += ",H0061 =  " & _commonHelper.Round(LASTH74, 0, enmRoundType.ROUND_DOWN)
                    ' H0064 and H0065 split LASTH74 against H0062. Example: 320000 against 300000
                    ' gives 20000 and 0.
                    updxx62 += ",H0064 =  " & If(LASTH74 > sg1262, LASTH74 - sg1262, 0)
                    updxx62 += ",H0065 =  " & If(sg1262 > LASTH74, sg1262 - LASTH74, 0)
                    ' In VB, + binds tighter than &, so the two H0535 lookups are combined before
                    ' being appended.
                    updxx62 += ",H0071 =  " & Refer2("HENY111", "H0535", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs5("tb1_TCD") & " And " & "HCD" & " = " & Rs5("tb1_HCD"), "") + Refer2("HENY112", "H0535", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs5("tb1_TCD") & " And " & "HCD" & " = " & Rs5("tb1_HCD"), "")
                    updxx62 += ",H0073 =  " & Refer2("HENY08032", "H5314", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs5("tb1_TCD") & " And " & "HCD" & " = " & Rs5("tb1_HCD"), "")
                    updxx62 += ",H0074 =  " & Refer2("HENY08032", "H5274", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs5("tb1_TCD") & " And " & "HCD" & " = " & Rs5("tb1_HCD"), "")
                    updxx62 += ",H0075 =  " & Refer2("HENY111", "H0073", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs5("tb1_TCD") & " And " & "HCD" & " = " & Rs5("tb1_HCD"), "")
                    ' H0081 through H0085 total the three report/row pairs: report values, row
                    ' values, truncated amounts, excesses and shortfalls.
                    updxx62 += ",H0081 =  " & report62 + sgak_h172 + sReport142
                    updxx62 += ",H0082 =  " & C07 + w_h142 + w_ay2
                    updxx62 += ",H0083 =  " & C08 + w_h143 + w_a2
                    updxx62 += ",H0084 =  " & w84 + W124 + w94
                    updxx62 += ",H0085 =  " & w85 + w125 + w95
                    updxx62 += ",H0091 =  " & report62
                    updxx62 += ",H0094 =  " & w84
                    updxx62 += ",H0095 =  " & w85
                    updxx62 += ",H0101_A =  " & Refer2("HENY02", "H0132", "NENDO = '" & Rs5("tb1_NENDO") & "'" & " And " & "TCD" & " = " & Rs5("tb1_TCD") & " And " & "HCD" & " = " & Rs5("tb1_HCD"), "")
                    updxx62 += ",H0111 =  " & s142
                    updxx62 += ",H0121 =  " & sReport142
                    updxx62 += ",H0124 =  " & w94
                    updxx62 += ",H0125 =  " & w95
                    updxx62 += ",H0131 =  " & updH131
                    updxx62 += ",H0132 =  " & "'" & w_tki_2 & "'"
                    updxx62 += ",H0133 =  " & updH133
                    updxx62 += ",H0135 =  " & "''"
                    updxx62 += ",H0136 =  " & hknnd62
                    updxx62 += ",H0137 =  " & updH137
                    updxx62 += ",H0138 =  " & LASTH73
                    updxx62 += ",H0139 =  " & H73SUM
                    updxx62 += ",H0141 =  " & sgak_h172
                    updxx62 += ",H0144 =  " & W124
                    updxx62 += ",H0145 =  " & w125
                    ' The flag is '1' only when report62 is below C08.
                    updxx62 += ",H0309 =  " & "'" & If(report62 < C08, "1", "0") & "'"

                    ' PKSEQ limits each UPDATE to the row just read.
                    updxx62 += " where PKSEQ = " & Rs5("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(updxx62)
                End While
            End If
            ' Because the Catch rethrows, the method either returns True or throws, and never
            ' returns False.
            rtn = True
        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as the inner exception.
            Throw New Exception("H01更2 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If Rs5 IsNot Nothing Then Rs5.Dispose()
        End Try
        Return rtn
    End Function
End Class

' Rewrites the summary columns of DIV 0 rows in JISY07031 for the instance's FiscalYear and
' PrefectureNumber. Depending on gikbn1, it works on a single insurer or on every insurer with SEL
' = 1 in 保険者マスタ. One query reads the matching rows, and the loop takes them one at a time. For
' each row, the loop fetches J1021/J1031/J2021/J2031 for the same key from JISY07011 and JISY07021
' through Refer2. It also sums the nine-column detail groups read from the row, then writes
' everything back with one UPDATE keyed on PKSEQ. J2211 and J2215 additionally add values from the
' same key's DIV 02 row in JISY07031.
Imports System.Data.Odbc
Imports System.Web.UI.WebControls
Imports System.Web

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 picks the row set. With 0, only the row whose HCD equals InsurerNumber is processed.
    ''' With 1, every row whose TCD/HCD pair has SEL = 1 in 保険者マスタ is processed. Any other value
    ''' satisfies neither branch, so no row matches, nothing is updated and True is still returned.
    ''' In every case only HCD from 300 to 887 and DIV 0 qualify.
    ''' </summary>
    Public Function J06031更51(ByVal gikbn1 As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether a reader was ever obtained, even
        ' when ExecuteSql2 itself throws.
        Dim RdrA As OdbcDataReader = Nothing
        ' Only set to True after the loop; the exception path rethrows instead of returning, so
        ' every normal return is True.
        Dim RtnCod As Boolean = False
        Dim SqlStr As String
        Dim s As String

        ' Each column is aliased with a tb1_ prefix, and the loop reads values back only by those
        ' aliases, so renaming a column here means renaming the matching RdrA(...) lookup as well.
        SqlStr = "select "
        SqlStr += " tb1.PKSEQ as tb1_PKSEQ"
        SqlStr += ",tb1.NENDO as tb1_NENDO"
        SqlStr += ",tb1.TUKI as tb1_TUKI"
        SqlStr += ",tb1.TCD as tb1_TCD"
        SqlStr += ",tb1.HCD as tb1_HCD"
        SqlStr += ",tb1.DIV as tb1_DIV"
        SqlStr += ",tb1.CHKKEY as tb1_CHKKEY"
        SqlStr += ",tb1.J0011 as tb1_J0011"
        SqlStr += ",tb1.J0012 as tb1_J0012"
        SqlStr += ",tb1.J0015 as tb1_J0015"
        SqlStr += ",tb1.J0019 as tb1_J0019"
        SqlStr += ",tb1.J0020 as tb1_J0020"
        SqlStr += ",tb1.J0021 as tb1_J0021"
        SqlStr += ",tb1.J0024 as tb1_J0024"
        ' The stored J1021 and J1031 of this row are not carried into the UPDATE; they are
        ' replaced by sums fetched from JISY07011 and JISY07021 for the same key.
        SqlStr += ",tb1.J1021 as tb1_J1021"
        SqlStr += ",tb1.J1031 as tb1_J1031"
        SqlStr += ",tb1.J100101 as tb1_J100101"
        SqlStr += ",tb1.J100102 as tb1_J100102"
        SqlStr += ",tb1.J100103 as tb1_J100103"
        SqlStr += ",tb1.J100104 as tb1_J100104"
        SqlStr += ",tb1.J100105 as tb1_J100105"
        SqlStr += ",tb1.J100106 as tb1_J100106"
        SqlStr += ",tb1.J100107 as tb1_J100107"
        SqlStr += ",tb1.J100108 as tb1_J100108"
        SqlStr += ",tb1.J100109 as tb1_J100109"
        SqlStr += ",tb1.J100201 as tb1_J100201"
        SqlStr += ",tb1.J100202 as tb1_J100202"
        SqlStr += ",tb1.J100203 as tb1_J100203"
        SqlStr += ",tb1.J100204 as tb1_J100204"
        SqlStr += ",tb1.J100205 as tb1_J100205"
        SqlStr += ",tb1.J100206 as tb1_J100206"
        SqlStr += ",tb1.J100207 as tb1_J100207"
        SqlStr += ",tb1.J100208 as tb1_J100208"
        SqlStr += ",tb1.J100209 as tb1_J100209"
        SqlStr += ",tb1.J100301 as tb1_J100301"
        SqlStr += ",tb1.J100302 as tb1_J100302"
        SqlStr += ",tb1.J100303 as tb1_J100303"
        SqlStr += ",tb1.J100304 as tb1_J100304"
        SqlStr += ",tb1.J100305 as tb1_J100305"
        SqlStr += ",tb1.J100306 as tb1_J100306"
        SqlStr += ",tb1.J100307 as tb1_J100307"
        SqlStr += ",tb1.J100308 as tb1_J100308"
        SqlStr += ",tb1.J100309 as tb1_J100309"
        SqlStr += ",tb1.J100401 as tb1_J100401"
        SqlStr += ",tb1.J100402 as tb1_J100402"
        SqlStr += ",tb1.J100403 as tb1_J100403"
        SqlStr += ",tb1.J100404 as tb1_J100404"
        SqlStr += ",tb1.J100405 as tb1_J100405"
        SqlStr += ",tb1.J100406 as tb1_J100406"
        SqlStr += ",tb1.J100407 as tb1_J100407"
        SqlStr += ",tb1.J100408 as tb1_J100408"
        SqlStr += ",tb1.J100409 as tb1_J100409"
        SqlStr += ",tb1.J104001 as tb1_J104001"
        SqlStr += ",tb1.J104002 as tb1_J104002"
        SqlStr += ",tb1.J104003 as tb1_J104003"
        SqlStr += ",tb1.J104004 as tb1_J104004"
        SqlStr += ",tb1.J104005 as tb1_J104005"
        SqlStr += ",tb1.J104006 as tb1_J104006"
        SqlStr += ",tb1.J104007 as tb1_J104007"
        SqlStr += ",tb1.J104008 as tb1_J104008"
        SqlStr += ",tb1.J104009 as tb1_J104009"
        SqlStr += ",tb1.J104101 as tb1_J104101"
        SqlStr += ",tb1.J104102 as tb1_J104102"
        SqlStr += ",tb1.J104103 as tb1_J104103"
        SqlStr += ",tb1.J104104 as tb1_J104104"
        SqlStr += ",tb1.J104105 as tb1_J104105"
        SqlStr += ",tb1.J104106 as tb1_J104106"
        SqlStr += ",tb1.J104107 as tb1_J104107"
        SqlStr += ",tb1.J104108 as tb1_J104108"
        SqlStr += ",tb1.J104109 as tb1_J104109"
        SqlStr += ",tb1.J104201 as tb1_J104201"
        SqlStr += ",tb1.J104202 as tb1_J104202"
        SqlStr += ",tb1.J104203 as tb1_J104203"
        SqlStr += ",tb1.J104204 as tb1_J104204"
        SqlStr += ",tb1.J104205 as tb1_J104205"
        SqlStr += ",tb1.J104206 as tb1_J104206"
        SqlStr += ",tb1.J104207 as tb1_J104207"
        SqlStr += ",tb1.J104208 as tb1_J104208"
        SqlStr += ",tb1.J104209 as tb1_J104209"
        SqlStr += ",tb1.J104701 as tb1_J104701"
        SqlStr += ",tb1.J104702 as tb1_J104702"
        SqlStr += ",tb1.J104703 as tb1_J104703"
        SqlStr += ",tb1.J104704 as tb1_J104704"
        SqlStr += ",tb1.J104705 as tb1_J104705"
        SqlStr += ",tb1.J104706 as tb1_J104706"
        SqlStr += ",tb1.J104707 as tb1_J104707"
        SqlStr += ",tb1.J104708 as tb1_J104708"
        SqlStr += ",tb1.J104709 as tb1_J104709"
        SqlStr += ",tb1.J104801 as tb1_J104801"
        SqlStr += ",tb1.J104802 as tb1_J104802"
        SqlStr += ",tb1.J104803 as tb1_J104803"
        SqlStr += ",tb1.J104804 as tb1_J104804"
        SqlStr += ",tb1.J104805 as tb1_J104805"
        SqlStr += ",tb1.J104806 as tb1_J104806"
        SqlStr += ",tb1.J104807 as tb1_J104807"
        SqlStr += ",tb1.J104808 as tb1_J104808"
        SqlStr += ",tb1.J104809 as tb1_J104809"
        SqlStr += ",tb1.J104401 as tb1_J104401"
        SqlStr += ",tb1.J104402 as tb1_J104402"
        SqlStr += ",tb1.J104403 as tb1_J104403"
        SqlStr += ",tb1.J104404 as tb1_J104404"
        SqlStr += ",tb1.J104405 as tb1_J104405"
        SqlStr += ",tb1.J104406 as tb1_J104406"
        SqlStr += ",tb1.J104407 as tb1_J104407"
        SqlStr += ",tb1.J104408 as tb1_J104408"
        SqlStr += ",tb1.J104409 as tb1_J104409"
        SqlStr += ",tb1.J104501 as tb1_J104501"
        SqlStr += ",tb1.J104502 as tb1_J104502"
        SqlStr += ",tb1.J104503 as tb1_J104503"
        SqlStr += ",tb1.J104504 as tb1_J104504"
        SqlStr += ",tb1.J104505 as tb1_J104505"
        SqlStr += ",tb1.J104506 as tb1_J104506"
        SqlStr += ",tb1.J104507 as tb1_J104507"
        SqlStr += ",tb1.J104508 as tb1_J104508"
        SqlStr += ",tb1.J104509 as tb1_J104509"
        ' Of the J12xx columns, the UPDATE writes J1212, J1217 and J1218 back as read and
        ' overwrites the other seven with sums computed in the loop.
        SqlStr += ",tb1.J1201 as tb1_J1201"
        SqlStr += ",tb1.J1202 as tb1_J1202"
        SqlStr += ",tb1.J1207 as tb1_J1207"
        SqlStr += ",tb1.J1208 as tb1_J1208"
        SqlStr += ",tb1.J1205 as tb1_J1205"
        SqlStr += ",tb1.J1211 as tb1_J1211"
        SqlStr += ",tb1.J1212 as tb1_J1212"
        SqlStr += ",tb1.J1217 as tb1_J1217"
        SqlStr += ",tb1.J1218 as tb1_J1218"
        SqlStr += ",tb1.J1215 as tb1_J1215"
        ' Same pattern as the J1 block: J2021 and J2031 are replaced by fetched sums, and the
        ' J22xx columns except J2212, J2217 and J2218 are recomputed.
        SqlStr += ",tb1.J2021 as tb1_J2021"
        SqlStr += ",tb1.J2031 as tb1_J2031"
        SqlStr += ",tb1.J200101 as tb1_J200101"
        SqlStr += ",tb1.J200102 as tb1_J200102"
        SqlStr += ",tb1.J200103 as tb1_J200103"
        SqlStr += ",tb1.J200104 as tb1_J200104"
        SqlStr += ",tb1.J200105 as tb1_J200105"
        SqlStr += ",tb1.J200106 as tb1_J200106"
        SqlStr += ",tb1.J200107 as tb1_J200107"
        SqlStr += ",tb1.J200108 as tb1_J200108"
        SqlStr += ",tb1.J200109 as tb1_J200109"
        SqlStr += ",tb1.J200201 as tb1_J200201"
        SqlStr += ",tb1.J200202 as tb1_J200202"
        SqlStr += ",tb1.J200203 as tb1_J200203"
        SqlStr += ",tb1.J200204 as tb1_J200204"
        SqlStr += ",tb1.J200205 as tb1_J200205"
        SqlStr += ",tb1.J200206 as tb1_J200206"
        SqlStr += ",tb1.J200207 as tb1_J200207"
        SqlStr += ",tb1.J200208 as tb1_J200208"
        SqlStr += ",tb1.J200209 as tb1_J200209"
        SqlStr += ",tb1.J200301 as tb1_J200301"
        SqlStr += ",tb1.J200302 as tb1_J200302"
        SqlStr += ",tb1.J200303 as tb1_J200303"
        SqlStr += ",tb1.J200304 as tb1_J200304"
        SqlStr += ",tb1.J200305 as tb1_J200305"
        SqlStr += ",tb1.J200306 as tb1_J200306"
        SqlStr += ",tb1.J200307 as tb1_J200307"
        SqlStr += ",tb1.J200308 as tb1_J200308"
        SqlStr += ",tb1.J200309 as tb1_J200309"
        SqlStr += ",tb1.J200401 as tb1_J200401"
        SqlStr += ",tb1.J200402 as tb1_J200402"
        SqlStr += ",tb1.J200403 as tb1_J200403"
        SqlStr += ",tb1.J200404 as tb1_J200404"
        SqlStr += ",tb1.J200405 as tb1_J200405"
        SqlStr += ",tb1.J200406 as tb1_J200406"
        SqlStr += ",tb1.J200407 as tb1_J200407"
        SqlStr += ",tb1.J200408 as tb1_J200408"
        SqlStr += ",tb1.J200409 as tb1_J200409"
        SqlStr += ",tb1.J204001 as tb1_J204001"
        SqlStr += ",tb1.J204002 as tb1_J204002"
        SqlStr += ",tb1.J204003 as tb1_J204003"
        SqlStr += ",tb1.J204004 as tb1_J204004"
        SqlStr += ",tb1.J204005 as tb1_J204005"
        SqlStr += ",tb1.J204006 as tb1_J204006"
        SqlStr += ",tb1.J204007 as tb1_J204007"
        SqlStr += ",tb1.J204008 as tb1_J204008"
        SqlStr += ",tb1.J204009 as tb1_J204009"
        SqlStr += ",tb1.J204101 as tb1_J204101"
        SqlStr += ",tb1.J204102 as tb1_J204102"
        SqlStr += ",tb1.J204103 as tb1_J204103"
        SqlStr += ",tb1.J204104 as tb1_J204104"
        SqlStr += ",tb1.J204105 as tb1_J204105"
        SqlStr += ",tb1.J204106 as tb1_J204106"
        SqlStr += ",tb1.J204107 as tb1_J204107"
        SqlStr += ",tb1.J204108 as tb1_J204108"
        SqlStr += ",tb1.J204109 as tb1_J204109"
        SqlStr += ",tb1.J204201 as tb1_J204201"
        SqlStr += ",tb1.J204202 as tb1_J204202"
        SqlStr += ",tb1.J204203 as tb1_J204203"
        SqlStr += ",tb1.J204204 as tb1_J204204"
        SqlStr += ",tb1.J204205 as tb1_J204205"
        SqlStr += ",tb1.J204206 as tb1_J204206"
        SqlStr += ",tb1.J204207 as tb1_J204207"
        SqlStr += ",tb1.J204208 as tb1_J204208"
        SqlStr += ",tb1.J204209 as tb1_J204209"
        SqlStr += ",tb1.J204701 as tb1_J204701"
        SqlStr += ",tb1.J204702 as tb1_J204702"
        SqlStr += ",tb1.J204703 as tb1_J204703"
        SqlStr += ",tb1.J204704 as tb1_J204704"
        SqlStr += ",tb1.J204705 as tb1_J204705"
        SqlStr += ",tb1.J204706 as tb1_J204706"
        SqlStr += ",tb1.J204707 as tb1_J204707"
        SqlStr += ",tb1.J204708 as tb1_J204708"
        SqlStr += ",tb1.J204709 as tb1_J204709"
        SqlStr += ",tb1.J204801 as tb1_J204801"
        SqlStr += ",tb1.J204802 as tb1_J204802"
        SqlStr += ",tb1.J204803 as tb1_J204803"
        SqlStr += ",tb1.J204804 as tb1_J204804"
        SqlStr += ",tb1.J204805 as tb1_J204805"
        SqlStr += ",tb1.J204806 as tb1_J204806"
        SqlStr += ",tb1.J204807 as tb1_J204807"
        SqlStr += ",tb1.J204808 as tb1_J204808"
        SqlStr += ",tb1.J204809 as tb1_J204809"
        SqlStr += ",tb1.J204401 as tb1_J204401"
        SqlStr += ",tb1.J204402 as tb1_J204402"
        SqlStr += ",tb1.J204403 as tb1_J204403"
        SqlStr += ",tb1.J204404 as tb1_J204404"
        SqlStr += ",tb1.J204405 as tb1_J204405"
        SqlStr += ",tb1.J204406 as tb1_J204406"
        SqlStr += ",tb1.J204407 as tb1_J204407"
        SqlStr += ",tb1.J204408 as tb1_J204408"
        SqlStr += ",tb1.J204409 as tb1_J204409"
        SqlStr += ",tb1.J204501 as tb1_J204501"
        SqlStr += ",tb1.J204502 as tb1_J204502"
        SqlStr += ",tb1.J204503 as tb1_J204503"
        SqlStr += ",tb1.J204504 as tb1_J204504"
        SqlStr += ",tb1.J204505 as tb1_J204505"
        SqlStr += ",tb1.J204506 as tb1_J204506"
        SqlStr += ",tb1.J204507 as tb1_J204507"
        SqlStr += ",tb1.J204508 as tb1_J204508"
        SqlStr += ",tb1.J204509 as tb1_J204509"
        SqlStr += ",tb1.J2201 as tb1_J2201"
        SqlStr += ",tb1.J2202 as tb1_J2202"
        SqlStr += ",tb1.J2207 as tb1_J2207"
        SqlStr += ",tb1.J2208 as tb1_J2208"
        SqlStr += ",tb1.J2205 as tb1_J2205"
        SqlStr += ",tb1.J2211 as tb1_J2211"
        SqlStr += ",tb1.J2212 as tb1_J2212"
        SqlStr += ",tb1.J2217 as tb1_J2217"
        SqlStr += ",tb1.J2218 as tb1_J2218"
        SqlStr += ",tb1.J2215 as tb1_J2215"
        ' 保険者マスタ is not joined here; it is consulted through a correlated subquery in the WHERE
        ' clause.
        SqlStr += " from JISY07031 as tb1"

        ' FiscalYear is inserted as a quoted string, while PrefectureNumber, InsurerNumber and
        ' gikbn1 are inserted as bare numbers. The gikbn1 tests (0 or 1) are evaluated by the
        ' database as constant comparisons. For example, with gikbn1 = 1, a row with HCD 301 whose
        ' master row has SEL = 1 qualifies. A row with HCD 900 is excluded by the 300–887 range
        ' whatever its SEL.
        SqlStr += " " & " where " _
                & "tb1.NENDO = " & " '" & FiscalYear & "' " _
                & " and " _
                & " tb1.TCD =  " & PrefectureNumber.ToString & " " _
                & " and " _
                & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " _
                & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " _
                & " TCD = tb1.TCD " _
                & " and " _
                & " HCD = tb1.HCD) " _
                & " = 1 " _
                & " and " _
                & "  " & gikbn1.ToString & "= 1)) " _
                & " and " _
                & " tb1.HCD between 300 and 887 " _
                & " and " _
                & " tb1.DIV = 00 "
        Try
            ' ExecuteSql2 hands back an open reader that this method owns until the Finally block
            ' disposes it.
            RdrA = _database.ExecuteSql2(SqlStr)

            ' With no matching rows the loop is skipped entirely and the method still returns
            ' True.
            If RdrA.HasRows Then

                ' Read moves to the next row and returns False after the last, ending the loop;
                ' each pass issues its UPDATE before the next Read.
                Do Until RdrA.Read <> True
                    Dim n1 As Date = RdrA("tb1_NENDO")
                    '一括ﾃﾞｰﾀを最新に
                    Dim x1021_xy As Decimal = 0
                    ' These accumulators are declared inside the loop with an initial 0, so each
                    ' row starts from zero and the += below simply stores one pair of Refer2
                    ' results.
                    Dim x1031_xy As Decimal = 0
                    Dim x2021_xy As Decimal = 0
                    Dim x2031_xy As Decimal = 0
                    ' The Refer2 criterion is built as text from the current row's NENDO (quoted),
                    ' TCD and HCD, plus DIV 00. The value fetched from JISY07011 is added to the
                    ' one from JISY07021. For example, 4 from the first and 6 from the second give
                    ' x1021_xy = 10.
                    x1021_xy += Refer2("JISY07011", "J1021",
                                       "NENDO = '" & RdrA("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RdrA("tb1_TCD") & " And " & "HCD" & " = " & RdrA("tb1_HCD") & " And " & "DIV" & " = " & "00", "") _
                                  + Refer2("JISY07021", "J1021",
                                       "NENDO = '" & RdrA("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RdrA("tb1_TCD") & " And " & "HCD" & " = " & RdrA("tb1_HCD") & " And " & "DIV" & " = " & "00", "")
                    ' Same key and the same two tables as above, but for column J1031.
                    x1031_xy += Refer2("JISY07011", "J1031",
                                       "NENDO = '" & RdrA("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RdrA("tb1_TCD") & " And " & "HCD" & " = " & RdrA("tb1_HCD") & " And " & "DIV" & " = " & "00", "") _
                                  + Refer2("JISY07021", "J1031",
                                       "NENDO = '" & RdrA("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RdrA("tb1_TCD") & " And " & "HCD" & " = " & RdrA("tb1_HCD") & " And " & "DIV" & " = " & "00", "")

                    ' Each detail column is converted to Decimal on assignment; a NULL in any of
                    ' them cannot be converted, so it throws and is rewrapped by the Catch.
                    Dim x104101 As Decimal = RdrA("tb1_J104101")
                    Dim x104102 As Decimal = RdrA("tb1_J104102")
                    Dim x104103 As Decimal = RdrA("tb1_J104103")
                    Dim x104104 As Decimal = RdrA("tb1_J104104")
                    Dim x104105 As Decimal = RdrA("tb1_J104105")
                    Dim x104106 As Decimal = RdrA("tb1_J104106")
                    Dim x104107 As Decimal = RdrA("tb1_J104107")
                    Dim x104108 As Decimal = RdrA("tb1_J104108")
                    Dim x104109 As Decimal = RdrA("tb1_J104109")
                    Dim x104201 As Decimal = RdrA("tb1_J104201")
                    Dim x104202 As Decimal = RdrA("tb1_J104202")
                    Dim x104203 As Decimal = RdrA("tb1_J104203")
                    Dim x104204 As Decimal = RdrA("tb1_J104204")
                    Dim x104205 As Decimal = RdrA("tb1_J104205")
                    Dim x104206 As Decimal = RdrA("tb1_J104206")
                    Dim x104207 As Decimal = RdrA("tb1_J104207")
                    Dim x104208 As Decimal = RdrA("tb1_J104208")
                    Dim x104209 As Decimal = RdrA("tb1_J104209")
                    Dim x104701 As Decimal = RdrA("tb1_J104701")
                    Dim x104702 As Decimal = RdrA("tb1_J104702")
                    Dim x104703 As Decimal = RdrA("tb1_J104703")
                    Dim x104704 As Decimal = RdrA("tb1_J104704")
                    Dim x104705 As Decimal = RdrA("tb1_J104705")
                    Dim x104706 As Decimal = RdrA("tb1_J104706")
                    Dim x104707 As Decimal = RdrA("tb1_J104707")
                    Dim x104708 As Decimal = RdrA("tb1_J104708")
                    Dim x104709 As Decimal = RdrA("tb1_J104709")
                    Dim x104801 As Decimal = RdrA("tb1_J104801")
                    Dim x104802 As Decimal = RdrA("tb1_J104802")
                    Dim x104803 As Decimal = RdrA("tb1_J104803")
                    Dim x104804 As Decimal = RdrA("tb1_J104804")
                    Dim x104805 As Decimal = RdrA("tb1_J104805")
                    Dim x104806 As Decimal = RdrA("tb1_J104806")
                    Dim x104807 As Decimal = RdrA("tb1_J104807")
                    Dim x104808 As Decimal = RdrA("tb1_J104808")
                    Dim x104809 As Decimal = RdrA("tb1_J104809")
                    ' x104401 through x104409 are filled from the J104501–J104509 aliases, so
                    ' x1291, and through it J1205 and J1215, sum the J1045xx group.
                    Dim x104401 As Decimal = RdrA("tb1_J104501")
                    Dim x104402 As Decimal = RdrA("tb1_J104502")
                    Dim x104403 As Decimal = RdrA("tb1_J104503")
                    Dim x104404 As Decimal = RdrA("tb1_J104504")
                    Dim x104405 As Decimal = RdrA("tb1_J104505")
                    Dim x104406 As Decimal = RdrA("tb1_J104506")
                    Dim x104407 As Decimal = RdrA("tb1_J104507")
                    Dim x104408 As Decimal = RdrA("tb1_J104508")
                    Dim x104409 As Decimal = RdrA("tb1_J104509")
                    ' Sum of the nine J1041xx values, used for both J1201 and J1211; values 1
                    ' through 9 give 45.
                    Dim x1191 As Decimal = x104101 + x104102 + x104103 + x104104 + x104105 + x104106 + x104107 + x104108 + x104109
                    ' Sum of the nine J1045xx values read above, used for J1205 and J1215.
                    Dim x1291 As Decimal = x104401 + x104402 + x104403 + x104404 + x104405 + x104406 + x104407 + x104408 + x104409

                    ' Same two-table Refer2 sum as x1021_xy, for J2021 of the same key with DIV
                    ' 00.
                    x2021_xy += Refer2("JISY07011", "J2021",
                                       "NENDO = '" & RdrA("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RdrA("tb1_TCD") & " And " & "HCD" & " = " & RdrA("tb1_HCD") & " And " & "DIV" & " = " & "00", "") _
                                  + Refer2("JISY07021", "J2021",
                                       "NENDO = '" & RdrA("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RdrA("tb1_TCD") & " And " & "HCD" & " = " & RdrA("tb1_HCD") & " And " & "DIV" & " = " & "00", "")
                    ' Same pattern for J2031.
                    x2031_xy += Refer2("JISY07011", "J2031",
                                       "NENDO = '" & RdrA("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RdrA("tb1_TCD") & " And " & "HCD" & " = " & RdrA("tb1_HCD") & " And " & "DIV" & " = " & "00", "") _
                                  + Refer2("JISY07021", "J2031",
                                       "NENDO = '" & RdrA("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RdrA("tb1_TCD") & " And " & "HCD" & " = " & RdrA("tb1_HCD") & " And " & "DIV" & " = " & "00", "")

                    ' The J2 detail columns follow the same Decimal conversion and NULL behaviour
                    ' as the J1 ones.
                    Dim x204101 As Decimal = RdrA("tb1_J204101")
                    Dim x204102 As Decimal = RdrA("tb1_J204102")
                    Dim x204103 As Decimal = RdrA("tb1_J204103")
                    Dim x204104 As Decimal = RdrA("tb1_J204104")
                    Dim x204105 As Decimal = RdrA("tb1_J204105")
                    Dim x204106 As Decimal = RdrA("tb1_J204106")
                    Dim x204107 As Decimal = RdrA("tb1_J204107")
                    Dim x204108 As Decimal = RdrA("tb1_J204108")
                    Dim x204109 As Decimal = RdrA("tb1_J204109")
                    Dim x204201 As Decimal = RdrA("tb1_J204201")
                    Dim x204202 As Decimal = RdrA("tb1_J204202")
                    Dim x204203 As Decimal = RdrA("tb1_J204203")
                    Dim x204204 As Decimal = RdrA("tb1_J204204")
                    Dim x204205 As Decimal = RdrA("tb1_J204205")
                    Dim x204206 As Decimal = RdrA("tb1_J204206")
                    Dim x204207 As Decimal = RdrA("tb1_J204207")
                    Dim x204208 As Decimal = RdrA("tb1_J204208")
                    Dim x204209 As Decimal = RdrA("tb1_J204209")
                    Dim x204701 As Decimal = RdrA("tb1_J204701")
                    Dim x204702 As Decimal = RdrA("tb1_J204702")
                    Dim x204703 As Decimal = RdrA("tb1_J204703")
                    Dim x204704 As Decimal = RdrA("tb1_J204704")
                    Dim x204705 As Decimal = RdrA("tb1_J204705")
                    Dim x204706 As Decimal = RdrA("tb1_J204706")
                    Dim x204707 As Decimal = RdrA("tb1_J204707")
                    Dim x204708 As Decimal = RdrA("tb1_J204708")
                    Dim x204709 As Decimal = RdrA("tb1_J204709")
                    Dim x204801 As Decimal = RdrA("tb1_J204801")
                    Dim x204802 As Decimal = RdrA("tb1_J204802")
                    Dim x204803 As Decimal = RdrA("tb1_J204803")
                    Dim x204804 As Decimal = RdrA("tb1_J204804")
                    Dim x204805 As Decimal = RdrA("tb1_J204805")
                    Dim x204806 As Decimal = RdrA("tb1_J204806")
                    Dim x204807 As Decimal = RdrA("tb1_J204807")
                    Dim x204808 As Decimal = RdrA("tb1_J204808")
                    Dim x204809 As Decimal = RdrA("tb1_J204809")
                    ' As on the J1 side, x204401 through x204409 come from the J204501–J204509
                    ' aliases.
                    Dim x204401 As Decimal = RdrA("tb1_J204501")
                    Dim x204402 As Decimal = RdrA("tb1_J204502")
                    Dim x204403 As Decimal = RdrA("tb1_J204503")
                    Dim x204404 As Decimal = RdrA("tb1_J204504")
                    Dim x204405 As Decimal = RdrA("tb1_J204505")
                    Dim x204406 As Decimal = RdrA("tb1_J204506")
                    Dim x204407 As Decimal = RdrA("tb1_J204507")
                    Dim x204408 As Decimal = RdrA("tb1_J204508")
                    Dim x204409 As Decimal = RdrA("tb1_J204509")
                    ' Sum of the nine J2041xx values, feeding J2201 and J2211.
                    Dim x2191 As Decimal = x204101 + x204102 + x204103 + x204104 + x204105 + x204106 + x204107 + x204108 + x204109
                    ' Sum of the nine J2045xx values, feeding J2205 and J2215.
                    Dim x2291 As Decimal = x204401 + x204402 + x204403 + x204404 + x204405 + x204406 + x204407 + x204408 + x204409

                    ' The statement text is rebuilt from empty on every row, producing exactly one
                    ' UPDATE per row read.
                    s = ""
                    s += "UPDATE JISY07031 SET "
                    ' Key and header columns are set to the values just read, so they keep their
                    ' content; only the J columns below change meaning.
                    s += " NENDO =  '" & RdrA("tb1_NENDO") & "'"
                    s += ",TCD =  " & RdrA("tb1_TCD")
                    s += ",HCD =  " & RdrA("tb1_HCD")
                    s += ",DIV =  " & RdrA("tb1_DIV")
                    ' Single quotes inside CHKKEY are doubled so they stay inside the SQL string
                    ' literal instead of ending it.
                    s += ",CHKKEY =  '" & RdrA("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    s += ",J0011 =  " & RdrA("tb1_J0011")
                    s += ",J0015 =  " & RdrA("tb1_J0015")
                    s += ",J0019 =  " & RdrA("tb1_J0019")
                    s += ",J0020 =  " & RdrA("tb1_J0020")
                    s += ",J0024 =  " & RdrA("tb1_J0024")

                    ' J1021 and J1031 take the fetched sums; the J1042xx, J1047xx and J1048xx
                    ' detail columns that follow are written back exactly as read.
                    s += ",J1021 =  " & x1021_xy
                    s += ",J1031 =  " & x1031_xy
                    s += ",J104201 =  " & x104201
                    s += ",J104202 =  " & x104202
                    s += ",J104203 =  " & x104203
                    s += ",J104204 =  " & x104204
                    s += ",J104205 =  " & x104205
                    s += ",J104206 =  " & x104206
                    s += ",J104207 =  " & x104207
                    s += ",J104208 =  " & x104208
                    s += ",J104209 =  " & x104209
                    s += ",J104701 =  " & x104701
                    s += ",J104702 =  " & x104702
                    s += ",J104703 =  " & x104703
                    s += ",J104704 =  " & x104704
                    s += ",J104705 =  " & x104705
                    s += ",J104706 =  " & x104706
                    s += ",J104707 =  " & x104707
                    s += ",J104708 =  " & x104708
                    s += ",J104709 =  " & x104709
                    s += ",J104801 =  " & x104801
                    s += ",J104802 =  " & x104802
                    s += ",J104803 =  " & x104803
                    s += ",J104804 =  " & x104804
                    s += ",J104805 =  " & x104805
                    s += ",J104806 =  " & x104806
                    s += ",J104807 =  " & x104807
                    s += ",J104808 =  " & x104808
                    s += ",J104809 =  " & x104809
                    ' J1201, J1202, J1207, J1208 and J1205 each receive the sum of one nine-column
                    ' detail group.
                    s += ",J1201 =  " & x1191
                    ' Because + binds tighter than & in VB, the nine Decimals are added first and
                    ' only the total is appended; values 1 through 9 produce ",J1202 =  45".
                    s += ",J1202 =  " & x104201 + x104202 + x104203 + x104204 + x104205 + x104206 + x104207 + x104208 + x104209
                    s += ",J1207 =  " & x104701 + x104702 + x104703 + x104704 + x104705 + x104706 + x104707 + x104708 + x104709
                    s += ",J1208 =  " & x104801 + x104802 + x104803 + x104804 + x104805 + x104806 + x104807 + x104808 + x104809
                    s += ",J1205 =  " & x1291
                    ' J1211 adds the two fetched values to the J1041xx sum; for example, 10 + 5 +
                    ' 45 = 60.
                    s += ",J1211 =  " & x1021_xy + x1031_xy + x1191

                    ' These three columns are not recomputed and keep their stored values.
                    s += ",J1212 =  " & RdrA("tb1_J1212")
                    s += ",J1217 =  " & RdrA("tb1_J1217")
                    s += ",J1218 =  " & RdrA("tb1_J1218")
                    ' J1215 uses the same fetched pair but adds the J1045xx sum; for example, 10 +
                    ' 5 + 30 = 45.
                    s += ",J1215 =  " & x1021_xy + x1031_xy + x1291

                    ' The J2 block mirrors the J1 block column for column, using the J2 fetched
                    ' sums and detail groups.
                    s += ",J2021 =  " & x2021_xy
                    s += ",J2031 =  " & x2031_xy
                    s += ",J204201 =  " & x204201
                    s += ",J204202 =  " & x204202
                    s += ",J204203 =  " & x204203
                    s += ",J204204 =  " & x204204
                    s += ",J204205 =  " & x204205
                    s += ",J204206 =  " & x204206
                    s += ",J204207 =  " & x204207
                    s += ",J204208 =  " & x204208
                    s += ",J204209 =  " & x204209
                    s += ",J204701 =  " & x204701
                    s += ",J204702 =  " & x204702
                    s += ",J204703 =  " & x204703
                    s += ",J204704 =  " & x204704
                    s += ",J204705 =  " & x204705
                    s += ",J204706 =  " & x204706
                    s += ",J204707 =  " & x204707
                    s += ",J204708 =  " & x204708
                    s += ",J204709 =  " & x204709
                    s += ",J204801 =  " & x204801
                    s += ",J204802 =  " & x204802
                    s += ",J204803 =  " & x204803
                    s += ",J204804 =  " & x204804
                    s += ",J204805 =  " & x204805
                    s += ",J204806 =  " & x204806
                    s += ",J204807 =  " & x204807
                    s += ",J204808 =  " & x204808
                    s += ",J204809 =  " & x204809
                    ' Each of these five columns receives the sum of one J20xx nine-column group,
                    ' as on the J1 side.
                    s += ",J2201 =  " & x2191
                    s += ",J2202 =  " & x204201 + x204202 + x204203 + x204204 + x204205 + x204206 + x204207 + x204208 + x204209
                    s += ",J2207 =  " & x204701 + x204702 + x204703 + x204704 + x204705 + x204706 + x204707 + x204708 + x204709
                    s += ",J2208 =  " & x204801 + x204802 + x204803 + x204804 + x204805 + x204806 + x204807 + x204808 + x204809
                    s += ",J2205 =  " & x2291

                    ' J2211 also adds J2201 from the same key's DIV 02 row of JISY07031. For
                    ' example, 10 + 5 + 20 + 3 = 38. Only DIV 0 rows are selected and updated
                    ' here, so that DIV 02 row is read by this loop but never rewritten by it.
                    s += ",J2211 =  " & x2021_xy + x2031_xy + x2191 _
                         + Refer2("JISY07031", "J2201",
                                 "NENDO = '" & RdrA("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RdrA("tb1_TCD") & " And " & "HCD" & " = " & RdrA("tb1_HCD") & " And " & "DIV" & " = " & "02", "")

                    ' Kept as read, like their J12xx counterparts.
                    s += ",J2212 =  " & RdrA("tb1_J2212")
                    s += ",J2217 =  " & RdrA("tb1_J2217")
                    s += ",J2218 =  " & RdrA("tb1_J2218")

                    ' Same construction as J2211, using the J2045xx sum and the DIV 02 row's
                    ' J2205.
                    s += ",J2215 =  " & x2021_xy + x2031_xy + x2291 _
                         + Refer2("JISY07031", "J2205",
                                 "NENDO = '" & RdrA("tb1_NENDO") & "'" & " And " & "TCD" & " = " & RdrA("tb1_TCD") & " And " & "HCD" & " = " & RdrA("tb1_HCD") & " And " & "DIV" & " = " & "02", "")

                    ' PKSEQ pins the UPDATE to the exact row just read, regardless of the key
                    ' columns rewritten above.
                    s += " where PKSEQ = " & RdrA("tb1_PKSEQ") & ";"
                    ' Runs once per row while RdrA is still positioned on that row.
                    _database.ExecuteSql(s)

                Loop

            End If
            ' Reached after the last row, or immediately when the query returned nothing.
            RtnCod = True
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException, so callers can tell which routine failed.
            Throw New Exception("J06031更51 " & ex.Message, ex)
        Finally
            ' Runs on both the normal and the exception path, so the reader is released before the
            ' result or exception leaves the method.
            If RdrA IsNot Nothing Then RdrA.Dispose()
        End Try
        Return RtnCod
    End Function
End Class

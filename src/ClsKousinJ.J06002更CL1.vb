Partial Public Class ClsKousinJ
    ''' <summary>
    ''' Clears the health-promotion (J1...) and specific-health-guidance (J2...) entries of the
    ''' JISY07001 rows for FiscalYear and PrefectureNumber that have DIV 1 and HCD 1 to 299. gikbn1
    ''' chooses between the single insurer InsurerNumber (0) and all insurers marked SEL = 1 in
    ''' 保険者マスタ (1). Returns True when every selected row was updated, including when none matched.
    ''' Any failure is raised as an exception rather than returned as False.
    ''' </summary>
    Public Function J06002更CL1(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can reach it.
        Dim R_Reader As System.Data.Odbc.OdbcDataReader = Nothing

        ' Assigning to the function's own name sets the value it returns. It holds False until the
        ' line after the loop replaces it with True, and every failure leaves through an
        ' exception, so a caller does not receive this False on error.
        J06002更CL1 = False

        ' Every column is aliased with a tb1_ prefix, and the loop below reads the key back by
        ' that alias.
        Dim SqlState As String = "select "

        ' PKSEQ is the one selected value that reaches the UPDATE statements. The loop joins it
        ' into each WHERE as bare text with &, so a row whose PKSEQ is 57 produces "where PKSEQ =
        ' 57;".
        SqlState += " tb1.PKSEQ as tb1_PKSEQ"
        ' NENDO is the column the WHERE below compares with FiscalYear, so one call only ever
        ' touches rows of a single NENDO value.
        SqlState += ",tb1.NENDO as tb1_NENDO"
        ' TUKI plays no part in the WHERE. Within the chosen NENDO, TCD, HCD and DIV, rows with
        ' every TUKI value are selected, and each of them gets its own UPDATE.
        SqlState += ",tb1.TUKI as tb1_TUKI"
        ' TCD is filtered by PrefectureNumber. It is also the first of the two keys that the
        ' 保険者マスタ subquery matches on.
        SqlState += ",tb1.TCD as tb1_TCD"
        ' HCD is used in three conditions below. It is compared with InsurerNumber when gikbn1 is
        ' 0, it is the second key of the 保険者マスタ subquery, and it must lie between 1 and 299.
        SqlState += ",tb1.HCD as tb1_HCD"
        ' A row is selected only when its DIV is 1. Rows with any other DIV keep their J1... and
        ' J2... entries exactly as stored.
        SqlState += ",tb1.DIV as tb1_DIV"

        ' CHKKEY is selected along with the keys, but it is not in the WHERE and has no item in
        ' the SET list, so its stored value is the same after the row is cleared.
        SqlState += ",tb1.CHKKEY as tb1_CHKKEY"

        ' J1/J2  ENABLE=0
        SqlState += ",tb1.J100101 as tb1_J100101"
        ' Each J column group has 15 members, suffixed 01 to 15. J1001xx is the first of four J100
        ' groups (J1001xx to J1004xx), and the loop sets all 60 of their columns to the empty
        ' string.
        SqlState += ",tb1.J100102 as tb1_J100102"
        SqlState += ",tb1.J100103 as tb1_J100103"
        SqlState += ",tb1.J100104 as tb1_J100104"
        SqlState += ",tb1.J100105 as tb1_J100105"
        SqlState += ",tb1.J100106 as tb1_J100106"
        SqlState += ",tb1.J100107 as tb1_J100107"
        SqlState += ",tb1.J100108 as tb1_J100108"
        SqlState += ",tb1.J100109 as tb1_J100109"
        SqlState += ",tb1.J100110 as tb1_J100110"
        SqlState += ",tb1.J100111 as tb1_J100111"
        SqlState += ",tb1.J100112 as tb1_J100112"
        SqlState += ",tb1.J100113 as tb1_J100113"
        SqlState += ",tb1.J100114 as tb1_J100114"
        SqlState += ",tb1.J100115 as tb1_J100115"

        ' The reader is read by alias name, never by position. The order of groups in this select
        ' list can change without affecting the loop.
        SqlState += ",tb1.J100201 as tb1_J100201"
        SqlState += ",tb1.J100202 as tb1_J100202"
        SqlState += ",tb1.J100203 as tb1_J100203"
        SqlState += ",tb1.J100204 as tb1_J100204"
        SqlState += ",tb1.J100205 as tb1_J100205"
        SqlState += ",tb1.J100206 as tb1_J100206"
        SqlState += ",tb1.J100207 as tb1_J100207"
        SqlState += ",tb1.J100208 as tb1_J100208"
        SqlState += ",tb1.J100209 as tb1_J100209"
        SqlState += ",tb1.J100210 as tb1_J100210"
        SqlState += ",tb1.J100211 as tb1_J100211"
        SqlState += ",tb1.J100212 as tb1_J100212"
        SqlState += ",tb1.J100213 as tb1_J100213"
        SqlState += ",tb1.J100214 as tb1_J100214"
        SqlState += ",tb1.J100215 as tb1_J100215"

        ' A column added to this list is only read. It changes nothing in the table unless a
        ' matching "col = ..." item is also added to the SET list in the loop.
        SqlState += ",tb1.J100301 as tb1_J100301"
        SqlState += ",tb1.J100302 as tb1_J100302"
        SqlState += ",tb1.J100303 as tb1_J100303"
        SqlState += ",tb1.J100304 as tb1_J100304"
        SqlState += ",tb1.J100305 as tb1_J100305"
        SqlState += ",tb1.J100306 as tb1_J100306"
        SqlState += ",tb1.J100307 as tb1_J100307"
        SqlState += ",tb1.J100308 as tb1_J100308"
        SqlState += ",tb1.J100309 as tb1_J100309"
        SqlState += ",tb1.J100310 as tb1_J100310"
        SqlState += ",tb1.J100311 as tb1_J100311"
        SqlState += ",tb1.J100312 as tb1_J100312"
        SqlState += ",tb1.J100313 as tb1_J100313"
        SqlState += ",tb1.J100314 as tb1_J100314"
        SqlState += ",tb1.J100315 as tb1_J100315"

        ' J1004xx closes the J100 groups. Together the four groups give the 60 text columns that
        ' the UPDATE empties in the J1 section.
        SqlState += ",tb1.J100401 as tb1_J100401"
        SqlState += ",tb1.J100402 as tb1_J100402"
        SqlState += ",tb1.J100403 as tb1_J100403"
        SqlState += ",tb1.J100404 as tb1_J100404"
        SqlState += ",tb1.J100405 as tb1_J100405"
        SqlState += ",tb1.J100406 as tb1_J100406"
        SqlState += ",tb1.J100407 as tb1_J100407"
        SqlState += ",tb1.J100408 as tb1_J100408"
        SqlState += ",tb1.J100409 as tb1_J100409"
        SqlState += ",tb1.J100410 as tb1_J100410"
        SqlState += ",tb1.J100411 as tb1_J100411"
        SqlState += ",tb1.J100412 as tb1_J100412"
        SqlState += ",tb1.J100413 as tb1_J100413"
        SqlState += ",tb1.J100414 as tb1_J100414"
        SqlState += ",tb1.J100415 as tb1_J100415"

        ' J4/J5
        SqlState += ",tb1.J104001 as tb1_J104001"
        ' J1040xx is the one J104 group whose columns the UPDATE sets to the empty string. The
        ' other cleared J104 groups are set to the number 0.
        SqlState += ",tb1.J104002 as tb1_J104002"
        SqlState += ",tb1.J104003 as tb1_J104003"
        SqlState += ",tb1.J104004 as tb1_J104004"
        SqlState += ",tb1.J104005 as tb1_J104005"
        SqlState += ",tb1.J104006 as tb1_J104006"
        SqlState += ",tb1.J104007 as tb1_J104007"
        SqlState += ",tb1.J104008 as tb1_J104008"
        SqlState += ",tb1.J104009 as tb1_J104009"
        SqlState += ",tb1.J104010 as tb1_J104010"
        SqlState += ",tb1.J104011 as tb1_J104011"
        SqlState += ",tb1.J104012 as tb1_J104012"
        SqlState += ",tb1.J104013 as tb1_J104013"
        SqlState += ",tb1.J104014 as tb1_J104014"
        SqlState += ",tb1.J104015 as tb1_J104015"

        ' The UPDATE sets each J1041xx column to the number 0, not to the empty string.
        SqlState += ",tb1.J104101 as tb1_J104101"
        SqlState += ",tb1.J104102 as tb1_J104102"
        SqlState += ",tb1.J104103 as tb1_J104103"
        SqlState += ",tb1.J104104 as tb1_J104104"
        SqlState += ",tb1.J104105 as tb1_J104105"
        SqlState += ",tb1.J104106 as tb1_J104106"
        SqlState += ",tb1.J104107 as tb1_J104107"
        SqlState += ",tb1.J104108 as tb1_J104108"
        SqlState += ",tb1.J104109 as tb1_J104109"
        SqlState += ",tb1.J104110 as tb1_J104110"
        SqlState += ",tb1.J104111 as tb1_J104111"
        SqlState += ",tb1.J104112 as tb1_J104112"
        SqlState += ",tb1.J104113 as tb1_J104113"
        SqlState += ",tb1.J104114 as tb1_J104114"
        SqlState += ",tb1.J104115 as tb1_J104115"

        ' J1042xx appears only in this select list. The UPDATE statement built in the loop
        ' contains no J1042xx item.
        SqlState += ",tb1.J104201 as tb1_J104201"
        SqlState += ",tb1.J104202 as tb1_J104202"
        SqlState += ",tb1.J104203 as tb1_J104203"
        SqlState += ",tb1.J104204 as tb1_J104204"
        SqlState += ",tb1.J104205 as tb1_J104205"
        SqlState += ",tb1.J104206 as tb1_J104206"
        SqlState += ",tb1.J104207 as tb1_J104207"
        SqlState += ",tb1.J104208 as tb1_J104208"
        SqlState += ",tb1.J104209 as tb1_J104209"
        SqlState += ",tb1.J104210 as tb1_J104210"
        SqlState += ",tb1.J104211 as tb1_J104211"
        SqlState += ",tb1.J104212 as tb1_J104212"
        SqlState += ",tb1.J104213 as tb1_J104213"
        SqlState += ",tb1.J104214 as tb1_J104214"
        SqlState += ",tb1.J104215 as tb1_J104215"

        ' In this list J1047xx sits between J1042xx and J1048xx. The SET list in the loop goes
        ' straight from J1041xx to J1044xx, so neither group is written.
        SqlState += ",tb1.J104701 as tb1_J104701"
        SqlState += ",tb1.J104702 as tb1_J104702"
        SqlState += ",tb1.J104703 as tb1_J104703"
        SqlState += ",tb1.J104704 as tb1_J104704"
        SqlState += ",tb1.J104705 as tb1_J104705"
        SqlState += ",tb1.J104706 as tb1_J104706"
        SqlState += ",tb1.J104707 as tb1_J104707"
        SqlState += ",tb1.J104708 as tb1_J104708"
        SqlState += ",tb1.J104709 as tb1_J104709"
        SqlState += ",tb1.J104710 as tb1_J104710"
        SqlState += ",tb1.J104711 as tb1_J104711"
        SqlState += ",tb1.J104712 as tb1_J104712"
        SqlState += ",tb1.J104713 as tb1_J104713"
        SqlState += ",tb1.J104714 as tb1_J104714"
        SqlState += ",tb1.J104715 as tb1_J104715"

        ' Of the seven J104 groups selected here, four are reset by the loop (J1040xx, J1041xx,
        ' J1044xx, J1045xx). J1042xx, J1047xx and J1048xx are not reset.
        SqlState += ",tb1.J104801 as tb1_J104801"
        SqlState += ",tb1.J104802 as tb1_J104802"
        SqlState += ",tb1.J104803 as tb1_J104803"
        SqlState += ",tb1.J104804 as tb1_J104804"
        SqlState += ",tb1.J104805 as tb1_J104805"
        SqlState += ",tb1.J104806 as tb1_J104806"
        SqlState += ",tb1.J104807 as tb1_J104807"
        SqlState += ",tb1.J104808 as tb1_J104808"
        SqlState += ",tb1.J104809 as tb1_J104809"
        SqlState += ",tb1.J104810 as tb1_J104810"
        SqlState += ",tb1.J104811 as tb1_J104811"
        SqlState += ",tb1.J104812 as tb1_J104812"
        SqlState += ",tb1.J104813 as tb1_J104813"
        SqlState += ",tb1.J104814 as tb1_J104814"
        SqlState += ",tb1.J104815 as tb1_J104815"

        ' J1044xx is listed after J1048xx, out of numeric order. The UPDATE sets all 15 of its
        ' columns to 0.
        SqlState += ",tb1.J104401 as tb1_J104401"
        SqlState += ",tb1.J104402 as tb1_J104402"
        SqlState += ",tb1.J104403 as tb1_J104403"
        SqlState += ",tb1.J104404 as tb1_J104404"
        SqlState += ",tb1.J104405 as tb1_J104405"
        SqlState += ",tb1.J104406 as tb1_J104406"
        SqlState += ",tb1.J104407 as tb1_J104407"
        SqlState += ",tb1.J104408 as tb1_J104408"
        SqlState += ",tb1.J104409 as tb1_J104409"
        SqlState += ",tb1.J104410 as tb1_J104410"
        SqlState += ",tb1.J104411 as tb1_J104411"
        SqlState += ",tb1.J104412 as tb1_J104412"
        SqlState += ",tb1.J104413 as tb1_J104413"
        SqlState += ",tb1.J104414 as tb1_J104414"
        SqlState += ",tb1.J104415 as tb1_J104415"

        ' J1045xx is the last J1 group and is set to 0. The J1 section therefore selects 11 groups
        ' of 15, which is 165 columns, and 120 of them are cleared: 75 to the empty string and 45
        ' to 0.
        SqlState += ",tb1.J104501 as tb1_J104501"
        SqlState += ",tb1.J104502 as tb1_J104502"
        SqlState += ",tb1.J104503 as tb1_J104503"
        SqlState += ",tb1.J104504 as tb1_J104504"
        SqlState += ",tb1.J104505 as tb1_J104505"
        SqlState += ",tb1.J104506 as tb1_J104506"
        SqlState += ",tb1.J104507 as tb1_J104507"
        SqlState += ",tb1.J104508 as tb1_J104508"
        SqlState += ",tb1.J104509 as tb1_J104509"
        SqlState += ",tb1.J104510 as tb1_J104510"
        SqlState += ",tb1.J104511 as tb1_J104511"
        SqlState += ",tb1.J104512 as tb1_J104512"
        SqlState += ",tb1.J104513 as tb1_J104513"
        SqlState += ",tb1.J104514 as tb1_J104514"
        SqlState += ",tb1.J104515 as tb1_J104515"

        '---------------------
        SqlState += ",tb1.J200101 as tb1_J200101"
        ' The J2 section repeats the J1 layout group for group, with J2 in place of J1. Each J1
        ' column has a J2 twin with the same suffix, so J100101 pairs with J200101.
        SqlState += ",tb1.J200102 as tb1_J200102"
        SqlState += ",tb1.J200103 as tb1_J200103"
        SqlState += ",tb1.J200104 as tb1_J200104"
        SqlState += ",tb1.J200105 as tb1_J200105"
        SqlState += ",tb1.J200106 as tb1_J200106"
        SqlState += ",tb1.J200107 as tb1_J200107"
        SqlState += ",tb1.J200108 as tb1_J200108"
        SqlState += ",tb1.J200109 as tb1_J200109"
        SqlState += ",tb1.J200110 as tb1_J200110"
        SqlState += ",tb1.J200111 as tb1_J200111"
        SqlState += ",tb1.J200112 as tb1_J200112"
        SqlState += ",tb1.J200113 as tb1_J200113"
        SqlState += ",tb1.J200114 as tb1_J200114"
        SqlState += ",tb1.J200115 as tb1_J200115"

        ' J2002xx is emptied in the loop, just as J1002xx is.
        SqlState += ",tb1.J200201 as tb1_J200201"
        SqlState += ",tb1.J200202 as tb1_J200202"
        SqlState += ",tb1.J200203 as tb1_J200203"
        SqlState += ",tb1.J200204 as tb1_J200204"
        SqlState += ",tb1.J200205 as tb1_J200205"
        SqlState += ",tb1.J200206 as tb1_J200206"
        SqlState += ",tb1.J200207 as tb1_J200207"
        SqlState += ",tb1.J200208 as tb1_J200208"
        SqlState += ",tb1.J200209 as tb1_J200209"
        SqlState += ",tb1.J200210 as tb1_J200210"
        SqlState += ",tb1.J200211 as tb1_J200211"
        SqlState += ",tb1.J200212 as tb1_J200212"
        SqlState += ",tb1.J200213 as tb1_J200213"
        SqlState += ",tb1.J200214 as tb1_J200214"
        SqlState += ",tb1.J200215 as tb1_J200215"

        ' J2003xx is emptied in the loop, the same way as J1003xx.
        SqlState += ",tb1.J200301 as tb1_J200301"
        SqlState += ",tb1.J200302 as tb1_J200302"
        SqlState += ",tb1.J200303 as tb1_J200303"
        SqlState += ",tb1.J200304 as tb1_J200304"
        SqlState += ",tb1.J200305 as tb1_J200305"
        SqlState += ",tb1.J200306 as tb1_J200306"
        SqlState += ",tb1.J200307 as tb1_J200307"
        SqlState += ",tb1.J200308 as tb1_J200308"
        SqlState += ",tb1.J200309 as tb1_J200309"
        SqlState += ",tb1.J200310 as tb1_J200310"
        SqlState += ",tb1.J200311 as tb1_J200311"
        SqlState += ",tb1.J200312 as tb1_J200312"
        SqlState += ",tb1.J200313 as tb1_J200313"
        SqlState += ",tb1.J200314 as tb1_J200314"
        SqlState += ",tb1.J200315 as tb1_J200315"

        ' J2004xx closes the 60 J2 text columns that mirror J1001xx to J1004xx. All of them are
        ' set to the empty string.
        SqlState += ",tb1.J200401 as tb1_J200401"
        SqlState += ",tb1.J200402 as tb1_J200402"
        SqlState += ",tb1.J200403 as tb1_J200403"
        SqlState += ",tb1.J200404 as tb1_J200404"
        SqlState += ",tb1.J200405 as tb1_J200405"
        SqlState += ",tb1.J200406 as tb1_J200406"
        SqlState += ",tb1.J200407 as tb1_J200407"
        SqlState += ",tb1.J200408 as tb1_J200408"
        SqlState += ",tb1.J200409 as tb1_J200409"
        SqlState += ",tb1.J200410 as tb1_J200410"
        SqlState += ",tb1.J200411 as tb1_J200411"
        SqlState += ",tb1.J200412 as tb1_J200412"
        SqlState += ",tb1.J200413 as tb1_J200413"
        SqlState += ",tb1.J200414 as tb1_J200414"
        SqlState += ",tb1.J200415 as tb1_J200415"

        ' J4/J5
        SqlState += ",tb1.J204001 as tb1_J204001"
        ' J2040xx is set to the empty string, matching J1040xx, even though the J204 groups after
        ' it are numeric.
        SqlState += ",tb1.J204002 as tb1_J204002"
        SqlState += ",tb1.J204003 as tb1_J204003"
        SqlState += ",tb1.J204004 as tb1_J204004"
        SqlState += ",tb1.J204005 as tb1_J204005"
        SqlState += ",tb1.J204006 as tb1_J204006"
        SqlState += ",tb1.J204007 as tb1_J204007"
        SqlState += ",tb1.J204008 as tb1_J204008"
        SqlState += ",tb1.J204009 as tb1_J204009"
        SqlState += ",tb1.J204010 as tb1_J204010"
        SqlState += ",tb1.J204011 as tb1_J204011"
        SqlState += ",tb1.J204012 as tb1_J204012"
        SqlState += ",tb1.J204013 as tb1_J204013"
        SqlState += ",tb1.J204014 as tb1_J204014"
        SqlState += ",tb1.J204015 as tb1_J204015"

        ' The UPDATE sets each J2041xx column to 0.
        SqlState += ",tb1.J204101 as tb1_J204101"
        SqlState += ",tb1.J204102 as tb1_J204102"
        SqlState += ",tb1.J204103 as tb1_J204103"
        SqlState += ",tb1.J204104 as tb1_J204104"
        SqlState += ",tb1.J204105 as tb1_J204105"
        SqlState += ",tb1.J204106 as tb1_J204106"
        SqlState += ",tb1.J204107 as tb1_J204107"
        SqlState += ",tb1.J204108 as tb1_J204108"
        SqlState += ",tb1.J204109 as tb1_J204109"
        SqlState += ",tb1.J204110 as tb1_J204110"
        SqlState += ",tb1.J204111 as tb1_J204111"
        SqlState += ",tb1.J204112 as tb1_J204112"
        SqlState += ",tb1.J204113 as tb1_J204113"
        SqlState += ",tb1.J204114 as tb1_J204114"
        SqlState += ",tb1.J204115 as tb1_J204115"

        ' J2042xx, like J1042xx, appears only in this select list and not in the SET list.
        SqlState += ",tb1.J204201 as tb1_J204201"
        SqlState += ",tb1.J204202 as tb1_J204202"
        SqlState += ",tb1.J204203 as tb1_J204203"
        SqlState += ",tb1.J204204 as tb1_J204204"
        SqlState += ",tb1.J204205 as tb1_J204205"
        SqlState += ",tb1.J204206 as tb1_J204206"
        SqlState += ",tb1.J204207 as tb1_J204207"
        SqlState += ",tb1.J204208 as tb1_J204208"
        SqlState += ",tb1.J204209 as tb1_J204209"
        SqlState += ",tb1.J204210 as tb1_J204210"
        SqlState += ",tb1.J204211 as tb1_J204211"
        SqlState += ",tb1.J204212 as tb1_J204212"
        SqlState += ",tb1.J204213 as tb1_J204213"
        SqlState += ",tb1.J204214 as tb1_J204214"
        SqlState += ",tb1.J204215 as tb1_J204215"

        ' J2047xx is not written by the UPDATE and keeps its stored values.
        SqlState += ",tb1.J204701 as tb1_J204701"
        SqlState += ",tb1.J204702 as tb1_J204702"
        SqlState += ",tb1.J204703 as tb1_J204703"
        SqlState += ",tb1.J204704 as tb1_J204704"
        SqlState += ",tb1.J204705 as tb1_J204705"
        SqlState += ",tb1.J204706 as tb1_J204706"
        SqlState += ",tb1.J204707 as tb1_J204707"
        SqlState += ",tb1.J204708 as tb1_J204708"
        SqlState += ",tb1.J204709 as tb1_J204709"
        SqlState += ",tb1.J204710 as tb1_J204710"
        SqlState += ",tb1.J204711 as tb1_J204711"
        SqlState += ",tb1.J204712 as tb1_J204712"
        SqlState += ",tb1.J204713 as tb1_J204713"
        SqlState += ",tb1.J204714 as tb1_J204714"
        SqlState += ",tb1.J204715 as tb1_J204715"

        ' J2048xx is the third J204 group that the UPDATE does not write.
        SqlState += ",tb1.J204801 as tb1_J204801"
        SqlState += ",tb1.J204802 as tb1_J204802"
        SqlState += ",tb1.J204803 as tb1_J204803"
        SqlState += ",tb1.J204804 as tb1_J204804"
        SqlState += ",tb1.J204805 as tb1_J204805"
        SqlState += ",tb1.J204806 as tb1_J204806"
        SqlState += ",tb1.J204807 as tb1_J204807"
        SqlState += ",tb1.J204808 as tb1_J204808"
        SqlState += ",tb1.J204809 as tb1_J204809"
        SqlState += ",tb1.J204810 as tb1_J204810"
        SqlState += ",tb1.J204811 as tb1_J204811"
        SqlState += ",tb1.J204812 as tb1_J204812"
        SqlState += ",tb1.J204813 as tb1_J204813"
        SqlState += ",tb1.J204814 as tb1_J204814"
        SqlState += ",tb1.J204815 as tb1_J204815"

        ' J2044xx is listed after J2048xx, out of numeric order, and the UPDATE sets all 15 of its
        ' columns to 0.
        SqlState += ",tb1.J204401 as tb1_J204401"
        SqlState += ",tb1.J204402 as tb1_J204402"
        SqlState += ",tb1.J204403 as tb1_J204403"
        SqlState += ",tb1.J204404 as tb1_J204404"
        SqlState += ",tb1.J204405 as tb1_J204405"
        SqlState += ",tb1.J204406 as tb1_J204406"
        SqlState += ",tb1.J204407 as tb1_J204407"
        SqlState += ",tb1.J204408 as tb1_J204408"
        SqlState += ",tb1.J204409 as tb1_J204409"
        SqlState += ",tb1.J204410 as tb1_J204410"
        SqlState += ",tb1.J204411 as tb1_J204411"
        SqlState += ",tb1.J204412 as tb1_J204412"
        SqlState += ",tb1.J204413 as tb1_J204413"
        SqlState += ",tb1.J204414 as tb1_J204414"
        SqlState += ",tb1.J204415 as tb1_J204415"

        ' J2045xx ends the select list. The list totals 337 columns: the seven columns from PKSEQ
        ' to CHKKEY, plus 165 for each of the two sections.
        SqlState += ",tb1.J204501 as tb1_J204501"
        SqlState += ",tb1.J204502 as tb1_J204502"
        SqlState += ",tb1.J204503 as tb1_J204503"
        SqlState += ",tb1.J204504 as tb1_J204504"
        SqlState += ",tb1.J204505 as tb1_J204505"
        SqlState += ",tb1.J204506 as tb1_J204506"
        SqlState += ",tb1.J204507 as tb1_J204507"
        SqlState += ",tb1.J204508 as tb1_J204508"
        SqlState += ",tb1.J204509 as tb1_J204509"
        SqlState += ",tb1.J204510 as tb1_J204510"
        SqlState += ",tb1.J204511 as tb1_J204511"
        SqlState += ",tb1.J204512 as tb1_J204512"
        SqlState += ",tb1.J204513 as tb1_J204513"
        SqlState += ",tb1.J204514 as tb1_J204514"
        SqlState += ",tb1.J204515 as tb1_J204515"

        ' The alias tb1 is also what the correlated subquery below refers to in "TCD = tb1.TCD"
        ' and "HCD = tb1.HCD". Renaming the alias here means those two references must change with
        ' it.
        SqlState += " from JISY07001 as tb1"

        ' FiscalYear goes in between quotes, so NENDO is compared as text. TCD and HCD take
        ' PrefectureNumber and InsurerNumber unquoted, as numbers.
        SqlState += "  where tb1.NENDO =  '" & FiscalYear & "' "
        ' With PrefectureNumber 13, this line adds "and tb1.TCD = 13" to the statement. The extra
        ' " " & in front only adds spacing, which SQL ignores.
        SqlState += " " & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 is written into the SQL as a bare number, so the database itself picks the
        ' branch. 0 keeps only the row whose HCD equals InsurerNumber. 1 keeps every row whose
        ' insurer has SEL = 1 in 保険者マスタ. Any other value satisfies neither branch, so no row is
        ' selected and the method still returns True. Example: InsurerNumber 12 with gikbn1 1
        ' gives "((tb1.HCD = 12 and 1 = 0) or ((select SEL ...) = 1 and 1= 1))", where the first
        ' branch is always false. The subquery matches the master on both TCD and HCD of the same
        ' row. A row with no master entry gets NULL there, which never equals 1, so under gikbn1 =
        ' 1 that row is skipped.
        SqlState += " and " _
                  & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
                  & " or " _
                  & "( " _
                  & "(select SEL from 保険者マスタ where " _
                  & " TCD = tb1.TCD " _
                  & " and  HCD = tb1.HCD)" _
                  & "  = 1" _
                  & "  and   " & gikbn1.ToString & "= 1" _
                  & "))"
        ' The leading zeros are ignored: 001 and 299 are numeric literals, so HCD is compared as 1
        ' to 299 inclusive. This range also bounds the single-insurer case under gikbn1 = 0, so an
        ' InsurerNumber outside it selects nothing.
        SqlState += "  and  tb1.HCD between 001 and 299 "
        ' Likewise 01 is the number 1, and only rows with DIV = 1 are selected and cleared below.
        SqlState += " and  tb1.DIV = 01 "

        ' Only the query execution and the update loop sit inside this Try. An exception raised
        ' while the SELECT text above is being built is not caught here, so it reaches the caller
        ' without the "J06002更CL1 " prefix.
        Try


            ' If ExecuteSql2 throws, or its result is not an OdbcDataReader and CType fails,
            ' R_Reader stays Nothing. The Finally block checks for that before disposing.
            R_Reader = CType(_database.ExecuteSql2(SqlState), System.Data.Odbc.OdbcDataReader)

            ' sqlst is assigned afresh with "UPDATE JISY07001 SET " at the top of each pass.
            ' Nothing from the previous row's statement carries over into the next one.
            Dim sqlst As String

            ' With no matching rows nothing is updated, and the method still returns True.
            If R_Reader.HasRows = True Then
                ' Read moves to the next row and returns False once the rows run out, so the body
                ' runs exactly once per selected row. For example, three matching rows give three
                ' separate UPDATE statements, sent in the order the reader returns them.
                Do Until R_Reader.Read() = False

                    ' Only the 4001, 4101, 4401 and 4501 groups of each section are cleared. The
                    ' 4201, 4701 and 4801 groups are not in this SET list and keep their values.
                    sqlst = "UPDATE JISY07001 SET "
                    'J1/J2
                    sqlst += " J100101 = ''"
                    ' Every item after the first starts with a comma. A column added in front of
                    ' J100101 needs the comma moved onto the current first item.
                    sqlst += ",J100102 = ''"
                    ' Each text item has the form ",col = ''", where the two single quotes are an
                    ' empty SQL string literal, not NULL. Column names carry no tb1 prefix,
                    ' because this UPDATE names JISY07001 without an alias.
                    sqlst += ",J100103 = ''"
                    sqlst += ",J100104 = ''"
                    sqlst += ",J100105 = ''"
                    sqlst += ",J100106 = ''"
                    sqlst += ",J100107 = ''"
                    sqlst += ",J100108 = ''"
                    sqlst += ",J100109 = ''"
                    sqlst += ",J100110 = ''"
                    sqlst += ",J100111 = ''"
                    sqlst += ",J100112 = ''"
                    sqlst += ",J100113 = ''"
                    sqlst += ",J100114 = ''"
                    sqlst += ",J100115 = ''"

                    ' J1002xx is emptied here, 15 items from 02 in the group suffix 01 to 15.
                    sqlst += ",J100201 = ''"
                    sqlst += ",J100202 = ''"
                    sqlst += ",J100203 = ''"
                    sqlst += ",J100204 = ''"
                    sqlst += ",J100205 = ''"
                    sqlst += ",J100206 = ''"
                    sqlst += ",J100207 = ''"
                    sqlst += ",J100208 = ''"
                    sqlst += ",J100209 = ''"
                    sqlst += ",J100210 = ''"
                    sqlst += ",J100211 = ''"
                    sqlst += ",J100212 = ''"
                    sqlst += ",J100213 = ''"
                    sqlst += ",J100214 = ''"
                    sqlst += ",J100215 = ''"

                    ' J1003xx is emptied here. The J100 groups run in numeric order in both the
                    ' select list and this SET list.
                    sqlst += ",J100301 = ''"
                    sqlst += ",J100302 = ''"
                    sqlst += ",J100303 = ''"
                    sqlst += ",J100304 = ''"
                    sqlst += ",J100305 = ''"
                    sqlst += ",J100306 = ''"
                    sqlst += ",J100307 = ''"
                    sqlst += ",J100308 = ''"
                    sqlst += ",J100309 = ''"
                    sqlst += ",J100310 = ''"
                    sqlst += ",J100311 = ''"
                    sqlst += ",J100312 = ''"
                    sqlst += ",J100313 = ''"
                    sqlst += ",J100314 = ''"
                    sqlst += ",J100315 = ''"

                    ' J1004xx completes the 60 J100 text items. After this group the J104 part of
                    ' the J1 section begins.
                    sqlst += ",J100401 = ''"
                    sqlst += ",J100402 = ''"
                    sqlst += ",J100403 = ''"
                    sqlst += ",J100404 = ''"
                    sqlst += ",J100405 = ''"
                    sqlst += ",J100406 = ''"
                    sqlst += ",J100407 = ''"
                    sqlst += ",J100408 = ''"
                    sqlst += ",J100409 = ''"
                    sqlst += ",J100410 = ''"
                    sqlst += ",J100411 = ''"
                    sqlst += ",J100412 = ''"
                    sqlst += ",J100413 = ''"
                    sqlst += ",J100414 = ''"
                    sqlst += ",J100415 = ''"

                    'J4/J5
                    sqlst += ",J104001 = ''"
                    ' J1040xx also gets the empty string, even though it sits among the J104
                    ' groups, most of which are zeroed below.
                    sqlst += ",J104002 = ''"
                    sqlst += ",J104003 = ''"
                    sqlst += ",J104004 = ''"
                    sqlst += ",J104005 = ''"
                    sqlst += ",J104006 = ''"
                    sqlst += ",J104007 = ''"
                    sqlst += ",J104008 = ''"
                    sqlst += ",J104009 = ''"
                    sqlst += ",J104010 = ''"
                    sqlst += ",J104011 = ''"
                    sqlst += ",J104012 = ''"
                    sqlst += ",J104013 = ''"
                    sqlst += ",J104014 = ''"
                    sqlst += ",J104015 = ''"

                    ' Count fields take an unquoted 0, so ",J104101 =  " & 0 becomes ",J104101 =
                    ' 0". The text fields above are set to the empty string '' instead.
                    sqlst += ",J104101 =  " & 0
                    ' J1041xx is the first group written as a number. It has 15 items from 01 to
                    ' 15, each with the same ",col =  0" form.
                    sqlst += ",J104102 =  " & 0
                    sqlst += ",J104103 =  " & 0
                    sqlst += ",J104104 =  " & 0
                    sqlst += ",J104105 =  " & 0
                    sqlst += ",J104106 =  " & 0
                    sqlst += ",J104107 =  " & 0
                    sqlst += ",J104108 =  " & 0
                    sqlst += ",J104109 =  " & 0
                    sqlst += ",J104110 =  " & 0
                    sqlst += ",J104111 =  " & 0
                    sqlst += ",J104112 =  " & 0
                    sqlst += ",J104113 =  " & 0
                    sqlst += ",J104114 =  " & 0
                    sqlst += ",J104115 =  " & 0

                    ' The SET list jumps from J1041xx straight to J1044xx, and this group is set
                    ' to 0 as well.
                    sqlst += ",J104401 =  " & 0
                    sqlst += ",J104402 =  " & 0
                    sqlst += ",J104403 =  " & 0
                    sqlst += ",J104404 =  " & 0
                    sqlst += ",J104405 =  " & 0
                    sqlst += ",J104406 =  " & 0
                    sqlst += ",J104407 =  " & 0
                    sqlst += ",J104408 =  " & 0
                    sqlst += ",J104409 =  " & 0
                    sqlst += ",J104410 =  " & 0
                    sqlst += ",J104411 =  " & 0
                    sqlst += ",J104412 =  " & 0
                    sqlst += ",J104413 =  " & 0
                    sqlst += ",J104414 =  " & 0
                    sqlst += ",J104415 =  " & 0

                    ' J1045xx is the last zeroed J1 group. The J1 part of the statement ends here
                    ' with 120 assignments: 75 empty strings and 45 zeros.
                    sqlst += ",J104501 =  " & 0
                    sqlst += ",J104502 =  " & 0
                    sqlst += ",J104503 =  " & 0
                    sqlst += ",J104504 =  " & 0
                    sqlst += ",J104505 =  " & 0
                    sqlst += ",J104506 =  " & 0
                    sqlst += ",J104507 =  " & 0
                    sqlst += ",J104508 =  " & 0
                    sqlst += ",J104509 =  " & 0
                    sqlst += ",J104510 =  " & 0
                    sqlst += ",J104511 =  " & 0
                    sqlst += ",J104512 =  " & 0
                    sqlst += ",J104513 =  " & 0
                    sqlst += ",J104514 =  " & 0
                    sqlst += ",J104515 =  " & 0

                    '特定保健指導の実施状況
                    'J1/J2
                    sqlst += ",J200101 = ''"
                    ' The J2... section is cleared the same way as the J1... section above. Text
                    ' fields become '', count fields become 0, and the same groups are left
                    ' untouched.
                    sqlst += ",J200102 = ''"
                    ' The J2 items are written out separately from the J1 items, and nothing in
                    ' the code derives one list from the other. A column added to one section is
                    ' not added to the other section by itself.
                    sqlst += ",J200103 = ''"
                    sqlst += ",J200104 = ''"
                    sqlst += ",J200105 = ''"
                    sqlst += ",J200106 = ''"
                    sqlst += ",J200107 = ''"
                    sqlst += ",J200108 = ''"
                    sqlst += ",J200109 = ''"
                    sqlst += ",J200110 = ''"
                    sqlst += ",J200111 = ''"
                    sqlst += ",J200112 = ''"
                    sqlst += ",J200113 = ''"
                    sqlst += ",J200114 = ''"
                    sqlst += ",J200115 = ''"

                    ' J2002xx is emptied here, 15 items with the same suffixes as J1002xx.
                    sqlst += ",J200201 = ''"
                    sqlst += ",J200202 = ''"
                    sqlst += ",J200203 = ''"
                    sqlst += ",J200204 = ''"
                    sqlst += ",J200205 = ''"
                    sqlst += ",J200206 = ''"
                    sqlst += ",J200207 = ''"
                    sqlst += ",J200208 = ''"
                    sqlst += ",J200209 = ''"
                    sqlst += ",J200210 = ''"
                    sqlst += ",J200211 = ''"
                    sqlst += ",J200212 = ''"
                    sqlst += ",J200213 = ''"
                    sqlst += ",J200214 = ''"
                    sqlst += ",J200215 = ''"

                    ' J2003xx is emptied here, mirroring J1003xx.
                    sqlst += ",J200301 = ''"
                    sqlst += ",J200302 = ''"
                    sqlst += ",J200303 = ''"
                    sqlst += ",J200304 = ''"
                    sqlst += ",J200305 = ''"
                    sqlst += ",J200306 = ''"
                    sqlst += ",J200307 = ''"
                    sqlst += ",J200308 = ''"
                    sqlst += ",J200309 = ''"
                    sqlst += ",J200310 = ''"
                    sqlst += ",J200311 = ''"
                    sqlst += ",J200312 = ''"
                    sqlst += ",J200313 = ''"
                    sqlst += ",J200314 = ''"
                    sqlst += ",J200315 = ''"

                    ' J2004xx completes the 60 J200 text items of the J2 section.
                    sqlst += ",J200401 = ''"
                    sqlst += ",J200402 = ''"
                    sqlst += ",J200403 = ''"
                    sqlst += ",J200404 = ''"
                    sqlst += ",J200405 = ''"
                    sqlst += ",J200406 = ''"
                    sqlst += ",J200407 = ''"
                    sqlst += ",J200408 = ''"
                    sqlst += ",J200409 = ''"
                    sqlst += ",J200410 = ''"
                    sqlst += ",J200411 = ''"
                    sqlst += ",J200412 = ''"
                    sqlst += ",J200413 = ''"
                    sqlst += ",J200414 = ''"
                    sqlst += ",J200415 = ''"

                    'J4/J5
                    sqlst += ",J204001 = ''"
                    ' J2040xx is set to the empty string, matching J1040xx in the J1 section.
                    sqlst += ",J204002 = ''"
                    sqlst += ",J204003 = ''"
                    sqlst += ",J204004 = ''"
                    sqlst += ",J204005 = ''"
                    sqlst += ",J204006 = ''"
                    sqlst += ",J204007 = ''"
                    sqlst += ",J204008 = ''"
                    sqlst += ",J204009 = ''"
                    sqlst += ",J204010 = ''"
                    sqlst += ",J204011 = ''"
                    sqlst += ",J204012 = ''"
                    sqlst += ",J204013 = ''"
                    sqlst += ",J204014 = ''"
                    sqlst += ",J204015 = ''"

                    ' J2041xx is zeroed here, mirroring J1041xx.
                    sqlst += ",J204101 =  " & 0
                    sqlst += ",J204102 =  " & 0
                    sqlst += ",J204103 =  " & 0
                    sqlst += ",J204104 =  " & 0
                    sqlst += ",J204105 =  " & 0
                    sqlst += ",J204106 =  " & 0
                    sqlst += ",J204107 =  " & 0
                    sqlst += ",J204108 =  " & 0
                    sqlst += ",J204109 =  " & 0
                    sqlst += ",J204110 =  " & 0
                    sqlst += ",J204111 =  " & 0
                    sqlst += ",J204112 =  " & 0
                    sqlst += ",J204113 =  " & 0
                    sqlst += ",J204114 =  " & 0
                    sqlst += ",J204115 =  " & 0

                    ' J2044xx is zeroed. As in the J1 section, the list skips from J2041xx to
                    ' J2044xx, so J2042xx, J2047xx and J2048xx have no items.
                    sqlst += ",J204401 =  " & 0
                    sqlst += ",J204402 =  " & 0
                    sqlst += ",J204403 =  " & 0
                    sqlst += ",J204404 =  " & 0
                    sqlst += ",J204405 =  " & 0
                    sqlst += ",J204406 =  " & 0
                    sqlst += ",J204407 =  " & 0
                    sqlst += ",J204408 =  " & 0
                    sqlst += ",J204409 =  " & 0
                    sqlst += ",J204410 =  " & 0
                    sqlst += ",J204411 =  " & 0
                    sqlst += ",J204412 =  " & 0
                    sqlst += ",J204413 =  " & 0
                    sqlst += ",J204414 =  " & 0
                    sqlst += ",J204415 =  " & 0

                    ' J2045xx is the last SET group. Each row's statement then holds 240
                    ' assignments, 120 per section, followed by the WHERE on PKSEQ. For three rows
                    ' the loop sends three statements that clear 720 column values in total.
                    sqlst += ",J204501 =  " & 0
                    sqlst += ",J204502 =  " & 0
                    sqlst += ",J204503 =  " & 0
                    sqlst += ",J204504 =  " & 0
                    sqlst += ",J204505 =  " & 0
                    sqlst += ",J204506 =  " & 0
                    sqlst += ",J204507 =  " & 0
                    sqlst += ",J204508 =  " & 0
                    sqlst += ",J204509 =  " & 0
                    sqlst += ",J204510 =  " & 0
                    sqlst += ",J204511 =  " & 0
                    sqlst += ",J204512 =  " & 0
                    sqlst += ",J204513 =  " & 0
                    sqlst += ",J204514 =  " & 0
                    sqlst += ",J204515 =  " & 0

                    ' PKSEQ is the only condition in the WHERE, so each statement is aimed at the
                    ' row just read. The name "tb1_PKSEQ" must match the alias in the select list,
                    ' or OdbcDataReader.Item throws IndexOutOfRangeException.
                    sqlst += " where PKSEQ = " & R_Reader.Item("tb1_PKSEQ") & ";"
                    ' Each row gets its own UPDATE, issued while the reader is still open. If one
                    ' statement fails, the loop stops and the exception reaches the caller. Rows
                    ' updated earlier in the loop stay cleared, because nothing in this method
                    ' restores them.
                    _database.ExecuteSql(sqlst)

                Loop
            End If

            ' Reached only after the loop ends without an error, whether or not any row was
            ' updated.
            J06002更CL1 = True
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' InnerException so the ODBC error and its stack trace are not lost.
            Throw New Exception("J06002更CL1 " + ex.Message, ex)

        Finally
            ' Runs on success and on failure, so the reader is released even when an UPDATE inside
            ' the loop throws.
            If R_Reader IsNot Nothing Then
                ' Dispose closes the reader and releases its result set. When the Catch has thrown
                ' its wrapping exception, this still runs first, and the new exception then
                ' reaches the caller.
                R_Reader.Dispose()
            End If

        End Try

    End Function
End Class

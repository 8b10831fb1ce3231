' Clears a fixed set of J-prefixed columns in table JISY07001 for one fiscal year and prefecture
' number, covering either the single insurer in InsurerNumber or every insurer whose row in 保険者マスタ
' has SEL = 1. The one method runs in two phases: a SELECT collects the matching rows, and then
' one UPDATE per row empties the text columns and zeroes the numeric ones, addressing each row by
' its PKSEQ key. The class members FiscalYear, PrefectureNumber, InsurerNumber and _database are
' read directly, so they must be set before the call. The reader is disposed in all cases, and any
' failure is rethrown with the method name at the front of the message.
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.Script
Imports System.Web.Script.Serialization

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' The gikbn1 argument picks the scope. A value of 0 targets only InsurerNumber, a value of 1
    ''' targets all insurers flagged SEL = 1 in 保険者マスタ, and any other value matches no row. The
    ''' result is True once every matching row has been updated, including when no row matched.
    ''' Every failure surfaces as an exception rather than as a False result.
    ''' </summary>
    Public Function J06001更CL1(ByVal gikbn1 As Integer) As Boolean
        ' Holds the SELECT statement, built up piece by piece. Its WHERE clause embeds the class
        ' members and gikbn1 directly as text.
        Dim MySqlString As String
        ' Starts as Nothing so that the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader that needs disposing.
        Dim MySqler2 As OdbcDataReader = Nothing
        ' Holds the UPDATE statement for the current row. It is rebuilt from scratch on every loop
        ' pass because only the PKSEQ at its end differs between rows.
        Dim HokCode As String

        ' Default result. Every normal exit passes through the True assignment after the loop, and
        ' every failure throws, so a caller never actually receives this False.
        J06001更CL1 = False
 
        ' Every column is aliased with a tb1_ prefix. Only tb1_PKSEQ is read back below; the other
        ' columns are fetched but not inspected.
        MySqlString = "select "
        ' PKSEQ is the key that each UPDATE uses in its WHERE clause to address exactly the row
        ' returned here.
        MySqlString &= " tb1.PKSEQ as tb1_PKSEQ"
        MySqlString &= ",tb1.NENDO as tb1_NENDO"
        MySqlString &= ",tb1.TUKI as tb1_TUKI"
        MySqlString &= ",tb1.TCD as tb1_TCD"
        MySqlString &= ",tb1.HCD as tb1_HCD"
        MySqlString &= ",tb1.DIV as tb1_DIV"
        MySqlString &= ",tb1.CHKKEY as tb1_CHKKEY"
        ' The J1 columns come in groups of fifteen, suffixes 01 to 15. The groups are 1001, 1002,
        ' 1003, 1004, 1040, 1041, 1042, 1047, 1048, 1044 and 1045, in that order.
        MySqlString &= ",tb1.J100101 as tb1_J100101"
        MySqlString &= ",tb1.J100102 as tb1_J100102"
        MySqlString &= ",tb1.J100103 as tb1_J100103"
        MySqlString &= ",tb1.J100104 as tb1_J100104"
        MySqlString &= ",tb1.J100105 as tb1_J100105"
        MySqlString &= ",tb1.J100106 as tb1_J100106"
        MySqlString &= ",tb1.J100107 as tb1_J100107"
        MySqlString &= ",tb1.J100108 as tb1_J100108"
        MySqlString &= ",tb1.J100109 as tb1_J100109"
        MySqlString &= ",tb1.J100110 as tb1_J100110"
        MySqlString &= ",tb1.J100111 as tb1_J100111"
        MySqlString &= ",tb1.J100112 as tb1_J100112"
        MySqlString &= ",tb1.J100113 as tb1_J100113"
        MySqlString &= ",tb1.J100114 as tb1_J100114"
        MySqlString &= ",tb1.J100115 as tb1_J100115"
        MySqlString &= ",tb1.J100201 as tb1_J100201"
        MySqlString &= ",tb1.J100202 as tb1_J100202"
        MySqlString &= ",tb1.J100203 as tb1_J100203"
        MySqlString &= ",tb1.J100204 as tb1_J100204"
        MySqlString &= ",tb1.J100205 as tb1_J100205"
        MySqlString &= ",tb1.J100206 as tb1_J100206"
        MySqlString &= ",tb1.J100207 as tb1_J100207"
        MySqlString &= ",tb1.J100208 as tb1_J100208"
        MySqlString &= ",tb1.J100209 as tb1_J100209"
        MySqlString &= ",tb1.J100210 as tb1_J100210"
        MySqlString &= ",tb1.J100211 as tb1_J100211"
        MySqlString &= ",tb1.J100212 as tb1_J100212"
        MySqlString &= ",tb1.J100213 as tb1_J100213"
        MySqlString &= ",tb1.J100214 as tb1_J100214"
        MySqlString &= ",tb1.J100215 as tb1_J100215"
        MySqlString &= ",tb1.J100301 as tb1_J100301"
        MySqlString &= ",tb1.J100302 as tb1_J100302"
        MySqlString &= ",tb1.J100303 as tb1_J100303"
        MySqlString &= ",tb1.J100304 as tb1_J100304"
        MySqlString &= ",tb1.J100305 as tb1_J100305"
        MySqlString &= ",tb1.J100306 as tb1_J100306"
        MySqlString &= ",tb1.J100307 as tb1_J100307"
        MySqlString &= ",tb1.J100308 as tb1_J100308"
        MySqlString &= ",tb1.J100309 as tb1_J100309"
        MySqlString &= ",tb1.J100310 as tb1_J100310"
        MySqlString &= ",tb1.J100311 as tb1_J100311"
        MySqlString &= ",tb1.J100312 as tb1_J100312"
        MySqlString &= ",tb1.J100313 as tb1_J100313"
        MySqlString &= ",tb1.J100314 as tb1_J100314"
        MySqlString &= ",tb1.J100315 as tb1_J100315"
        MySqlString &= ",tb1.J100401 as tb1_J100401"
        MySqlString &= ",tb1.J100402 as tb1_J100402"
        MySqlString &= ",tb1.J100403 as tb1_J100403"
        MySqlString &= ",tb1.J100404 as tb1_J100404"
        MySqlString &= ",tb1.J100405 as tb1_J100405"
        MySqlString &= ",tb1.J100406 as tb1_J100406"
        MySqlString &= ",tb1.J100407 as tb1_J100407"
        MySqlString &= ",tb1.J100408 as tb1_J100408"
        MySqlString &= ",tb1.J100409 as tb1_J100409"
        MySqlString &= ",tb1.J100410 as tb1_J100410"
        MySqlString &= ",tb1.J100411 as tb1_J100411"
        MySqlString &= ",tb1.J100412 as tb1_J100412"
        MySqlString &= ",tb1.J100413 as tb1_J100413"
        MySqlString &= ",tb1.J100414 as tb1_J100414"
        MySqlString &= ",tb1.J100415 as tb1_J100415"
        ' The J1040 group is reset to '' in the UPDATE, like the 1001 to 1004 groups above.
        MySqlString &= ",tb1.J104001 as tb1_J104001"
        MySqlString &= ",tb1.J104002 as tb1_J104002"
        MySqlString &= ",tb1.J104003 as tb1_J104003"
        MySqlString &= ",tb1.J104004 as tb1_J104004"
        MySqlString &= ",tb1.J104005 as tb1_J104005"
        MySqlString &= ",tb1.J104006 as tb1_J104006"
        MySqlString &= ",tb1.J104007 as tb1_J104007"
        MySqlString &= ",tb1.J104008 as tb1_J104008"
        MySqlString &= ",tb1.J104009 as tb1_J104009"
        MySqlString &= ",tb1.J104010 as tb1_J104010"
        MySqlString &= ",tb1.J104011 as tb1_J104011"
        MySqlString &= ",tb1.J104012 as tb1_J104012"
        MySqlString &= ",tb1.J104013 as tb1_J104013"
        MySqlString &= ",tb1.J104014 as tb1_J104014"
        MySqlString &= ",tb1.J104015 as tb1_J104015"
        ' The J1041 group is reset to the number 0 rather than to an empty string.
        MySqlString &= ",tb1.J104101 as tb1_J104101"
        MySqlString &= ",tb1.J104102 as tb1_J104102"
        MySqlString &= ",tb1.J104103 as tb1_J104103"
        MySqlString &= ",tb1.J104104 as tb1_J104104"
        MySqlString &= ",tb1.J104105 as tb1_J104105"
        MySqlString &= ",tb1.J104106 as tb1_J104106"
        MySqlString &= ",tb1.J104107 as tb1_J104107"
        MySqlString &= ",tb1.J104108 as tb1_J104108"
        MySqlString &= ",tb1.J104109 as tb1_J104109"
        MySqlString &= ",tb1.J104110 as tb1_J104110"
        MySqlString &= ",tb1.J104111 as tb1_J104111"
        MySqlString &= ",tb1.J104112 as tb1_J104112"
        MySqlString &= ",tb1.J104113 as tb1_J104113"
        MySqlString &= ",tb1.J104114 as tb1_J104114"
        MySqlString &= ",tb1.J104115 as tb1_J104115"
        ' The J1042 group is selected but is absent from the UPDATE's SET list, so its values stay
        ' as they are.
        MySqlString &= ",tb1.J104201 as tb1_J104201"
        MySqlString &= ",tb1.J104202 as tb1_J104202"
        MySqlString &= ",tb1.J104203 as tb1_J104203"
        MySqlString &= ",tb1.J104204 as tb1_J104204"
        MySqlString &= ",tb1.J104205 as tb1_J104205"
        MySqlString &= ",tb1.J104206 as tb1_J104206"
        MySqlString &= ",tb1.J104207 as tb1_J104207"
        MySqlString &= ",tb1.J104208 as tb1_J104208"
        MySqlString &= ",tb1.J104209 as tb1_J104209"
        MySqlString &= ",tb1.J104210 as tb1_J104210"
        MySqlString &= ",tb1.J104211 as tb1_J104211"
        MySqlString &= ",tb1.J104212 as tb1_J104212"
        MySqlString &= ",tb1.J104213 as tb1_J104213"
        MySqlString &= ",tb1.J104214 as tb1_J104214"
        MySqlString &= ",tb1.J104215 as tb1_J104215"
        ' The J1047 group is also absent from the SET list and keeps its stored values.
        MySqlString &= ",tb1.J104701 as tb1_J104701"
        MySqlString &= ",tb1.J104702 as tb1_J104702"
        MySqlString &= ",tb1.J104703 as tb1_J104703"
        MySqlString &= ",tb1.J104704 as tb1_J104704"
        MySqlString &= ",tb1.J104705 as tb1_J104705"
        MySqlString &= ",tb1.J104706 as tb1_J104706"
        MySqlString &= ",tb1.J104707 as tb1_J104707"
        MySqlString &= ",tb1.J104708 as tb1_J104708"
        MySqlString &= ",tb1.J104709 as tb1_J104709"
        MySqlString &= ",tb1.J104710 as tb1_J104710"
        MySqlString &= ",tb1.J104711 as tb1_J104711"
        MySqlString &= ",tb1.J104712 as tb1_J104712"
        MySqlString &= ",tb1.J104713 as tb1_J104713"
        MySqlString &= ",tb1.J104714 as tb1_J104714"
        MySqlString &= ",tb1.J104715 as tb1_J104715"
        ' The J1048 group is likewise absent from the SET list and is left unchanged.
        MySqlString &= ",tb1.J104801 as tb1_J104801"
        MySqlString &= ",tb1.J104802 as tb1_J104802"
        MySqlString &= ",tb1.J104803 as tb1_J104803"
        MySqlString &= ",tb1.J104804 as tb1_J104804"
        MySqlString &= ",tb1.J104805 as tb1_J104805"
        MySqlString &= ",tb1.J104806 as tb1_J104806"
        MySqlString &= ",tb1.J104807 as tb1_J104807"
        MySqlString &= ",tb1.J104808 as tb1_J104808"
        MySqlString &= ",tb1.J104809 as tb1_J104809"
        MySqlString &= ",tb1.J104810 as tb1_J104810"
        MySqlString &= ",tb1.J104811 as tb1_J104811"
        MySqlString &= ",tb1.J104812 as tb1_J104812"
        MySqlString &= ",tb1.J104813 as tb1_J104813"
        MySqlString &= ",tb1.J104814 as tb1_J104814"
        MySqlString &= ",tb1.J104815 as tb1_J104815"
        ' The J1044 group is set to 0 in the UPDATE.
        MySqlString &= ",tb1.J104401 as tb1_J104401"
        MySqlString &= ",tb1.J104402 as tb1_J104402"
        MySqlString &= ",tb1.J104403 as tb1_J104403"
        MySqlString &= ",tb1.J104404 as tb1_J104404"
        MySqlString &= ",tb1.J104405 as tb1_J104405"
        MySqlString &= ",tb1.J104406 as tb1_J104406"
        MySqlString &= ",tb1.J104407 as tb1_J104407"
        MySqlString &= ",tb1.J104408 as tb1_J104408"
        MySqlString &= ",tb1.J104409 as tb1_J104409"
        MySqlString &= ",tb1.J104410 as tb1_J104410"
        MySqlString &= ",tb1.J104411 as tb1_J104411"
        MySqlString &= ",tb1.J104412 as tb1_J104412"
        MySqlString &= ",tb1.J104413 as tb1_J104413"
        MySqlString &= ",tb1.J104414 as tb1_J104414"
        MySqlString &= ",tb1.J104415 as tb1_J104415"
        ' The J1045 group is set to 0 in the UPDATE, together with 1041 and 1044.
        MySqlString &= ",tb1.J104501 as tb1_J104501"
        MySqlString &= ",tb1.J104502 as tb1_J104502"
        MySqlString &= ",tb1.J104503 as tb1_J104503"
        MySqlString &= ",tb1.J104504 as tb1_J104504"
        MySqlString &= ",tb1.J104505 as tb1_J104505"
        MySqlString &= ",tb1.J104506 as tb1_J104506"
        MySqlString &= ",tb1.J104507 as tb1_J104507"
        MySqlString &= ",tb1.J104508 as tb1_J104508"
        MySqlString &= ",tb1.J104509 as tb1_J104509"
        MySqlString &= ",tb1.J104510 as tb1_J104510"
        MySqlString &= ",tb1.J104511 as tb1_J104511"
        MySqlString &= ",tb1.J104512 as tb1_J104512"
        MySqlString &= ",tb1.J104513 as tb1_J104513"
        MySqlString &= ",tb1.J104514 as tb1_J104514"
        MySqlString &= ",tb1.J104515 as tb1_J104515"
        ' The J2 columns repeat the J1 layout exactly: 2001 to 2004, 2040, 2041, 2042, 2047, 2048,
        ' 2044 and 2045, each with suffixes 01 to 15. The UPDATE treats them the same way as their
        ' J1 counterparts.
        MySqlString &= ",tb1.J200101 as tb1_J200101"
        MySqlString &= ",tb1.J200102 as tb1_J200102"
        MySqlString &= ",tb1.J200103 as tb1_J200103"
        MySqlString &= ",tb1.J200104 as tb1_J200104"
        MySqlString &= ",tb1.J200105 as tb1_J200105"
        MySqlString &= ",tb1.J200106 as tb1_J200106"
        MySqlString &= ",tb1.J200107 as tb1_J200107"
        MySqlString &= ",tb1.J200108 as tb1_J200108"
        MySqlString &= ",tb1.J200109 as tb1_J200109"
        MySqlString &= ",tb1.J200110 as tb1_J200110"
        MySqlString &= ",tb1.J200111 as tb1_J200111"
        MySqlString &= ",tb1.J200112 as tb1_J200112"
        MySqlString &= ",tb1.J200113 as tb1_J200113"
        MySqlString &= ",tb1.J200114 as tb1_J200114"
        MySqlString &= ",tb1.J200115 as tb1_J200115"
        MySqlString &= ",tb1.J200201 as tb1_J200201"
        MySqlString &= ",tb1.J200202 as tb1_J200202"
        MySqlString &= ",tb1.J200203 as tb1_J200203"
        MySqlString &= ",tb1.J200204 as tb1_J200204"
        MySqlString &= ",tb1.J200205 as tb1_J200205"
        MySqlString &= ",tb1.J200206 as tb1_J200206"
        MySqlString &= ",tb1.J200207 as tb1_J200207"
        MySqlString &= ",tb1.J200208 as tb1_J200208"
        MySqlString &= ",tb1.J200209 as tb1_J200209"
        MySqlString &= ",tb1.J200210 as tb1_J200210"
        MySqlString &= ",tb1.J200211 as tb1_J200211"
        MySqlString &= ",tb1.J200212 as tb1_J200212"
        MySqlString &= ",tb1.J200213 as tb1_J200213"
        MySqlString &= ",tb1.J200214 as tb1_J200214"
        MySqlString &= ",tb1.J200215 as tb1_J200215"
        MySqlString &= ",tb1.J200301 as tb1_J200301"
        MySqlString &= ",tb1.J200302 as tb1_J200302"
        MySqlString &= ",tb1.J200303 as tb1_J200303"
        MySqlString &= ",tb1.J200304 as tb1_J200304"
        MySqlString &= ",tb1.J200305 as tb1_J200305"
        MySqlString &= ",tb1.J200306 as tb1_J200306"
        MySqlString &= ",tb1.J200307 as tb1_J200307"
        MySqlString &= ",tb1.J200308 as tb1_J200308"
        MySqlString &= ",tb1.J200309 as tb1_J200309"
        MySqlString &= ",tb1.J200310 as tb1_J200310"
        MySqlString &= ",tb1.J200311 as tb1_J200311"
        MySqlString &= ",tb1.J200312 as tb1_J200312"
        MySqlString &= ",tb1.J200313 as tb1_J200313"
        MySqlString &= ",tb1.J200314 as tb1_J200314"
        MySqlString &= ",tb1.J200315 as tb1_J200315"
        MySqlString &= ",tb1.J200401 as tb1_J200401"
        MySqlString &= ",tb1.J200402 as tb1_J200402"
        MySqlString &= ",tb1.J200403 as tb1_J200403"
        MySqlString &= ",tb1.J200404 as tb1_J200404"
        MySqlString &= ",tb1.J200405 as tb1_J200405"
        MySqlString &= ",tb1.J200406 as tb1_J200406"
        MySqlString &= ",tb1.J200407 as tb1_J200407"
        MySqlString &= ",tb1.J200408 as tb1_J200408"
        MySqlString &= ",tb1.J200409 as tb1_J200409"
        MySqlString &= ",tb1.J200410 as tb1_J200410"
        MySqlString &= ",tb1.J200411 as tb1_J200411"
        MySqlString &= ",tb1.J200412 as tb1_J200412"
        MySqlString &= ",tb1.J200413 as tb1_J200413"
        MySqlString &= ",tb1.J200414 as tb1_J200414"
        MySqlString &= ",tb1.J200415 as tb1_J200415"
        ' The J2040 group is reset to ''.
        MySqlString &= ",tb1.J204001 as tb1_J204001"
        MySqlString &= ",tb1.J204002 as tb1_J204002"
        MySqlString &= ",tb1.J204003 as tb1_J204003"
        MySqlString &= ",tb1.J204004 as tb1_J204004"
        MySqlString &= ",tb1.J204005 as tb1_J204005"
        MySqlString &= ",tb1.J204006 as tb1_J204006"
        MySqlString &= ",tb1.J204007 as tb1_J204007"
        MySqlString &= ",tb1.J204008 as tb1_J204008"
        MySqlString &= ",tb1.J204009 as tb1_J204009"
        MySqlString &= ",tb1.J204010 as tb1_J204010"
        MySqlString &= ",tb1.J204011 as tb1_J204011"
        MySqlString &= ",tb1.J204012 as tb1_J204012"
        MySqlString &= ",tb1.J204013 as tb1_J204013"
        MySqlString &= ",tb1.J204014 as tb1_J204014"
        MySqlString &= ",tb1.J204015 as tb1_J204015"
        ' The J2041 group is reset to 0.
        MySqlString &= ",tb1.J204101 as tb1_J204101"
        MySqlString &= ",tb1.J204102 as tb1_J204102"
        MySqlString &= ",tb1.J204103 as tb1_J204103"
        MySqlString &= ",tb1.J204104 as tb1_J204104"
        MySqlString &= ",tb1.J204105 as tb1_J204105"
        MySqlString &= ",tb1.J204106 as tb1_J204106"
        MySqlString &= ",tb1.J204107 as tb1_J204107"
        MySqlString &= ",tb1.J204108 as tb1_J204108"
        MySqlString &= ",tb1.J204109 as tb1_J204109"
        MySqlString &= ",tb1.J204110 as tb1_J204110"
        MySqlString &= ",tb1.J204111 as tb1_J204111"
        MySqlString &= ",tb1.J204112 as tb1_J204112"
        MySqlString &= ",tb1.J204113 as tb1_J204113"
        MySqlString &= ",tb1.J204114 as tb1_J204114"
        MySqlString &= ",tb1.J204115 as tb1_J204115"
        ' The J2042 group is not in the SET list and keeps its values.
        MySqlString &= ",tb1.J204201 as tb1_J204201"
        MySqlString &= ",tb1.J204202 as tb1_J204202"
        MySqlString &= ",tb1.J204203 as tb1_J204203"
        MySqlString &= ",tb1.J204204 as tb1_J204204"
        MySqlString &= ",tb1.J204205 as tb1_J204205"
        MySqlString &= ",tb1.J204206 as tb1_J204206"
        MySqlString &= ",tb1.J204207 as tb1_J204207"
        MySqlString &= ",tb1.J204208 as tb1_J204208"
        MySqlString &= ",tb1.J204209 as tb1_J204209"
        MySqlString &= ",tb1.J204210 as tb1_J204210"
        MySqlString &= ",tb1.J204211 as tb1_J204211"
        MySqlString &= ",tb1.J204212 as tb1_J204212"
        MySqlString &= ",tb1.J204213 as tb1_J204213"
        MySqlString &= ",tb1.J204214 as tb1_J204214"
        MySqlString &= ",tb1.J204215 as tb1_J204215"
        ' The J2047 group is not in the SET list and keeps its values.
        MySqlString &= ",tb1.J204701 as tb1_J204701"
        MySqlString &= ",tb1.J204702 as tb1_J204702"
        MySqlString &= ",tb1.J204703 as tb1_J204703"
        MySqlString &= ",tb1.J204704 as tb1_J204704"
        MySqlString &= ",tb1.J204705 as tb1_J204705"
        MySqlString &= ",tb1.J204706 as tb1_J204706"
        MySqlString &= ",tb1.J204707 as tb1_J204707"
        MySqlString &= ",tb1.J204708 as tb1_J204708"
        MySqlString &= ",tb1.J204709 as tb1_J204709"
        MySqlString &= ",tb1.J204710 as tb1_J204710"
        MySqlString &= ",tb1.J204711 as tb1_J204711"
        MySqlString &= ",tb1.J204712 as tb1_J204712"
        MySqlString &= ",tb1.J204713 as tb1_J204713"
        MySqlString &= ",tb1.J204714 as tb1_J204714"
        MySqlString &= ",tb1.J204715 as tb1_J204715"
        ' The J2048 group is not in the SET list and keeps its values.
        MySqlString &= ",tb1.J204801 as tb1_J204801"
        MySqlString &= ",tb1.J204802 as tb1_J204802"
        MySqlString &= ",tb1.J204803 as tb1_J204803"
        MySqlString &= ",tb1.J204804 as tb1_J204804"
        MySqlString &= ",tb1.J204805 as tb1_J204805"
        MySqlString &= ",tb1.J204806 as tb1_J204806"
        MySqlString &= ",tb1.J204807 as tb1_J204807"
        MySqlString &= ",tb1.J204808 as tb1_J204808"
        MySqlString &= ",tb1.J204809 as tb1_J204809"
        MySqlString &= ",tb1.J204810 as tb1_J204810"
        MySqlString &= ",tb1.J204811 as tb1_J204811"
        MySqlString &= ",tb1.J204812 as tb1_J204812"
        MySqlString &= ",tb1.J204813 as tb1_J204813"
        MySqlString &= ",tb1.J204814 as tb1_J204814"
        MySqlString &= ",tb1.J204815 as tb1_J204815"
        ' The J2044 group is reset to 0.
        MySqlString &= ",tb1.J204401 as tb1_J204401"
        MySqlString &= ",tb1.J204402 as tb1_J204402"
        MySqlString &= ",tb1.J204403 as tb1_J204403"
        MySqlString &= ",tb1.J204404 as tb1_J204404"
        MySqlString &= ",tb1.J204405 as tb1_J204405"
        MySqlString &= ",tb1.J204406 as tb1_J204406"
        MySqlString &= ",tb1.J204407 as tb1_J204407"
        MySqlString &= ",tb1.J204408 as tb1_J204408"
        MySqlString &= ",tb1.J204409 as tb1_J204409"
        MySqlString &= ",tb1.J204410 as tb1_J204410"
        MySqlString &= ",tb1.J204411 as tb1_J204411"
        MySqlString &= ",tb1.J204412 as tb1_J204412"
        MySqlString &= ",tb1.J204413 as tb1_J204413"
        MySqlString &= ",tb1.J204414 as tb1_J204414"
        MySqlString &= ",tb1.J204415 as tb1_J204415"
        ' The J2045 group is reset to 0.
        MySqlString &= ",tb1.J204501 as tb1_J204501"
        MySqlString &= ",tb1.J204502 as tb1_J204502"
        MySqlString &= ",tb1.J204503 as tb1_J204503"
        MySqlString &= ",tb1.J204504 as tb1_J204504"
        MySqlString &= ",tb1.J204505 as tb1_J204505"
        MySqlString &= ",tb1.J204506 as tb1_J204506"
        MySqlString &= ",tb1.J204507 as tb1_J204507"
        MySqlString &= ",tb1.J204508 as tb1_J204508"
        MySqlString &= ",tb1.J204509 as tb1_J204509"
        MySqlString &= ",tb1.J204510 as tb1_J204510"
        MySqlString &= ",tb1.J204511 as tb1_J204511"
        MySqlString &= ",tb1.J204512 as tb1_J204512"
        MySqlString &= ",tb1.J204513 as tb1_J204513"
        MySqlString &= ",tb1.J204514 as tb1_J204514"
        MySqlString &= ",tb1.J204515 as tb1_J204515"
        ' Rows are read from and written back to the same table, JISY07001.
        MySqlString &= " from JISY07001 as tb1"
        ' NENDO is compared as quoted text, while TCD and HCD are compared as unquoted numbers.
        ' The literal gikbn1 switches between the two OR branches. Take InsurerNumber 12. With
        ' gikbn1 = 0 the clause reads "(tb1.HCD = 12 and 0 = 0) or (... and 0= 1)", so only HCD 12
        ' matches. With gikbn1 = 1 it reads "(tb1.HCD = 12 and 1 = 0) or (SEL = 1 and 1= 1)", so
        ' every HCD whose master row has SEL 1 matches. If no master row exists, the subquery
        ' yields NULL, the comparison is not true, and that row is excluded. The literals 001 and
        ' 299 are numeric, so HCD must lie in 1 to 299; with gikbn1 = 0, an InsurerNumber outside
        ' that range matches nothing. DIV = 00 means DIV must equal 0.
        MySqlString &= "  where tb1.NENDO =  '" & FiscalYear & "' " _
                    & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " _
                    & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " _
                    & "" & gikbn1.ToString & " = 0) " _
                    & "or " _
                    & "( (select SEL from 保険者マスタ where " _
                    & " TCD = tb1.TCD " _
                    & " and " _
                    & " HCD = tb1.HCD)  = 1 " _
                    & " and   " _
                    & "" & gikbn1.ToString & "= 1)) " _
                    & " and " _
                    & " tb1.HCD " _
                    & "between 001 and 299 " _
                    & " and " _
                    & " tb1.DIV = 00 "

        ' All database work sits inside one Try, so a failure in the SELECT or in any UPDATE takes
        ' the same Catch path.
        Try
            ' ExecuteSql2 returns a data reader over the selected rows. If it throws, MySqler2
            ' stays Nothing.
            MySqler2 = _database.ExecuteSql2(MySqlString)
            ' With no matching rows the loop is skipped entirely and the method still reports
            ' True, leaving the table untouched.
            If MySqler2.HasRows Then
                ' One UPDATE is issued per row read. These UPDATEs run while this reader is still
                ' open.
                While MySqler2.Read()
                    ' The statement changes only the columns listed below. NENDO, TUKI, TCD, HCD,
                    ' DIV and CHKKEY are never written.
                    HokCode = "UPDATE JISY07001 SET "

                    ' The J1001 to J1004 and J1040 groups are set to the empty string '', not to
                    ' NULL.
                    HokCode &= " J100101 = ''"
                    HokCode &= ",J100102 = ''"
                    HokCode &= ",J100103 = ''"
                    HokCode &= ",J100104 = ''"
                    HokCode &= ",J100105 = ''"
                    HokCode &= ",J100106 = ''"
                    HokCode &= ",J100107 = ''"
                    HokCode &= ",J100108 = ''"
                    HokCode &= ",J100109 = ''"
                    HokCode &= ",J100110 = ''"
                    HokCode &= ",J100111 = ''"
                    HokCode &= ",J100112 = ''"
                    HokCode &= ",J100113 = ''"
                    HokCode &= ",J100114 = ''"
                    HokCode &= ",J100115 = ''"
                    HokCode &= ",J100201 = ''"
                    HokCode &= ",J100202 = ''"
                    HokCode &= ",J100203 = ''"
                    HokCode &= ",J100204 = ''"
                    HokCode &= ",J100205 = ''"
                    HokCode &= ",J100206 = ''"
                    HokCode &= ",J100207 = ''"
                    HokCode &= ",J100208 = ''"
                    HokCode &= ",J100209 = ''"
                    HokCode &= ",J100210 = ''"
                    HokCode &= ",J100211 = ''"
                    HokCode &= ",J100212 = ''"
                    HokCode &= ",J100213 = ''"
                    HokCode &= ",J100214 = ''"
                    HokCode &= ",J100215 = ''"
                    HokCode &= ",J100301 = ''"
                    HokCode &= ",J100302 = ''"
                    HokCode &= ",J100303 = ''"
                    HokCode &= ",J100304 = ''"
                    HokCode &= ",J100305 = ''"
                    HokCode &= ",J100306 = ''"
                    HokCode &= ",J100307 = ''"
                    HokCode &= ",J100308 = ''"
                    HokCode &= ",J100309 = ''"
                    HokCode &= ",J100310 = ''"
                    HokCode &= ",J100311 = ''"
                    HokCode &= ",J100312 = ''"
                    HokCode &= ",J100313 = ''"
                    HokCode &= ",J100314 = ''"
                    HokCode &= ",J100315 = ''"
                    HokCode &= ",J100401 = ''"
                    HokCode &= ",J100402 = ''"
                    HokCode &= ",J100403 = ''"
                    HokCode &= ",J100404 = ''"
                    HokCode &= ",J100405 = ''"
                    HokCode &= ",J100406 = ''"
                    HokCode &= ",J100407 = ''"
                    HokCode &= ",J100408 = ''"
                    HokCode &= ",J100409 = ''"
                    HokCode &= ",J100410 = ''"
                    HokCode &= ",J100411 = ''"
                    HokCode &= ",J100412 = ''"
                    HokCode &= ",J100413 = ''"
                    HokCode &= ",J100414 = ''"
                    HokCode &= ",J100415 = ''"
                    HokCode &= ",J104001 = ''"
                    HokCode &= ",J104002 = ''"
                    HokCode &= ",J104003 = ''"
                    HokCode &= ",J104004 = ''"
                    HokCode &= ",J104005 = ''"
                    HokCode &= ",J104006 = ''"
                    HokCode &= ",J104007 = ''"
                    HokCode &= ",J104008 = ''"
                    HokCode &= ",J104009 = ''"
                    HokCode &= ",J104010 = ''"
                    HokCode &= ",J104011 = ''"
                    HokCode &= ",J104012 = ''"
                    HokCode &= ",J104013 = ''"
                    HokCode &= ",J104014 = ''"
                    HokCode &= ",J104015 = ''"
                    ' The expression " & 0" concatenates the digit into the text, so each of these
                    ' clauses reads, for example, ",J104101 =  0": a numeric zero with no quotes.
                    ' This differs from the '' used for the text groups.
                    HokCode &= ",J104101 =  " & 0
                    HokCode &= ",J104102 =  " & 0
                    HokCode &= ",J104103 =  " & 0
                    HokCode &= ",J104104 =  " & 0
                    HokCode &= ",J104105 =  " & 0
                    HokCode &= ",J104106 =  " & 0
                    HokCode &= ",J104107 =  " & 0
                    HokCode &= ",J104108 =  " & 0
                    HokCode &= ",J104109 =  " & 0
                    HokCode &= ",J104110 =  " & 0
                    HokCode &= ",J104111 =  " & 0
                    HokCode &= ",J104112 =  " & 0
                    HokCode &= ",J104113 =  " & 0
                    HokCode &= ",J104114 =  " & 0
                    HokCode &= ",J104115 =  " & 0
                    ' The J1044 and J1045 groups follow J1041 directly. This ordering skips J1042,
                    ' J1047 and J1048, which therefore keep their data.
                    HokCode &= ",J104401 =  " & 0
                    HokCode &= ",J104402 =  " & 0
                    HokCode &= ",J104403 =  " & 0
                    HokCode &= ",J104404 =  " & 0
                    HokCode &= ",J104405 =  " & 0
                    HokCode &= ",J104406 =  " & 0
                    HokCode &= ",J104407 =  " & 0
                    HokCode &= ",J104408 =  " & 0
                    HokCode &= ",J104409 =  " & 0
                    HokCode &= ",J104410 =  " & 0
                    HokCode &= ",J104411 =  " & 0
                    HokCode &= ",J104412 =  " & 0
                    HokCode &= ",J104413 =  " & 0
                    HokCode &= ",J104414 =  " & 0
                    HokCode &= ",J104415 =  " & 0
                    HokCode &= ",J104501 =  " & 0
                    HokCode &= ",J104502 =  " & 0
                    HokCode &= ",J104503 =  " & 0
                    HokCode &= ",J104504 =  " & 0
                    HokCode &= ",J104505 =  " & 0
                    HokCode &= ",J104506 =  " & 0
                    HokCode &= ",J104507 =  " & 0
                    HokCode &= ",J104508 =  " & 0
                    HokCode &= ",J104509 =  " & 0
                    HokCode &= ",J104510 =  " & 0
                    HokCode &= ",J104511 =  " & 0
                    HokCode &= ",J104512 =  " & 0
                    HokCode &= ",J104513 =  " & 0
                    HokCode &= ",J104514 =  " & 0
                    HokCode &= ",J104515 =  " & 0

                    ' The J2 side mirrors the J1 side. The J2001 to J2004 and J2040 groups become
                    ' ''.
                    HokCode &= ",J200101 = ''"
                    HokCode &= ",J200102 = ''"
                    HokCode &= ",J200103 = ''"
                    HokCode &= ",J200104 = ''"
                    HokCode &= ",J200105 = ''"
                    HokCode &= ",J200106 = ''"
                    HokCode &= ",J200107 = ''"
                    HokCode &= ",J200108 = ''"
                    HokCode &= ",J200109 = ''"
                    HokCode &= ",J200110 = ''"
                    HokCode &= ",J200111 = ''"
                    HokCode &= ",J200112 = ''"
                    HokCode &= ",J200113 = ''"
                    HokCode &= ",J200114 = ''"
                    HokCode &= ",J200115 = ''"
                    HokCode &= ",J200201 = ''"
                    HokCode &= ",J200202 = ''"
                    HokCode &= ",J200203 = ''"
                    HokCode &= ",J200204 = ''"
                    HokCode &= ",J200205 = ''"
                    HokCode &= ",J200206 = ''"
                    HokCode &= ",J200207 = ''"
                    HokCode &= ",J200208 = ''"
                    HokCode &= ",J200209 = ''"
                    HokCode &= ",J200210 = ''"
                    HokCode &= ",J200211 = ''"
                    HokCode &= ",J200212 = ''"
                    HokCode &= ",J200213 = ''"
                    HokCode &= ",J200214 = ''"
                    HokCode &= ",J200215 = ''"
                    HokCode &= ",J200301 = ''"
                    HokCode &= ",J200302 = ''"
                    HokCode &= ",J200303 = ''"
                    HokCode &= ",J200304 = ''"
                    HokCode &= ",J200305 = ''"
                    HokCode &= ",J200306 = ''"
                    HokCode &= ",J200307 = ''"
                    HokCode &= ",J200308 = ''"
                    HokCode &= ",J200309 = ''"
                    HokCode &= ",J200310 = ''"
                    HokCode &= ",J200311 = ''"
                    HokCode &= ",J200312 = ''"
                    HokCode &= ",J200313 = ''"
                    HokCode &= ",J200314 = ''"
                    HokCode &= ",J200315 = ''"
                    HokCode &= ",J200401 = ''"
                    HokCode &= ",J200402 = ''"
                    HokCode &= ",J200403 = ''"
                    HokCode &= ",J200404 = ''"
                    HokCode &= ",J200405 = ''"
                    HokCode &= ",J200406 = ''"
                    HokCode &= ",J200407 = ''"
                    HokCode &= ",J200408 = ''"
                    HokCode &= ",J200409 = ''"
                    HokCode &= ",J200410 = ''"
                    HokCode &= ",J200411 = ''"
                    HokCode &= ",J200412 = ''"
                    HokCode &= ",J200413 = ''"
                    HokCode &= ",J200414 = ''"
                    HokCode &= ",J200415 = ''"
                    HokCode &= ",J204001 = ''"
                    HokCode &= ",J204002 = ''"
                    HokCode &= ",J204003 = ''"
                    HokCode &= ",J204004 = ''"
                    HokCode &= ",J204005 = ''"
                    HokCode &= ",J204006 = ''"
                    HokCode &= ",J204007 = ''"
                    HokCode &= ",J204008 = ''"
                    HokCode &= ",J204009 = ''"
                    HokCode &= ",J204010 = ''"
                    HokCode &= ",J204011 = ''"
                    HokCode &= ",J204012 = ''"
                    HokCode &= ",J204013 = ''"
                    HokCode &= ",J204014 = ''"
                    HokCode &= ",J204015 = ''"
                    ' The J2041 group is zeroed, matching the treatment of J1041.
                    HokCode &= ",J204101 =  " & 0
                    HokCode &= ",J204102 =  " & 0
                    HokCode &= ",J204103 =  " & 0
                    HokCode &= ",J204104 =  " & 0
                    HokCode &= ",J204105 =  " & 0
                    HokCode &= ",J204106 =  " & 0
                    HokCode &= ",J204107 =  " & 0
                    HokCode &= ",J204108 =  " & 0
                    HokCode &= ",J204109 =  " & 0
                    HokCode &= ",J204110 =  " & 0
                    HokCode &= ",J204111 =  " & 0
                    HokCode &= ",J204112 =  " & 0
                    HokCode &= ",J204113 =  " & 0
                    HokCode &= ",J204114 =  " & 0
                    HokCode &= ",J204115 =  " & 0
                    ' The J2044 and J2045 groups are zeroed, while J2042, J2047 and J2048 are left
                    ' as they are, mirroring the J1 side.
                    HokCode &= ",J204401 =  " & 0
                    HokCode &= ",J204402 =  " & 0
                    HokCode &= ",J204403 =  " & 0
                    HokCode &= ",J204404 =  " & 0
                    HokCode &= ",J204405 =  " & 0
                    HokCode &= ",J204406 =  " & 0
                    HokCode &= ",J204407 =  " & 0
                    HokCode &= ",J204408 =  " & 0
                    HokCode &= ",J204409 =  " & 0
                    HokCode &= ",J204410 =  " & 0
                    HokCode &= ",J204411 =  " & 0
                    HokCode &= ",J204412 =  " & 0
                    HokCode &= ",J204413 =  " & 0
                    HokCode &= ",J204414 =  " & 0
                    HokCode &= ",J204415 =  " & 0
                    HokCode &= ",J204501 =  " & 0
                    HokCode &= ",J204502 =  " & 0
                    HokCode &= ",J204503 =  " & 0
                    HokCode &= ",J204504 =  " & 0
                    HokCode &= ",J204505 =  " & 0
                    HokCode &= ",J204506 =  " & 0
                    HokCode &= ",J204507 =  " & 0
                    HokCode &= ",J204508 =  " & 0
                    HokCode &= ",J204509 =  " & 0
                    HokCode &= ",J204510 =  " & 0
                    HokCode &= ",J204511 =  " & 0
                    HokCode &= ",J204512 =  " & 0
                    HokCode &= ",J204513 =  " & 0
                    HokCode &= ",J204514 =  " & 0
                    HokCode &= ",J204515 =  " & 0

                    ' The reader's Item returns an Object, which & turns into text. A PKSEQ of 57,
                    ' for example, yields " where PKSEQ = 57;", so each statement touches only
                    ' rows carrying the key that the SELECT returned.
                    HokCode += " where PKSEQ = " & MySqler2.Item("tb1_PKSEQ") & ";"

                    ' Each row's UPDATE is executed as soon as it is built. This method opens no
                    ' transaction of its own, so if a later row fails, the rows already updated
                    ' are not undone here.
                    _database.ExecuteSql(HokCode)


                End While
            End If
            ' This line is reached only after the loop has processed every row, or when there were
            ' no rows at all.
            J06001更CL1 = True
        Catch ex As Exception
            ' The method name is put in front of the original message, and the original exception
            ' is kept as the inner exception so its details and stack survive. Because of this
            ' rethrow, a failure never turns into a False result.
            Throw New Exception("J06001更CL1 " & ex.Message, ex)

        Finally
            ' MySqler2 is still Nothing when ExecuteSql2 itself failed. Otherwise the reader is
            ' disposed here on both the success path and the failure path.
            If MySqler2 IsNot Nothing Then
                MySqler2.Dispose()
            End If

        End Try

    End Function
End Class

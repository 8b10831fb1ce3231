Imports System.Data.Odbc
Partial Public Class ClsKousinJ


    ''' <summary>
    ''' J06001更 [51]
    ''' 内訳（３）の保険額等をよみこみます。
    ''' 介護分は平成17年度から開始
    ''' </summary>
    Public Function J06001更51(ByVal gikbn1 As Integer) As Boolean
        ' Rewrites the derived columns of every selected DIV = 00 row of JISY07001. The values
        ' come from the row's own detail columns, from JISY081 for care 1 and JISY0812 for care 2,
        ' and from the DIV = 04 row with the same keys. gikbn1 selects either one insurer (0) or
        ' all insurers of the prefecture with SEL = 1 (1).
        Dim reader As OdbcDataReader = Nothing
        ' result stays False until the Try body has finished every row. The Finally block leaves
        ' it alone, so whatever it holds when the Try ends is what the last statement returns.
        Dim result As Boolean = False
        ' The whole query is grown by plain string concatenation. The filter values from the
        ' instance are pasted in as text, so the finished SELECT reaches ExecuteSql2 as one
        ' literal string with every value already inside it.
        Dim SQL As String = ""
        ' The first column after "select " has a leading space and no comma, and every later
        ' column line starts with a comma. A column added anywhere after the first must keep that
        ' comma in front of it, or the SQL text will not parse.
        SQL = "select "
        ' Every column is aliased with a tb1_ prefix, and the reader fetches values by those
        ' aliases. A column renamed here must also be renamed in the matching reader.Item call.
        SQL = SQL & " tb1.PKSEQ as tb1_PKSEQ"
        ' NENDO is used in two ways below. It is cast to Date for NENDO1, and it is pasted between
        ' single quotes into every Refer2 filter. So each lookup compares NENDO as text, in
        ' whatever form the reader's value takes when it is concatenated into a string.
        SQL = SQL & ",tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        ' TCD is read back from each row and pasted unquoted into every Refer2 filter. Each lookup
        ' therefore targets the same prefecture as the row being rewritten, not the instance value
        ' used in the main WHERE clause.
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        ' HCD is also pasted unquoted into each filter. NENDO, TCD and HCD together form the key
        ' that every Refer2 call below reuses. PKSEQ, selected first, is used only in the WHERE
        ' clause of the UPDATE.
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.DIV as tb1_DIV"
        SQL = SQL & ",tb1.CHKKEY as tb1_CHKKEY"

        SQL = SQL & ",tb1.J0011 as tb1_J0011"
        SQL = SQL & ",tb1.J0012 as tb1_J0012"
        SQL = SQL & ",tb1.J0015 as tb1_J0015"
        SQL = SQL & ",tb1.J0019 as tb1_J0019"
        SQL = SQL & ",tb1.J0022 as tb1_J0022"

        SQL = SQL & ",tb1.J1021 as tb1_J1021"
        SQL = SQL & ",tb1.J1031 as tb1_J1031"

        SQL = SQL & ",tb1.J100101 as tb1_J100101"
        SQL = SQL & ",tb1.J100102 as tb1_J100102"
        SQL = SQL & ",tb1.J100103 as tb1_J100103"
        SQL = SQL & ",tb1.J100104 as tb1_J100104"
        SQL = SQL & ",tb1.J100105 as tb1_J100105"
        SQL = SQL & ",tb1.J100106 as tb1_J100106"
        SQL = SQL & ",tb1.J100107 as tb1_J100107"
        SQL = SQL & ",tb1.J100108 as tb1_J100108"
        SQL = SQL & ",tb1.J100109 as tb1_J100109"
        SQL = SQL & ",tb1.J100110 as tb1_J100110"
        SQL = SQL & ",tb1.J100111 as tb1_J100111"
        SQL = SQL & ",tb1.J100112 as tb1_J100112"
        SQL = SQL & ",tb1.J100113 as tb1_J100113"
        SQL = SQL & ",tb1.J100114 as tb1_J100114"
        SQL = SQL & ",tb1.J100115 as tb1_J100115"

        SQL = SQL & ",tb1.J100201 as tb1_J100201"
        SQL = SQL & ",tb1.J100202 as tb1_J100202"
        SQL = SQL & ",tb1.J100203 as tb1_J100203"
        SQL = SQL & ",tb1.J100204 as tb1_J100204"
        SQL = SQL & ",tb1.J100205 as tb1_J100205"
        SQL = SQL & ",tb1.J100206 as tb1_J100206"
        SQL = SQL & ",tb1.J100207 as tb1_J100207"
        SQL = SQL & ",tb1.J100208 as tb1_J100208"
        SQL = SQL & ",tb1.J100209 as tb1_J100209"
        SQL = SQL & ",tb1.J100210 as tb1_J100210"
        SQL = SQL & ",tb1.J100211 as tb1_J100211"
        SQL = SQL & ",tb1.J100212 as tb1_J100212"
        SQL = SQL & ",tb1.J100213 as tb1_J100213"
        SQL = SQL & ",tb1.J100214 as tb1_J100214"
        SQL = SQL & ",tb1.J100215 as tb1_J100215"

        SQL = SQL & ",tb1.J100301 as tb1_J100301"
        SQL = SQL & ",tb1.J100302 as tb1_J100302"
        SQL = SQL & ",tb1.J100303 as tb1_J100303"
        SQL = SQL & ",tb1.J100304 as tb1_J100304"
        SQL = SQL & ",tb1.J100305 as tb1_J100305"
        SQL = SQL & ",tb1.J100306 as tb1_J100306"
        SQL = SQL & ",tb1.J100307 as tb1_J100307"
        SQL = SQL & ",tb1.J100308 as tb1_J100308"
        SQL = SQL & ",tb1.J100309 as tb1_J100309"
        SQL = SQL & ",tb1.J100310 as tb1_J100310"
        SQL = SQL & ",tb1.J100311 as tb1_J100311"
        SQL = SQL & ",tb1.J100312 as tb1_J100312"
        SQL = SQL & ",tb1.J100313 as tb1_J100313"
        SQL = SQL & ",tb1.J100314 as tb1_J100314"
        SQL = SQL & ",tb1.J100315 as tb1_J100315"

        SQL = SQL & ",tb1.J100401 as tb1_J100401"
        SQL = SQL & ",tb1.J100402 as tb1_J100402"
        SQL = SQL & ",tb1.J100403 as tb1_J100403"
        SQL = SQL & ",tb1.J100404 as tb1_J100404"
        SQL = SQL & ",tb1.J100405 as tb1_J100405"
        SQL = SQL & ",tb1.J100406 as tb1_J100406"
        SQL = SQL & ",tb1.J100407 as tb1_J100407"
        SQL = SQL & ",tb1.J100408 as tb1_J100408"
        SQL = SQL & ",tb1.J100409 as tb1_J100409"
        SQL = SQL & ",tb1.J100410 as tb1_J100410"
        SQL = SQL & ",tb1.J100411 as tb1_J100411"
        SQL = SQL & ",tb1.J100412 as tb1_J100412"
        SQL = SQL & ",tb1.J100413 as tb1_J100413"
        SQL = SQL & ",tb1.J100414 as tb1_J100414"
        SQL = SQL & ",tb1.J100415 as tb1_J100415"

        SQL = SQL & ",tb1.J104001 as tb1_J104001"
        SQL = SQL & ",tb1.J104002 as tb1_J104002"
        SQL = SQL & ",tb1.J104003 as tb1_J104003"
        SQL = SQL & ",tb1.J104004 as tb1_J104004"
        SQL = SQL & ",tb1.J104005 as tb1_J104005"
        SQL = SQL & ",tb1.J104006 as tb1_J104006"
        SQL = SQL & ",tb1.J104007 as tb1_J104007"
        SQL = SQL & ",tb1.J104008 as tb1_J104008"
        SQL = SQL & ",tb1.J104009 as tb1_J104009"
        SQL = SQL & ",tb1.J104010 as tb1_J104010"
        SQL = SQL & ",tb1.J104011 as tb1_J104011"
        SQL = SQL & ",tb1.J104012 as tb1_J104012"
        SQL = SQL & ",tb1.J104013 as tb1_J104013"
        SQL = SQL & ",tb1.J104014 as tb1_J104014"
        SQL = SQL & ",tb1.J104015 as tb1_J104015"

        ' The fifteen J1041xx columns are the care-1 group summed into J112011. That sum is
        ' written to J1201 and is also one of the three terms of J1211.
        SQL = SQL & ",tb1.J104101 as tb1_J104101"
        SQL = SQL & ",tb1.J104102 as tb1_J104102"
        SQL = SQL & ",tb1.J104103 as tb1_J104103"
        SQL = SQL & ",tb1.J104104 as tb1_J104104"
        SQL = SQL & ",tb1.J104105 as tb1_J104105"
        SQL = SQL & ",tb1.J104106 as tb1_J104106"
        SQL = SQL & ",tb1.J104107 as tb1_J104107"
        SQL = SQL & ",tb1.J104108 as tb1_J104108"
        SQL = SQL & ",tb1.J104109 as tb1_J104109"
        SQL = SQL & ",tb1.J104110 as tb1_J104110"
        SQL = SQL & ",tb1.J104111 as tb1_J104111"
        SQL = SQL & ",tb1.J104112 as tb1_J104112"
        SQL = SQL & ",tb1.J104113 as tb1_J104113"
        SQL = SQL & ",tb1.J104114 as tb1_J104114"
        SQL = SQL & ",tb1.J104115 as tb1_J104115"

        ' The J1042xx group is summed straight into J1202 in the UPDATE. It enters no other
        ' computed column.
        SQL = SQL & ",tb1.J104201 as tb1_J104201"
        SQL = SQL & ",tb1.J104202 as tb1_J104202"
        SQL = SQL & ",tb1.J104203 as tb1_J104203"
        SQL = SQL & ",tb1.J104204 as tb1_J104204"
        SQL = SQL & ",tb1.J104205 as tb1_J104205"
        SQL = SQL & ",tb1.J104206 as tb1_J104206"
        SQL = SQL & ",tb1.J104207 as tb1_J104207"
        SQL = SQL & ",tb1.J104208 as tb1_J104208"
        SQL = SQL & ",tb1.J104209 as tb1_J104209"
        SQL = SQL & ",tb1.J104210 as tb1_J104210"
        SQL = SQL & ",tb1.J104211 as tb1_J104211"
        SQL = SQL & ",tb1.J104212 as tb1_J104212"
        SQL = SQL & ",tb1.J104213 as tb1_J104213"
        SQL = SQL & ",tb1.J104214 as tb1_J104214"
        SQL = SQL & ",tb1.J104215 as tb1_J104215"

        ' The J1047xx group is summed into J1207 and into nothing else. Dropping a column here
        ' would make the matching reader.Item call fail when the row is read.
        SQL = SQL & ",tb1.J104701 as tb1_J104701"
        SQL = SQL & ",tb1.J104702 as tb1_J104702"
        SQL = SQL & ",tb1.J104703 as tb1_J104703"
        SQL = SQL & ",tb1.J104704 as tb1_J104704"
        SQL = SQL & ",tb1.J104705 as tb1_J104705"
        SQL = SQL & ",tb1.J104706 as tb1_J104706"
        SQL = SQL & ",tb1.J104707 as tb1_J104707"
        SQL = SQL & ",tb1.J104708 as tb1_J104708"
        SQL = SQL & ",tb1.J104709 as tb1_J104709"
        SQL = SQL & ",tb1.J104710 as tb1_J104710"
        SQL = SQL & ",tb1.J104711 as tb1_J104711"
        SQL = SQL & ",tb1.J104712 as tb1_J104712"
        SQL = SQL & ",tb1.J104713 as tb1_J104713"
        SQL = SQL & ",tb1.J104714 as tb1_J104714"
        SQL = SQL & ",tb1.J104715 as tb1_J104715"

        ' The J1048xx group is summed into J1208 only. Like every group, it must list items 01
        ' through 15, because the reads below name each alias explicitly.
        SQL = SQL & ",tb1.J104801 as tb1_J104801"
        SQL = SQL & ",tb1.J104802 as tb1_J104802"
        SQL = SQL & ",tb1.J104803 as tb1_J104803"
        SQL = SQL & ",tb1.J104804 as tb1_J104804"
        SQL = SQL & ",tb1.J104805 as tb1_J104805"
        SQL = SQL & ",tb1.J104806 as tb1_J104806"
        SQL = SQL & ",tb1.J104807 as tb1_J104807"
        SQL = SQL & ",tb1.J104808 as tb1_J104808"
        SQL = SQL & ",tb1.J104809 as tb1_J104809"
        SQL = SQL & ",tb1.J104810 as tb1_J104810"
        SQL = SQL & ",tb1.J104811 as tb1_J104811"
        SQL = SQL & ",tb1.J104812 as tb1_J104812"
        SQL = SQL & ",tb1.J104813 as tb1_J104813"
        SQL = SQL & ",tb1.J104814 as tb1_J104814"
        SQL = SQL & ",tb1.J104815 as tb1_J104815"


        SQL = SQL & ",tb1.J104401 as tb1_J104401"
        SQL = SQL & ",tb1.J104402 as tb1_J104402"
        SQL = SQL & ",tb1.J104403 as tb1_J104403"
        SQL = SQL & ",tb1.J104404 as tb1_J104404"
        SQL = SQL & ",tb1.J104405 as tb1_J104405"
        SQL = SQL & ",tb1.J104406 as tb1_J104406"
        SQL = SQL & ",tb1.J104407 as tb1_J104407"
        SQL = SQL & ",tb1.J104408 as tb1_J104408"
        SQL = SQL & ",tb1.J104409 as tb1_J104409"
        SQL = SQL & ",tb1.J104410 as tb1_J104410"
        SQL = SQL & ",tb1.J104411 as tb1_J104411"
        SQL = SQL & ",tb1.J104412 as tb1_J104412"
        SQL = SQL & ",tb1.J104413 as tb1_J104413"
        SQL = SQL & ",tb1.J104414 as tb1_J104414"
        SQL = SQL & ",tb1.J104415 as tb1_J104415"

        ' The J1045xx group is summed into J12011. That value is written to J1205 and also forms
        ' the third term of J1215.
        SQL = SQL & ",tb1.J104501 as tb1_J104501"
        SQL = SQL & ",tb1.J104502 as tb1_J104502"
        SQL = SQL & ",tb1.J104503 as tb1_J104503"
        SQL = SQL & ",tb1.J104504 as tb1_J104504"
        SQL = SQL & ",tb1.J104505 as tb1_J104505"
        SQL = SQL & ",tb1.J104506 as tb1_J104506"
        SQL = SQL & ",tb1.J104507 as tb1_J104507"
        SQL = SQL & ",tb1.J104508 as tb1_J104508"
        SQL = SQL & ",tb1.J104509 as tb1_J104509"
        SQL = SQL & ",tb1.J104510 as tb1_J104510"
        SQL = SQL & ",tb1.J104511 as tb1_J104511"
        SQL = SQL & ",tb1.J104512 as tb1_J104512"
        SQL = SQL & ",tb1.J104513 as tb1_J104513"
        SQL = SQL & ",tb1.J104514 as tb1_J104514"
        SQL = SQL & ",tb1.J104515 as tb1_J104515"

        SQL = SQL & ",tb1.J1201 as tb1_J1201"
        SQL = SQL & ",tb1.J1202 as tb1_J1202"
        SQL = SQL & ",tb1.J1207 as tb1_J1207"
        SQL = SQL & ",tb1.J1208 as tb1_J1208"
        SQL = SQL & ",tb1.J1205 as tb1_J1205"
        SQL = SQL & ",tb1.J1211 as tb1_J1211"
        SQL = SQL & ",tb1.J1212 as tb1_J1212"
        SQL = SQL & ",tb1.J1217 as tb1_J1217"
        SQL = SQL & ",tb1.J1218 as tb1_J1218"
        SQL = SQL & ",tb1.J1215 as tb1_J1215"
        SQL = SQL & ",tb1.J1221 as tb1_J1221"

        SQL = SQL & ",tb1.J2021 as tb1_J2021"
        SQL = SQL & ",tb1.J2031 as tb1_J2031"

        SQL = SQL & ",tb1.J200101 as tb1_J200101"
        SQL = SQL & ",tb1.J200102 as tb1_J200102"
        SQL = SQL & ",tb1.J200103 as tb1_J200103"
        SQL = SQL & ",tb1.J200104 as tb1_J200104"
        SQL = SQL & ",tb1.J200105 as tb1_J200105"
        SQL = SQL & ",tb1.J200106 as tb1_J200106"
        SQL = SQL & ",tb1.J200107 as tb1_J200107"
        SQL = SQL & ",tb1.J200108 as tb1_J200108"
        SQL = SQL & ",tb1.J200109 as tb1_J200109"
        SQL = SQL & ",tb1.J200110 as tb1_J200110"
        SQL = SQL & ",tb1.J200111 as tb1_J200111"
        SQL = SQL & ",tb1.J200112 as tb1_J200112"
        SQL = SQL & ",tb1.J200113 as tb1_J200113"
        SQL = SQL & ",tb1.J200114 as tb1_J200114"
        SQL = SQL & ",tb1.J200115 as tb1_J200115"

        SQL = SQL & ",tb1.J200201 as tb1_J200201"
        SQL = SQL & ",tb1.J200202 as tb1_J200202"
        SQL = SQL & ",tb1.J200203 as tb1_J200203"
        SQL = SQL & ",tb1.J200204 as tb1_J200204"
        SQL = SQL & ",tb1.J200205 as tb1_J200205"
        SQL = SQL & ",tb1.J200206 as tb1_J200206"
        SQL = SQL & ",tb1.J200207 as tb1_J200207"
        SQL = SQL & ",tb1.J200208 as tb1_J200208"
        SQL = SQL & ",tb1.J200209 as tb1_J200209"
        SQL = SQL & ",tb1.J200210 as tb1_J200210"
        SQL = SQL & ",tb1.J200211 as tb1_J200211"
        SQL = SQL & ",tb1.J200212 as tb1_J200212"
        SQL = SQL & ",tb1.J200213 as tb1_J200213"
        SQL = SQL & ",tb1.J200214 as tb1_J200214"
        SQL = SQL & ",tb1.J200215 as tb1_J200215"

        SQL = SQL & ",tb1.J200301 as tb1_J200301"
        SQL = SQL & ",tb1.J200302 as tb1_J200302"
        SQL = SQL & ",tb1.J200303 as tb1_J200303"
        SQL = SQL & ",tb1.J200304 as tb1_J200304"
        SQL = SQL & ",tb1.J200305 as tb1_J200305"
        SQL = SQL & ",tb1.J200306 as tb1_J200306"
        SQL = SQL & ",tb1.J200307 as tb1_J200307"
        SQL = SQL & ",tb1.J200308 as tb1_J200308"
        SQL = SQL & ",tb1.J200309 as tb1_J200309"
        SQL = SQL & ",tb1.J200310 as tb1_J200310"
        SQL = SQL & ",tb1.J200311 as tb1_J200311"
        SQL = SQL & ",tb1.J200312 as tb1_J200312"
        SQL = SQL & ",tb1.J200313 as tb1_J200313"
        SQL = SQL & ",tb1.J200314 as tb1_J200314"
        SQL = SQL & ",tb1.J200315 as tb1_J200315"

        SQL = SQL & ",tb1.J200401 as tb1_J200401"
        SQL = SQL & ",tb1.J200402 as tb1_J200402"
        SQL = SQL & ",tb1.J200403 as tb1_J200403"
        SQL = SQL & ",tb1.J200404 as tb1_J200404"
        SQL = SQL & ",tb1.J200405 as tb1_J200405"
        SQL = SQL & ",tb1.J200406 as tb1_J200406"
        SQL = SQL & ",tb1.J200407 as tb1_J200407"
        SQL = SQL & ",tb1.J200408 as tb1_J200408"
        SQL = SQL & ",tb1.J200409 as tb1_J200409"
        SQL = SQL & ",tb1.J200410 as tb1_J200410"
        SQL = SQL & ",tb1.J200411 as tb1_J200411"
        SQL = SQL & ",tb1.J200412 as tb1_J200412"
        SQL = SQL & ",tb1.J200413 as tb1_J200413"
        SQL = SQL & ",tb1.J200414 as tb1_J200414"
        SQL = SQL & ",tb1.J200415 as tb1_J200415"

        SQL = SQL & ",tb1.J204001 as tb1_J204001"
        SQL = SQL & ",tb1.J204002 as tb1_J204002"
        SQL = SQL & ",tb1.J204003 as tb1_J204003"
        SQL = SQL & ",tb1.J204004 as tb1_J204004"
        SQL = SQL & ",tb1.J204005 as tb1_J204005"
        SQL = SQL & ",tb1.J204006 as tb1_J204006"
        SQL = SQL & ",tb1.J204007 as tb1_J204007"
        SQL = SQL & ",tb1.J204008 as tb1_J204008"
        SQL = SQL & ",tb1.J204009 as tb1_J204009"
        SQL = SQL & ",tb1.J204010 as tb1_J204010"
        SQL = SQL & ",tb1.J204011 as tb1_J204011"
        SQL = SQL & ",tb1.J204012 as tb1_J204012"
        SQL = SQL & ",tb1.J204013 as tb1_J204013"
        SQL = SQL & ",tb1.J204014 as tb1_J204014"
        SQL = SQL & ",tb1.J204015 as tb1_J204015"

        ' The J2041xx group is the care-2 counterpart of J1041xx. Its sum J022011 is written to
        ' J2201 and also enters J2211.
        SQL = SQL & ",tb1.J204101 as tb1_J204101"
        SQL = SQL & ",tb1.J204102 as tb1_J204102"
        SQL = SQL & ",tb1.J204103 as tb1_J204103"
        SQL = SQL & ",tb1.J204104 as tb1_J204104"
        SQL = SQL & ",tb1.J204105 as tb1_J204105"
        SQL = SQL & ",tb1.J204106 as tb1_J204106"
        SQL = SQL & ",tb1.J204107 as tb1_J204107"
        SQL = SQL & ",tb1.J204108 as tb1_J204108"
        SQL = SQL & ",tb1.J204109 as tb1_J204109"
        SQL = SQL & ",tb1.J204110 as tb1_J204110"
        SQL = SQL & ",tb1.J204111 as tb1_J204111"
        SQL = SQL & ",tb1.J204112 as tb1_J204112"
        SQL = SQL & ",tb1.J204113 as tb1_J204113"
        SQL = SQL & ",tb1.J204114 as tb1_J204114"
        SQL = SQL & ",tb1.J204115 as tb1_J204115"

        ' The J2042xx group is summed into J022021, which is written only to J2202. It is not part
        ' of J2211 or J2215.
        SQL = SQL & ",tb1.J204201 as tb1_J204201"
        SQL = SQL & ",tb1.J204202 as tb1_J204202"
        SQL = SQL & ",tb1.J204203 as tb1_J204203"
        SQL = SQL & ",tb1.J204204 as tb1_J204204"
        SQL = SQL & ",tb1.J204205 as tb1_J204205"
        SQL = SQL & ",tb1.J204206 as tb1_J204206"
        SQL = SQL & ",tb1.J204207 as tb1_J204207"
        SQL = SQL & ",tb1.J204208 as tb1_J204208"
        SQL = SQL & ",tb1.J204209 as tb1_J204209"
        SQL = SQL & ",tb1.J204210 as tb1_J204210"
        SQL = SQL & ",tb1.J204211 as tb1_J204211"
        SQL = SQL & ",tb1.J204212 as tb1_J204212"
        SQL = SQL & ",tb1.J204213 as tb1_J204213"
        SQL = SQL & ",tb1.J204214 as tb1_J204214"
        SQL = SQL & ",tb1.J204215 as tb1_J204215"

        ' The J2047xx group is summed inline into J2207, mirroring how J1047xx feeds J1207.
        SQL = SQL & ",tb1.J204701 as tb1_J204701"
        SQL = SQL & ",tb1.J204702 as tb1_J204702"
        SQL = SQL & ",tb1.J204703 as tb1_J204703"
        SQL = SQL & ",tb1.J204704 as tb1_J204704"
        SQL = SQL & ",tb1.J204705 as tb1_J204705"
        SQL = SQL & ",tb1.J204706 as tb1_J204706"
        SQL = SQL & ",tb1.J204707 as tb1_J204707"
        SQL = SQL & ",tb1.J204708 as tb1_J204708"
        SQL = SQL & ",tb1.J204709 as tb1_J204709"
        SQL = SQL & ",tb1.J204710 as tb1_J204710"
        SQL = SQL & ",tb1.J204711 as tb1_J204711"
        SQL = SQL & ",tb1.J204712 as tb1_J204712"
        SQL = SQL & ",tb1.J204713 as tb1_J204713"
        SQL = SQL & ",tb1.J204714 as tb1_J204714"
        SQL = SQL & ",tb1.J204715 as tb1_J204715"

        ' The J2048xx group is summed inline into J2208, mirroring how J1048xx feeds J1208.
        SQL = SQL & ",tb1.J204801 as tb1_J204801"
        SQL = SQL & ",tb1.J204802 as tb1_J204802"
        SQL = SQL & ",tb1.J204803 as tb1_J204803"
        SQL = SQL & ",tb1.J204804 as tb1_J204804"
        SQL = SQL & ",tb1.J204805 as tb1_J204805"
        SQL = SQL & ",tb1.J204806 as tb1_J204806"
        SQL = SQL & ",tb1.J204807 as tb1_J204807"
        SQL = SQL & ",tb1.J204808 as tb1_J204808"
        SQL = SQL & ",tb1.J204809 as tb1_J204809"
        SQL = SQL & ",tb1.J204810 as tb1_J204810"
        SQL = SQL & ",tb1.J204811 as tb1_J204811"
        SQL = SQL & ",tb1.J204812 as tb1_J204812"
        SQL = SQL & ",tb1.J204813 as tb1_J204813"
        SQL = SQL & ",tb1.J204814 as tb1_J204814"
        SQL = SQL & ",tb1.J204815 as tb1_J204815"


        SQL = SQL & ",tb1.J204401 as tb1_J204401"
        SQL = SQL & ",tb1.J204402 as tb1_J204402"
        SQL = SQL & ",tb1.J204403 as tb1_J204403"
        SQL = SQL & ",tb1.J204404 as tb1_J204404"
        SQL = SQL & ",tb1.J204405 as tb1_J204405"
        SQL = SQL & ",tb1.J204406 as tb1_J204406"
        SQL = SQL & ",tb1.J204407 as tb1_J204407"
        SQL = SQL & ",tb1.J204408 as tb1_J204408"
        SQL = SQL & ",tb1.J204409 as tb1_J204409"
        SQL = SQL & ",tb1.J204410 as tb1_J204410"
        SQL = SQL & ",tb1.J204411 as tb1_J204411"
        SQL = SQL & ",tb1.J204412 as tb1_J204412"
        SQL = SQL & ",tb1.J204413 as tb1_J204413"
        SQL = SQL & ",tb1.J204414 as tb1_J204414"
        SQL = SQL & ",tb1.J204415 as tb1_J204415"

        ' The J2045xx group is summed into J032011. That value is written to J2205 and is also a
        ' term of J2215, just as J1045xx feeds J1205 and J1215.
        SQL = SQL & ",tb1.J204501 as tb1_J204501"
        SQL = SQL & ",tb1.J204502 as tb1_J204502"
        SQL = SQL & ",tb1.J204503 as tb1_J204503"
        SQL = SQL & ",tb1.J204504 as tb1_J204504"
        SQL = SQL & ",tb1.J204505 as tb1_J204505"
        SQL = SQL & ",tb1.J204506 as tb1_J204506"
        SQL = SQL & ",tb1.J204507 as tb1_J204507"
        SQL = SQL & ",tb1.J204508 as tb1_J204508"
        SQL = SQL & ",tb1.J204509 as tb1_J204509"
        SQL = SQL & ",tb1.J204510 as tb1_J204510"
        SQL = SQL & ",tb1.J204511 as tb1_J204511"
        SQL = SQL & ",tb1.J204512 as tb1_J204512"
        SQL = SQL & ",tb1.J204513 as tb1_J204513"
        SQL = SQL & ",tb1.J204514 as tb1_J204514"
        SQL = SQL & ",tb1.J204515 as tb1_J204515"

        SQL = SQL & ",tb1.J2201 as tb1_J2201"
        SQL = SQL & ",tb1.J2202 as tb1_J2202"
        SQL = SQL & ",tb1.J2207 as tb1_J2207"
        SQL = SQL & ",tb1.J2208 as tb1_J2208"
        SQL = SQL & ",tb1.J2205 as tb1_J2205"
        SQL = SQL & ",tb1.J2211 as tb1_J2211"
        SQL = SQL & ",tb1.J2212 as tb1_J2212"
        SQL = SQL & ",tb1.J2217 as tb1_J2217"
        SQL = SQL & ",tb1.J2218 as tb1_J2218"
        SQL = SQL & ",tb1.J2215 as tb1_J2215"
        SQL = SQL & ",tb1.J2221 as tb1_J2221"

        ' The alias tb1 is required, not cosmetic. The correlated subquery on 保険者マスタ refers to
        ' tb1.TCD and tb1.HCD to tell its own TCD and HCD apart from the outer row's. Every
        ' select-list entry is qualified with it too.
        SQL = SQL & " from JISY07001 as tb1"
        ' FiscalYear is compared as quoted text, while TCD and HCD are compared as numbers.
        SQL = SQL & "  where tb1.NENDO =  '" & FiscalYear & "' " 'パラメタセット
        ' FiscalYear, PrefectureNumber and InsurerNumber are not parameters of this method.
        ' Whatever the instance holds at call time decides which rows are selected, so the caller
        ' must set them before calling. PrefectureNumber limits the selection to one prefecture
        ' even when gikbn1 is 1.
        SQL = SQL & " and " & " tb1.TCD =  " & PrefectureNumber.ToString() & " " 'パラメタセット
        ' With gikbn1 = 0, only the row of the insurer in InsurerNumber qualifies. With gikbn1 =
        ' 1, every insurer of the prefecture whose 保険者マスタ row has SEL = 1 qualifies instead, and
        ' InsurerNumber plays no part. Any other value of gikbn1 satisfies neither branch, so no
        ' row is selected and the method still returns True.
        SQL = SQL & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString() & " " & " and " & "  " & gikbn1.ToString() & " = 0) "
        ' The subquery is correlated on TCD and HCD, so the SEL flag is checked separately for
        ' each row of tb1. It must give a single value per insurer for the comparison with 1 to
        ' work.
        SQL = SQL & "or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and " & "  " & gikbn1.ToString() & "= 1))" & " "

        ' The numeric range keeps HCD from 1 to 299 inclusive. 001 is read as the number 1, so the
        ' leading zeros change nothing.
        SQL = SQL & " and " & " tb1.HCD between 001 and 299 "

        ' Only DIV = 00 rows are read and rewritten here. DIV = 04 rows with the same keys are
        ' only read, through Refer2 further down.
        SQL = SQL & " and " & " tb1.DIV = 00 " 'DIV=00の内訳のみ
        ' Everything that can fail sits inside this Try: the SELECT, the per-row conversions, each
        ' Refer2 lookup and each UPDATE. Any exception stops the loop at the current row and goes
        ' to the Catch.
        Try
            '****データーリーダーの作成****
            reader = _database.ExecuteSql2(SQL)

            ' When no row matches, the loop is skipped and the method returns True without writing
            ' anything.
            If reader.HasRows = True Then
                ' Each row's UPDATE is issued inside this loop while the reader is still open,
                ' before the next row is read. If one row fails, the rows already passed stay
                ' updated and the remaining ones are not touched.
                While reader.Read()
                    ' NENDO must hold a value that converts to Date; otherwise the cast throws
                    ' before this row is updated.
                    Dim NENDO1 As Date = CType(reader.Item("tb1_NENDO"), Date)

                    '介護系元情報取得=================================================================
                    Dim J1011 As Decimal 'J1021
                    ' J1011 is the value of this column expression in JISY081 for the same NENDO,
                    ' TCD and HCD as the current row, and it is written to J1021. Each of the
                    ' three terms is an earlier column minus a later one. Example: pairs of 10 and
                    ' 2 give 3 × 8 = 24.
                    J1011 = Refer2("JISY081", "J0011-J0015+J0071-J0075+J0171-J0175", _
                                   "NENDO = '" & reader.Item("tb1_NENDO") & "'" _
                                    & " And " & "TCD" & " = " & reader.Item("tb1_TCD") _
                                    & " And " & "HCD" & " = " & reader.Item("tb1_HCD"), _
                                    "")
                    ' J1012 is the second care-1 source figure. Together with J1011 it forms the
                    ' base that J1211 and J1215 both start from, so a change to either expression
                    ' shifts both totals and the J1021 or J1031 column alike.
                    Dim J1012 As Decimal 'J1031
                    ' J1012 nets five pairs of JISY081 columns, each later column subtracted from
                    ' its earlier one, and is written to J1031. Example: if every pair is 10 and
                    ' 2, the result is 5 × 8 = 40.
                    J1012 = Refer2("JISY081", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", _
                                   "NENDO = '" & reader.Item("tb1_NENDO") & "'" _
                                    & " And " & "TCD" & " = " & reader.Item("tb1_TCD") _
                                    & " And " & "HCD" & " = " & reader.Item("tb1_HCD"), _
                                    "")

                    '介護1号=========================================================================
                    Dim J11011 As String = reader.Item("tb1_J100101")
                    Dim J11012 As String = reader.Item("tb1_J100102")
                    Dim J11013 As String = reader.Item("tb1_J100103")
                    Dim J11014 As String = reader.Item("tb1_J100104")
                    Dim J11015 As String = reader.Item("tb1_J100105")
                    Dim J11016 As String = reader.Item("tb1_J100106")
                    Dim J11017 As String = reader.Item("tb1_J100107")
                    Dim J11018 As String = reader.Item("tb1_J100108")
                    Dim J11019 As String = reader.Item("tb1_J100109")
                    Dim J11020 As String = reader.Item("tb1_J100110")
                    Dim J11021 As String = reader.Item("tb1_J100111")
                    Dim J11022 As String = reader.Item("tb1_J100112")
                    Dim J11023 As String = reader.Item("tb1_J100113")
                    Dim J11024 As String = reader.Item("tb1_J100114")
                    Dim J11025 As String = reader.Item("tb1_J100115")

                    '内訳３要素集約=================================================================
                    '１号
                    Dim J11041 As Decimal = reader.Item("tb1_J104101")
                    ' Each reader value here is converted implicitly to Decimal. A NULL in any of
                    ' these columns comes back as DBNull, and the conversion throws. That
                    ' exception ends the run at this row, while earlier rows keep their updates.
                    Dim J11042 As Decimal = reader.Item("tb1_J104102")
                    Dim J11043 As Decimal = reader.Item("tb1_J104103")
                    Dim J11044 As Decimal = reader.Item("tb1_J104104")
                    Dim J11045 As Decimal = reader.Item("tb1_J104105")
                    Dim J11046 As Decimal = reader.Item("tb1_J104106")
                    Dim J11047 As Decimal = reader.Item("tb1_J104107")
                    Dim J11048 As Decimal = reader.Item("tb1_J104108")
                    Dim J11049 As Decimal = reader.Item("tb1_J104109")
                    Dim J11050 As Decimal = reader.Item("tb1_J104110")
                    Dim J11051 As Decimal = reader.Item("tb1_J104111")
                    Dim J11052 As Decimal = reader.Item("tb1_J104112")
                    Dim J11053 As Decimal = reader.Item("tb1_J104113")
                    Dim J11054 As Decimal = reader.Item("tb1_J104114")
                    Dim J11055 As Decimal = reader.Item("tb1_J104115")

                    '２号
                    Dim J10201 As Decimal = reader.Item("tb1_J104201")
                    ' These fifteen values are never held in a named subtotal. They are added
                    ' together directly inside the J1202 fragment of the UPDATE text, so their sum
                    ' exists only in that fragment.
                    Dim J10202 As Decimal = reader.Item("tb1_J104202")
                    Dim J10203 As Decimal = reader.Item("tb1_J104203")
                    Dim J10204 As Decimal = reader.Item("tb1_J104204")
                    Dim J10205 As Decimal = reader.Item("tb1_J104205")
                    Dim J10206 As Decimal = reader.Item("tb1_J104206")
                    Dim J10207 As Decimal = reader.Item("tb1_J104207")
                    Dim J10208 As Decimal = reader.Item("tb1_J104208")
                    Dim J10209 As Decimal = reader.Item("tb1_J104209")
                    Dim J10210 As Decimal = reader.Item("tb1_J104210")
                    Dim J10211 As Decimal = reader.Item("tb1_J104211")
                    Dim J10212 As Decimal = reader.Item("tb1_J104212")
                    Dim J10213 As Decimal = reader.Item("tb1_J104213")
                    Dim J10214 As Decimal = reader.Item("tb1_J104214")
                    Dim J10215 As Decimal = reader.Item("tb1_J104215")

                    ' The J1047xx values follow the same pattern and are summed only where the
                    ' J1207 fragment is built. Changing the index range means editing the select
                    ' list, these reads and that sum together.
                    Dim J10701 As Decimal = reader.Item("tb1_J104701")
                    Dim J10702 As Decimal = reader.Item("tb1_J104702")
                    Dim J10703 As Decimal = reader.Item("tb1_J104703")
                    Dim J10704 As Decimal = reader.Item("tb1_J104704")
                    Dim J10705 As Decimal = reader.Item("tb1_J104705")
                    Dim J10706 As Decimal = reader.Item("tb1_J104706")
                    Dim J10707 As Decimal = reader.Item("tb1_J104707")
                    Dim J10708 As Decimal = reader.Item("tb1_J104708")
                    Dim J10709 As Decimal = reader.Item("tb1_J104709")
                    Dim J10710 As Decimal = reader.Item("tb1_J104710")
                    Dim J10711 As Decimal = reader.Item("tb1_J104711")
                    Dim J10712 As Decimal = reader.Item("tb1_J104712")
                    Dim J10713 As Decimal = reader.Item("tb1_J104713")
                    Dim J10714 As Decimal = reader.Item("tb1_J104714")
                    Dim J10715 As Decimal = reader.Item("tb1_J104715")

                    ' The J1048xx values are summed only into the J1208 fragment. They take no
                    ' part in the J1211 or J1215 totals.
                    Dim J10801 As Decimal = reader.Item("tb1_J104801")
                    Dim J10802 As Decimal = reader.Item("tb1_J104802")
                    Dim J10803 As Decimal = reader.Item("tb1_J104803")
                    Dim J10804 As Decimal = reader.Item("tb1_J104804")
                    Dim J10805 As Decimal = reader.Item("tb1_J104805")
                    Dim J10806 As Decimal = reader.Item("tb1_J104806")
                    Dim J10807 As Decimal = reader.Item("tb1_J104807")
                    Dim J10808 As Decimal = reader.Item("tb1_J104808")
                    Dim J10809 As Decimal = reader.Item("tb1_J104809")
                    Dim J10810 As Decimal = reader.Item("tb1_J104810")
                    Dim J10811 As Decimal = reader.Item("tb1_J104811")
                    Dim J10812 As Decimal = reader.Item("tb1_J104812")
                    Dim J10813 As Decimal = reader.Item("tb1_J104813")
                    Dim J10814 As Decimal = reader.Item("tb1_J104814")
                    Dim J10815 As Decimal = reader.Item("tb1_J104815")

                    '３号
                    Dim J10401 As Decimal = reader.Item("tb1_J104401")
                    Dim J10402 As Decimal = reader.Item("tb1_J104402")
                    Dim J10403 As Decimal = reader.Item("tb1_J104403")
                    Dim J10404 As Decimal = reader.Item("tb1_J104404")
                    Dim J10405 As Decimal = reader.Item("tb1_J104405")
                    Dim J10406 As Decimal = reader.Item("tb1_J104406")
                    Dim J10407 As Decimal = reader.Item("tb1_J104407")
                    Dim J10408 As Decimal = reader.Item("tb1_J104408")
                    Dim J10409 As Decimal = reader.Item("tb1_J104409")
                    Dim J10410 As Decimal = reader.Item("tb1_J104410")
                    Dim J10411 As Decimal = reader.Item("tb1_J104411")
                    Dim J10412 As Decimal = reader.Item("tb1_J104412")
                    Dim J10413 As Decimal = reader.Item("tb1_J104413")
                    Dim J10414 As Decimal = reader.Item("tb1_J104414")
                    Dim J10415 As Decimal = reader.Item("tb1_J104415")

                    '４号
                    Dim J10501 As Decimal = reader.Item("tb1_J104501")
                    ' J10501 through J10515 add up to J12011 below. J1215 uses this group, whereas
                    ' J1211 uses the J1041xx subtotal. Example: J1041xx summing to 30 and J1045xx
                    ' summing to 70 give J1211 and J1215 that differ by 40.
                    Dim J10502 As Decimal = reader.Item("tb1_J104502")
                    Dim J10503 As Decimal = reader.Item("tb1_J104503")
                    Dim J10504 As Decimal = reader.Item("tb1_J104504")
                    Dim J10505 As Decimal = reader.Item("tb1_J104505")
                    Dim J10506 As Decimal = reader.Item("tb1_J104506")
                    Dim J10507 As Decimal = reader.Item("tb1_J104507")
                    Dim J10508 As Decimal = reader.Item("tb1_J104508")
                    Dim J10509 As Decimal = reader.Item("tb1_J104509")
                    Dim J10510 As Decimal = reader.Item("tb1_J104510")
                    Dim J10511 As Decimal = reader.Item("tb1_J104511")
                    Dim J10512 As Decimal = reader.Item("tb1_J104512")
                    Dim J10513 As Decimal = reader.Item("tb1_J104513")
                    Dim J10514 As Decimal = reader.Item("tb1_J104514")
                    Dim J10515 As Decimal = reader.Item("tb1_J104515")

                    '小計=================================================================
                    Dim J112011 As Decimal = J11041 + J11042 + J11043 + J11044 + J11045 _
                                           + J11046 + J11047 + J11048 + J11049 + J11050 _
                                           + J11051 + J11052 + J11053 + J11054 + J11055

                    '計=================================================================
                    Dim J12011 As Decimal = J10501 + J10502 + J10503 + J10504 + J10505 _
                                          + J10506 + J10507 + J10508 + J10509 + J10510 _
                                          + J10511 + J10512 + J10513 + J10514 + J10515

                    ' J2011 is the first care-2 source figure. It is written on its own to J2021
                    ' and is also a term of both J2211 and J2215, so the one lookup result appears
                    ' in three columns.
                    Dim J2011 As Decimal '= Refer(TCD,HCD)
                    ' J2011 uses the same expression as J1011 but reads it from JISY0812. It is
                    ' written to J2021.
                    J2011 = Refer2("JISY0812", "J0011-J0015+J0071-J0075+J0171-J0175", _
                                   "NENDO = '" & reader.Item("tb1_NENDO") & "'" _
                                    & " And " & "TCD" & " = " & reader.Item("tb1_TCD") _
                                    & " And " & "HCD" & " = " & reader.Item("tb1_HCD"), _
                                    "")
                    ' J2012 is the second care-2 source figure. It is written to J2031 and also
                    ' added into J2211 and J2215. It uses the same five-pair expression that J1012
                    ' reads from JISY081.
                    Dim J2012 As Decimal '= Refer(TCD,HCD)
                    ' J2012 uses the same expression as J1012 but reads it from JISY0812. It is
                    ' written to J2031.
                    J2012 = Refer2("JISY0812", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", _
                                   "NENDO = '" & reader.Item("tb1_NENDO") & "'" _
                                    & " And " & "TCD" & " = " & reader.Item("tb1_TCD") _
                                    & " And " & "HCD" & " = " & reader.Item("tb1_HCD"), _
                                    "")

                    '介護2号=========================================================================
                    Dim J20011 As String = reader.Item("tb1_J200101")
                    Dim J20012 As String = reader.Item("tb1_J200102")
                    Dim J20013 As String = reader.Item("tb1_J200103")
                    Dim J20014 As String = reader.Item("tb1_J200104")
                    Dim J20015 As String = reader.Item("tb1_J200105")
                    Dim J20016 As String = reader.Item("tb1_J200106")
                    Dim J20017 As String = reader.Item("tb1_J200107")
                    Dim J20018 As String = reader.Item("tb1_J200108")
                    Dim J20019 As String = reader.Item("tb1_J200109")
                    Dim J20020 As String = reader.Item("tb1_J200110")
                    Dim J20021 As String = reader.Item("tb1_J200111")
                    Dim J20022 As String = reader.Item("tb1_J200112")
                    Dim J20023 As String = reader.Item("tb1_J200113")
                    Dim J20024 As String = reader.Item("tb1_J200114")
                    Dim J20025 As String = reader.Item("tb1_J200115")


                    '内訳３要素集約=================================================================
                    '１号
                    Dim J14101 As Decimal = reader.Item("tb1_J204101")
                    ' The J2041xx values read here are added into J022011 below. That sum is
                    ' written to J2201 and is also the third term of J2211.
                    Dim J14102 As Decimal = reader.Item("tb1_J204102")
                    Dim J14103 As Decimal = reader.Item("tb1_J204103")
                    Dim J14104 As Decimal = reader.Item("tb1_J204104")
                    Dim J14105 As Decimal = reader.Item("tb1_J204105")
                    Dim J14106 As Decimal = reader.Item("tb1_J204106")
                    Dim J14107 As Decimal = reader.Item("tb1_J204107")
                    Dim J14108 As Decimal = reader.Item("tb1_J204108")
                    Dim J14109 As Decimal = reader.Item("tb1_J204109")
                    Dim J14110 As Decimal = reader.Item("tb1_J204110")
                    Dim J14111 As Decimal = reader.Item("tb1_J204111")
                    Dim J14112 As Decimal = reader.Item("tb1_J204112")
                    Dim J14113 As Decimal = reader.Item("tb1_J204113")
                    Dim J14114 As Decimal = reader.Item("tb1_J204114")
                    Dim J14115 As Decimal = reader.Item("tb1_J204115")

                    '２号
                    Dim J24201 As Decimal = reader.Item("tb1_J204201")
                    ' The J2042xx values feed only J022021. Like any Decimal read here, a NULL
                    ' column makes the implicit conversion throw and stops the run at this row.
                    Dim J24202 As Decimal = reader.Item("tb1_J204202")
                    Dim J24203 As Decimal = reader.Item("tb1_J204203")
                    Dim J24204 As Decimal = reader.Item("tb1_J204204")
                    Dim J24205 As Decimal = reader.Item("tb1_J204205")
                    Dim J24206 As Decimal = reader.Item("tb1_J204206")
                    Dim J24207 As Decimal = reader.Item("tb1_J204207")
                    Dim J24208 As Decimal = reader.Item("tb1_J204208")
                    Dim J24209 As Decimal = reader.Item("tb1_J204209")
                    Dim J24210 As Decimal = reader.Item("tb1_J204210")
                    Dim J24211 As Decimal = reader.Item("tb1_J204211")
                    Dim J24212 As Decimal = reader.Item("tb1_J204212")
                    Dim J24213 As Decimal = reader.Item("tb1_J204213")
                    Dim J24214 As Decimal = reader.Item("tb1_J204214")
                    Dim J24215 As Decimal = reader.Item("tb1_J204215")

                    '３号
                    Dim J24701 As Decimal = reader.Item("tb1_J204701")
                    ' The J2047xx values are summed inline into J2207 when the UPDATE text is
                    ' built. They are not held in a named subtotal.
                    Dim J24702 As Decimal = reader.Item("tb1_J204702")
                    Dim J24703 As Decimal = reader.Item("tb1_J204703")
                    Dim J24704 As Decimal = reader.Item("tb1_J204704")
                    Dim J24705 As Decimal = reader.Item("tb1_J204705")
                    Dim J24706 As Decimal = reader.Item("tb1_J204706")
                    Dim J24707 As Decimal = reader.Item("tb1_J204707")
                    Dim J24708 As Decimal = reader.Item("tb1_J204708")
                    Dim J24709 As Decimal = reader.Item("tb1_J204709")
                    Dim J24710 As Decimal = reader.Item("tb1_J204710")
                    Dim J24711 As Decimal = reader.Item("tb1_J204711")
                    Dim J24712 As Decimal = reader.Item("tb1_J204712")
                    Dim J24713 As Decimal = reader.Item("tb1_J204713")
                    Dim J24714 As Decimal = reader.Item("tb1_J204714")
                    Dim J24715 As Decimal = reader.Item("tb1_J204715")
                    '４号
                    Dim J24801 As Decimal = reader.Item("tb1_J204801")
                    ' The J2048xx values are summed inline into J2208 and contribute to no other
                    ' column.
                    Dim J24802 As Decimal = reader.Item("tb1_J204802")
                    Dim J24803 As Decimal = reader.Item("tb1_J204803")
                    Dim J24804 As Decimal = reader.Item("tb1_J204804")
                    Dim J24805 As Decimal = reader.Item("tb1_J204805")
                    Dim J24806 As Decimal = reader.Item("tb1_J204806")
                    Dim J24807 As Decimal = reader.Item("tb1_J204807")
                    Dim J24808 As Decimal = reader.Item("tb1_J204808")
                    Dim J24809 As Decimal = reader.Item("tb1_J204809")
                    Dim J24810 As Decimal = reader.Item("tb1_J204810")
                    Dim J24811 As Decimal = reader.Item("tb1_J204811")
                    Dim J24812 As Decimal = reader.Item("tb1_J204812")
                    Dim J24813 As Decimal = reader.Item("tb1_J204813")
                    Dim J24814 As Decimal = reader.Item("tb1_J204814")
                    Dim J24815 As Decimal = reader.Item("tb1_J204815")

                    Dim J24401 As Decimal = reader.Item("tb1_J204401")
                    Dim J24402 As Decimal = reader.Item("tb1_J204402")
                    Dim J24403 As Decimal = reader.Item("tb1_J204403")
                    Dim J24404 As Decimal = reader.Item("tb1_J204404")
                    Dim J24405 As Decimal = reader.Item("tb1_J204405")
                    Dim J24406 As Decimal = reader.Item("tb1_J204406")
                    Dim J24407 As Decimal = reader.Item("tb1_J204407")
                    Dim J24408 As Decimal = reader.Item("tb1_J204408")
                    Dim J24409 As Decimal = reader.Item("tb1_J204409")
                    Dim J24410 As Decimal = reader.Item("tb1_J204410")
                    Dim J24411 As Decimal = reader.Item("tb1_J204411")
                    Dim J24412 As Decimal = reader.Item("tb1_J204412")
                    Dim J24413 As Decimal = reader.Item("tb1_J204413")
                    Dim J24414 As Decimal = reader.Item("tb1_J204414")
                    Dim J24415 As Decimal = reader.Item("tb1_J204415")

                    ' The J2045xx values are summed into J032011 below. That single value goes to
                    ' J2205 and also into J2215.
                    Dim J24501 As Decimal = reader.Item("tb1_J204501")
                    Dim J24502 As Decimal = reader.Item("tb1_J204502")
                    Dim J24503 As Decimal = reader.Item("tb1_J204503")
                    Dim J24504 As Decimal = reader.Item("tb1_J204504")
                    Dim J24505 As Decimal = reader.Item("tb1_J204505")
                    Dim J24506 As Decimal = reader.Item("tb1_J204506")
                    Dim J24507 As Decimal = reader.Item("tb1_J204507")
                    Dim J24508 As Decimal = reader.Item("tb1_J204508")
                    Dim J24509 As Decimal = reader.Item("tb1_J204509")
                    Dim J24510 As Decimal = reader.Item("tb1_J204510")
                    Dim J24511 As Decimal = reader.Item("tb1_J204511")
                    Dim J24512 As Decimal = reader.Item("tb1_J204512")
                    Dim J24513 As Decimal = reader.Item("tb1_J204513")
                    Dim J24514 As Decimal = reader.Item("tb1_J204514")
                    Dim J24515 As Decimal = reader.Item("tb1_J204515")

                    '小計=================================================================
                    Dim J022011 As Decimal = J14101 + J14102 + J14103 + J14104 + J14105 _
                                           + J14106 + J14107 + J14108 + J14109 + J14110 _
                                           + J14111 + J14112 + J14113 + J14114 + J14115
                    ' J022021 is the sum of the fifteen J2042xx columns and becomes J2202.
                    Dim J022021 As Decimal = J24201 + J24202 + J24203 + J24204 + J24205 _
                                           + J24206 + J24207 + J24208 + J24209 + J24210 _
                                           + J24211 + J24212 + J24213 + J24214 + J24215

                    '計=================================================================
                    Dim J032011 As Decimal = J24501 + J24502 + J24503 + J24504 + J24505 _
                                          + J24506 + J24507 + J24508 + J24509 + J24510 _
                                          + J24511 + J24512 + J24513 + J24514 + J24515



                    'Update予約
                    Dim KousinSQL As String = "UPDATE JISY07001 SET "

                    ' J1021 and J1031 receive the JISY081 figures computed above. J2021 and J2031
                    ' further down receive the JISY0812 ones.
                    KousinSQL = KousinSQL & " J1021 =  " & J1011
                    ' Each Decimal is turned into text by the concatenation itself. With J1012 =
                    ' 40, the fragment appended is ",J1031 =  40", and the same happens for every
                    ' column that follows.
                    KousinSQL = KousinSQL & ",J1031 =  " & J1012
                    ' J1201 receives J112011, and J1211 below adds the same variable. For every
                    ' updated row, J1211 minus J1201 therefore equals J1011 + J1012. Example: 180
                    ' − 30 = 150 = 100 + 50.
                    KousinSQL = KousinSQL & ",J1201 =  " & J112011
                    ' J1202, J1207 and J1208 each sum one fifteen-column group: J1042xx, J1047xx
                    ' and J1048xx in that order. Each group runs from item 01 to 15, so a new item
                    ' needs an entry in the select list, a read and a term in the sum.
                    KousinSQL = KousinSQL & ",J1202 =  " & (J10201 + J10202 + J10203 + J10204 + J10205 _
                                                            + J10206 + J10207 + J10208 + J10209 + J10210 _
                                                            + J10211 + J10212 + J10213 + J10214 + J10215)
                    ' The J1207 sum goes only into its own column. Neither J1211 nor J1215
                    ' includes it, so changing this group leaves those totals unchanged.
                    KousinSQL = KousinSQL & ",J1207 =  " & (J10701 + J10702 + J10703 + J10704 + J10705 _
                                                            + J10706 + J10707 + J10708 + J10709 + J10710 _
                                                            + J10711 + J10712 + J10713 + J10714 + J10715)
                    ' The J1208 sum is likewise confined to its own column and has no part in any
                    ' total written by this statement.
                    KousinSQL = KousinSQL & ",J1208 =  " & (J10801 + J10802 + J10803 + J10804 + J10805 _
                                                            + J10806 + J10807 + J10808 + J10809 + J10810 _
                                                            + J10811 + J10812 + J10813 + J10814 + J10815)
                    ' J1205 receives J12011, which J1215 also adds. So J1215 minus J1205 equals
                    ' J1011 + J1012, the same base that separates J1211 from J1201. Example: 220 −
                    ' 70 = 150.
                    KousinSQL = KousinSQL & ",J1205 =  " & J12011
                    ' The care-1 totals J1211 and J1215 take nothing from the DIV = 04 row; only
                    ' J2211 and J2215 below do. Example for J1211: J1011 100, J1012 50 and J112011
                    ' 30 give 180.
                    KousinSQL = KousinSQL & ",J1211 =  " & (J1011 + J1012 + J112011)
                    ' J1215 uses J12011, the sum of the J1045xx group, where J1211 uses the
                    ' J1041xx subtotal. Example: 100 + 50 + 70 = 220.
                    KousinSQL = KousinSQL & ",J1215 =  " & (J1011 + J1012 + J12011)


                    ' J1221 is copied from JISY081 as J0063 + J0123. J2221 below is the same
                    ' expression taken from JISY0812. Neither depends on the detail columns of the
                    ' current row.
                    KousinSQL = KousinSQL & ",J1221 =  " & Refer2("JISY081", "J0063+J0123", _
                                   "NENDO = '" & reader.Item("tb1_NENDO") & "'" _
                                    & " And " & "TCD" & " = " & reader.Item("tb1_TCD") _
                                    & " And " & "HCD" & " = " & reader.Item("tb1_HCD"), _
                                    "")

                    ' The care-2 source figures come from JISY0812, unlike the care-1 figures,
                    ' which come from JISY081.
                    KousinSQL = KousinSQL & ",J2021 =  " & J2011
                    ' J2031 receives J2012 as text. Both J2021 and J2031 are also folded into
                    ' J2211 and J2215, so all four columns depend on the same two JISY0812
                    ' lookups.
                    KousinSQL = KousinSQL & ",J2031 =  " & J2012

                    ' J2201 gets this row's J022011. J2211 below adds the J2201 stored on the DIV
                    ' = 04 row, not this value a second time. Example: with J022011 = 40 and a DIV
                    ' 04 J2201 of 10, J2201 becomes 40 and the J2211 term adds 10.
                    KousinSQL = KousinSQL & ",J2201 =  " & J022011
                    ' J2202 gets J022021, the fifteen-column J2042xx sum. No total in this
                    ' statement uses it again.
                    KousinSQL = KousinSQL & ",J2202 =  " & J022021
                    ' J2207 and J2208 each sum one fifteen-column group, J2047xx and J2048xx.
                    KousinSQL = KousinSQL & ",J2207 =  " & (J24701 + J24702 + J24703 + J24704 + J24705 _
                                                            + J24706 + J24707 + J24708 + J24709 + J24710 _
                                                            + J24711 + J24712 + J24713 + J24714 + J24715)
                    ' J2208 receives the J2048xx sum directly. Like J2207, it is excluded from
                    ' both care-2 totals.
                    KousinSQL = KousinSQL & ",J2208 =  " & (J24801 + J24802 + J24803 + J24804 + J24805 _
                                                            + J24806 + J24807 + J24808 + J24809 + J24810 _
                                                            + J24811 + J24812 + J24813 + J24814 + J24815)
                    ' J2205 gets J032011. Unlike care 1, J2215 minus J2205 is J2011 + J2012 plus
                    ' the DIV = 04 row's J2205. Example: 350 − 55 = 200 + 80 + 15.
                    KousinSQL = KousinSQL & ",J2205 =  " & J032011
                    ' J2211 adds the J2201 value already stored on the DIV = 04 row with the same
                    ' NENDO, TCD and HCD. That is added on top of this row's two source figures
                    ' and its care-2 subtotal. Example: J2011 200, J2012 80, J022011 40 and a DIV
                    ' 04 J2201 of 10 give 330. The DIV 04 row is never rewritten by this method,
                    ' so whatever it holds when this runs is what gets added.
                    KousinSQL = KousinSQL & ",J2211 =  " & (J2011 + J2012 + J022011 _
                                                            + Refer2("JISY07001", "J2201", _
                                                                     "NENDO = '" & reader.Item("tb1_NENDO") & "'" _
                                                                     & " And " & "TCD" & " = " & reader.Item("tb1_TCD") _
                                                                     & " And " & "HCD" & " = " & reader.Item("tb1_HCD") _
                                                                     & " And " & "DIV" & " = " & "04", ""))
                    ' J2215 follows the same pattern as J2211 but uses J032011 and the J2205 of
                    ' the DIV = 04 row. Example: 200 + 80 + 55 + 15 = 350.
                    KousinSQL = KousinSQL & ",J2215 =  " & (J2011 + J2012 + J032011 _
                                                            + Refer2("JISY07001", "J2205", _
                                                                     "NENDO = '" & reader.Item("tb1_NENDO") & "'" _
                                                                     & " And " & "TCD" & " = " & reader.Item("tb1_TCD") _
                                                                     & " And " & "HCD" & " = " & reader.Item("tb1_HCD") _
                                                                     & " And " & "DIV" & " = " & "04", ""))

                    ' J2221 is the JISY0812 value of J0063 + J0123 for the same key. Unlike J2211
                    ' and J2215, it adds no DIV = 04 term and no figure read from the current row.
                    KousinSQL = KousinSQL & ",J2221 =  " & Refer2("JISY0812", "J0063+J0123", _
                                   "NENDO = '" & reader.Item("tb1_NENDO") & "'" _
                                    & " And " & "TCD" & " = " & reader.Item("tb1_TCD") _
                                    & " And " & "HCD" & " = " & reader.Item("tb1_HCD"), _
                                    "")

                    ' The update is keyed by PKSEQ alone, so it changes exactly the row just read
                    ' and never a DIV = 04 row.
                    KousinSQL += " where PKSEQ = " & reader.Item("tb1_PKSEQ") & ";"
                    '*** 実行 ***
                    _database.ExecuteSql(KousinSQL)
                End While
            End If
            ' result becomes True only after every selected row has been processed. A failure
            ' never reaches the Return because the Catch rethrows, so the method either returns
            ' True or throws; it never returns False.
            result = True
        Catch ex As Exception
                ' The new exception puts the method name in front of the message and keeps the
                ' original as InnerException, so the root cause stays reachable.
                Throw New Exception("J06001更51" & " " & ex.Message(), ex)
        Finally
            ' The reader is disposed on success and on failure alike. It is still Nothing here
            ' only if ExecuteSql2 itself threw.
            If reader IsNot Nothing Then
                ' Disposing closes the reader after the last UPDATE has run. Because the updates
                ' are issued while the reader is open, the reader must not be released before the
                ' loop ends.
                reader.Dispose()
            End If
        End Try
        ' The value returned is the one result held when the Try finished. It is set only on the
        ' success path, since any failure leaves through the rethrow in the Catch.
        Return (result)
    End Function

End Class

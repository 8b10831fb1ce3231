' Resets most of the result columns of HENY08001 rows for the current fiscal year and prefecture,
' leaving a few column groups as they are. One SELECT picks the target rows: either a single
' insurer or every insurer whose SEL flag in 保険者マスタ is 1, depending on gikbn1. While reading those
' rows, the code builds one UPDATE per row, keyed by PKSEQ, and sends it through _database. Groups
' H1001–H1004 and H1040 are set to empty strings, groups H1041–H1043 and H1046–H1047 are set to 0,
' and H1044, H1048 and H1049 are written back with the values just read. FiscalYear,
' PrefectureNumber, InsurerNumber and _database come from the rest of the partial class and must
' be set before the call.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' gikbn1 selects the scope: 0 limits the work to InsurerNumber, 1 covers every insurer flagged
    ''' with SEL = 1 in 保険者マスタ, and any other value matches no rows. It returns True once every
    ''' matched row has been updated. On failure it throws instead of returning False.
    ''' </summary>
    Public Function H07更CL1(gikbn1 As Integer) As Boolean

        ' Declared outside the Try so the Finally block can dispose it even when ExecuteSql2 or a
        ' later step throws. It stays Nothing if the query never returns a reader.
        Dim myRd As OdbcDataReader = Nothing
        ' Stays False unless the Try block runs to the end. Because the Catch rethrows, callers in
        ' practice see either True or an exception.
        Dim judge As Boolean = False

        ' Holds the SELECT text first. Inside the loop it is reused for each UPDATE statement, so
        ' the SELECT text is gone once reading starts.
        Dim sSql As String

        ' Each column gets an alias with a tb1_ prefix, and the reader is indexed by those aliases
        ' below. Renaming a column here means changing the matching myRd("tb1_...") lookups too.
        sSql = "select "
        ' PKSEQ is the only value the UPDATE uses in its WHERE clause. Every update touches
        ' exactly the row it was read from, so this column must stay in the select list.
        sSql = sSql & " tb1.PKSEQ as tb1_PKSEQ"
        ' NENDO, TCD, HCD and DIV are read so the UPDATE can assign each its own current value,
        ' which leaves these key-like columns as they were.
        sSql = sSql & ",tb1.NENDO as tb1_NENDO"
        sSql = sSql & ",tb1.TUKI as tb1_TUKI"
        sSql = sSql & ",tb1.TCD as tb1_TCD"
        sSql = sSql & ",tb1.HCD as tb1_HCD"
        sSql = sSql & ",tb1.DIV as tb1_DIV"
        ' Each H-group has fifteen columns with suffixes 01 to 15. The groups H1001 to H1004
        ' selected here are all set to '' by the update.
        sSql = sSql & ",tb1.H100101 as tb1_H100101"
        sSql = sSql & ",tb1.H100102 as tb1_H100102"
        sSql = sSql & ",tb1.H100103 as tb1_H100103"
        sSql = sSql & ",tb1.H100104 as tb1_H100104"
        sSql = sSql & ",tb1.H100105 as tb1_H100105"
        sSql = sSql & ",tb1.H100106 as tb1_H100106"
        sSql = sSql & ",tb1.H100107 as tb1_H100107"
        sSql = sSql & ",tb1.H100108 as tb1_H100108"
        sSql = sSql & ",tb1.H100109 as tb1_H100109"
        sSql = sSql & ",tb1.H100110 as tb1_H100110"
        sSql = sSql & ",tb1.H100111 as tb1_H100111"
        sSql = sSql & ",tb1.H100112 as tb1_H100112"
        sSql = sSql & ",tb1.H100113 as tb1_H100113"
        sSql = sSql & ",tb1.H100114 as tb1_H100114"
        sSql = sSql & ",tb1.H100115 as tb1_H100115"
        sSql = sSql & ",tb1.H100201 as tb1_H100201"
        sSql = sSql & ",tb1.H100202 as tb1_H100202"
        sSql = sSql & ",tb1.H100203 as tb1_H100203"
        sSql = sSql & ",tb1.H100204 as tb1_H100204"
        sSql = sSql & ",tb1.H100205 as tb1_H100205"
        sSql = sSql & ",tb1.H100206 as tb1_H100206"
        sSql = sSql & ",tb1.H100207 as tb1_H100207"
        sSql = sSql & ",tb1.H100208 as tb1_H100208"
        sSql = sSql & ",tb1.H100209 as tb1_H100209"
        sSql = sSql & ",tb1.H100210 as tb1_H100210"
        sSql = sSql & ",tb1.H100211 as tb1_H100211"
        sSql = sSql & ",tb1.H100212 as tb1_H100212"
        sSql = sSql & ",tb1.H100213 as tb1_H100213"
        sSql = sSql & ",tb1.H100214 as tb1_H100214"
        sSql = sSql & ",tb1.H100215 as tb1_H100215"
        sSql = sSql & ",tb1.H100301 as tb1_H100301"
        sSql = sSql & ",tb1.H100302 as tb1_H100302"
        sSql = sSql & ",tb1.H100303 as tb1_H100303"
        sSql = sSql & ",tb1.H100304 as tb1_H100304"
        sSql = sSql & ",tb1.H100305 as tb1_H100305"
        sSql = sSql & ",tb1.H100306 as tb1_H100306"
        sSql = sSql & ",tb1.H100307 as tb1_H100307"
        sSql = sSql & ",tb1.H100308 as tb1_H100308"
        sSql = sSql & ",tb1.H100309 as tb1_H100309"
        sSql = sSql & ",tb1.H100310 as tb1_H100310"
        sSql = sSql & ",tb1.H100311 as tb1_H100311"
        sSql = sSql & ",tb1.H100312 as tb1_H100312"
        sSql = sSql & ",tb1.H100313 as tb1_H100313"
        sSql = sSql & ",tb1.H100314 as tb1_H100314"
        sSql = sSql & ",tb1.H100315 as tb1_H100315"
        sSql = sSql & ",tb1.H100401 as tb1_H100401"
        sSql = sSql & ",tb1.H100402 as tb1_H100402"
        sSql = sSql & ",tb1.H100403 as tb1_H100403"
        sSql = sSql & ",tb1.H100404 as tb1_H100404"
        sSql = sSql & ",tb1.H100405 as tb1_H100405"
        sSql = sSql & ",tb1.H100406 as tb1_H100406"
        sSql = sSql & ",tb1.H100407 as tb1_H100407"
        sSql = sSql & ",tb1.H100408 as tb1_H100408"
        sSql = sSql & ",tb1.H100409 as tb1_H100409"
        sSql = sSql & ",tb1.H100410 as tb1_H100410"
        sSql = sSql & ",tb1.H100411 as tb1_H100411"
        sSql = sSql & ",tb1.H100412 as tb1_H100412"
        sSql = sSql & ",tb1.H100413 as tb1_H100413"
        sSql = sSql & ",tb1.H100414 as tb1_H100414"
        sSql = sSql & ",tb1.H100415 as tb1_H100415"
        ' H1040 is set to '' like the H100x groups. H1041 to H1043 after it are set to numeric 0.
        sSql = sSql & ",tb1.H104001 as tb1_H104001"
        sSql = sSql & ",tb1.H104002 as tb1_H104002"
        sSql = sSql & ",tb1.H104003 as tb1_H104003"
        sSql = sSql & ",tb1.H104004 as tb1_H104004"
        sSql = sSql & ",tb1.H104005 as tb1_H104005"
        sSql = sSql & ",tb1.H104006 as tb1_H104006"
        sSql = sSql & ",tb1.H104007 as tb1_H104007"
        sSql = sSql & ",tb1.H104008 as tb1_H104008"
        sSql = sSql & ",tb1.H104009 as tb1_H104009"
        sSql = sSql & ",tb1.H104010 as tb1_H104010"
        sSql = sSql & ",tb1.H104011 as tb1_H104011"
        sSql = sSql & ",tb1.H104012 as tb1_H104012"
        sSql = sSql & ",tb1.H104013 as tb1_H104013"
        sSql = sSql & ",tb1.H104014 as tb1_H104014"
        sSql = sSql & ",tb1.H104015 as tb1_H104015"
        sSql = sSql & ",tb1.H104101 as tb1_H104101"
        sSql = sSql & ",tb1.H104102 as tb1_H104102"
        sSql = sSql & ",tb1.H104103 as tb1_H104103"
        sSql = sSql & ",tb1.H104104 as tb1_H104104"
        sSql = sSql & ",tb1.H104105 as tb1_H104105"
        sSql = sSql & ",tb1.H104106 as tb1_H104106"
        sSql = sSql & ",tb1.H104107 as tb1_H104107"
        sSql = sSql & ",tb1.H104108 as tb1_H104108"
        sSql = sSql & ",tb1.H104109 as tb1_H104109"
        sSql = sSql & ",tb1.H104110 as tb1_H104110"
        sSql = sSql & ",tb1.H104111 as tb1_H104111"
        sSql = sSql & ",tb1.H104112 as tb1_H104112"
        sSql = sSql & ",tb1.H104113 as tb1_H104113"
        sSql = sSql & ",tb1.H104114 as tb1_H104114"
        sSql = sSql & ",tb1.H104115 as tb1_H104115"
        sSql = sSql & ",tb1.H104201 as tb1_H104201"
        sSql = sSql & ",tb1.H104202 as tb1_H104202"
        sSql = sSql & ",tb1.H104203 as tb1_H104203"
        sSql = sSql & ",tb1.H104204 as tb1_H104204"
        sSql = sSql & ",tb1.H104205 as tb1_H104205"
        sSql = sSql & ",tb1.H104206 as tb1_H104206"
        sSql = sSql & ",tb1.H104207 as tb1_H104207"
        sSql = sSql & ",tb1.H104208 as tb1_H104208"
        sSql = sSql & ",tb1.H104209 as tb1_H104209"
        sSql = sSql & ",tb1.H104210 as tb1_H104210"
        sSql = sSql & ",tb1.H104211 as tb1_H104211"
        sSql = sSql & ",tb1.H104212 as tb1_H104212"
        sSql = sSql & ",tb1.H104213 as tb1_H104213"
        sSql = sSql & ",tb1.H104214 as tb1_H104214"
        sSql = sSql & ",tb1.H104215 as tb1_H104215"
        sSql = sSql & ",tb1.H104301 as tb1_H104301"
        sSql = sSql & ",tb1.H104302 as tb1_H104302"
        sSql = sSql & ",tb1.H104303 as tb1_H104303"
        sSql = sSql & ",tb1.H104304 as tb1_H104304"
        sSql = sSql & ",tb1.H104305 as tb1_H104305"
        sSql = sSql & ",tb1.H104306 as tb1_H104306"
        sSql = sSql & ",tb1.H104307 as tb1_H104307"
        sSql = sSql & ",tb1.H104308 as tb1_H104308"
        sSql = sSql & ",tb1.H104309 as tb1_H104309"
        sSql = sSql & ",tb1.H104310 as tb1_H104310"
        sSql = sSql & ",tb1.H104311 as tb1_H104311"
        sSql = sSql & ",tb1.H104312 as tb1_H104312"
        sSql = sSql & ",tb1.H104313 as tb1_H104313"
        sSql = sSql & ",tb1.H104314 as tb1_H104314"
        sSql = sSql & ",tb1.H104315 as tb1_H104315"
        ' H1044 is one of the groups whose values are read here and written back unchanged by the
        ' update.
        sSql = sSql & ",tb1.H104401 as tb1_H104401"
        sSql = sSql & ",tb1.H104402 as tb1_H104402"
        sSql = sSql & ",tb1.H104403 as tb1_H104403"
        sSql = sSql & ",tb1.H104404 as tb1_H104404"
        sSql = sSql & ",tb1.H104405 as tb1_H104405"
        sSql = sSql & ",tb1.H104406 as tb1_H104406"
        sSql = sSql & ",tb1.H104407 as tb1_H104407"
        sSql = sSql & ",tb1.H104408 as tb1_H104408"
        sSql = sSql & ",tb1.H104409 as tb1_H104409"
        sSql = sSql & ",tb1.H104410 as tb1_H104410"
        sSql = sSql & ",tb1.H104411 as tb1_H104411"
        sSql = sSql & ",tb1.H104412 as tb1_H104412"
        sSql = sSql & ",tb1.H104413 as tb1_H104413"
        sSql = sSql & ",tb1.H104414 as tb1_H104414"
        sSql = sSql & ",tb1.H104415 as tb1_H104415"
        ' H1046 and H1047 are zeroed by the update. H1048 and H1049, selected after them, are
        ' written back with the values read.
        sSql = sSql & ",tb1.H104601 as tb1_H104601"
        sSql = sSql & ",tb1.H104602 as tb1_H104602"
        sSql = sSql & ",tb1.H104603 as tb1_H104603"
        sSql = sSql & ",tb1.H104604 as tb1_H104604"
        sSql = sSql & ",tb1.H104605 as tb1_H104605"
        sSql = sSql & ",tb1.H104606 as tb1_H104606"
        sSql = sSql & ",tb1.H104607 as tb1_H104607"
        sSql = sSql & ",tb1.H104608 as tb1_H104608"
        sSql = sSql & ",tb1.H104609 as tb1_H104609"
        sSql = sSql & ",tb1.H104610 as tb1_H104610"
        sSql = sSql & ",tb1.H104611 as tb1_H104611"
        sSql = sSql & ",tb1.H104612 as tb1_H104612"
        sSql = sSql & ",tb1.H104613 as tb1_H104613"
        sSql = sSql & ",tb1.H104614 as tb1_H104614"
        sSql = sSql & ",tb1.H104615 as tb1_H104615"
        sSql = sSql & ",tb1.H104701 as tb1_H104701"
        sSql = sSql & ",tb1.H104702 as tb1_H104702"
        sSql = sSql & ",tb1.H104703 as tb1_H104703"
        sSql = sSql & ",tb1.H104704 as tb1_H104704"
        sSql = sSql & ",tb1.H104705 as tb1_H104705"
        sSql = sSql & ",tb1.H104706 as tb1_H104706"
        sSql = sSql & ",tb1.H104707 as tb1_H104707"
        sSql = sSql & ",tb1.H104708 as tb1_H104708"
        sSql = sSql & ",tb1.H104709 as tb1_H104709"
        sSql = sSql & ",tb1.H104710 as tb1_H104710"
        sSql = sSql & ",tb1.H104711 as tb1_H104711"
        sSql = sSql & ",tb1.H104712 as tb1_H104712"
        sSql = sSql & ",tb1.H104713 as tb1_H104713"
        sSql = sSql & ",tb1.H104714 as tb1_H104714"
        sSql = sSql & ",tb1.H104715 as tb1_H104715"
        sSql = sSql & ",tb1.H104801 as tb1_H104801"
        sSql = sSql & ",tb1.H104802 as tb1_H104802"
        sSql = sSql & ",tb1.H104803 as tb1_H104803"
        sSql = sSql & ",tb1.H104804 as tb1_H104804"
        sSql = sSql & ",tb1.H104805 as tb1_H104805"
        sSql = sSql & ",tb1.H104806 as tb1_H104806"
        sSql = sSql & ",tb1.H104807 as tb1_H104807"
        sSql = sSql & ",tb1.H104808 as tb1_H104808"
        sSql = sSql & ",tb1.H104809 as tb1_H104809"
        sSql = sSql & ",tb1.H104810 as tb1_H104810"
        sSql = sSql & ",tb1.H104811 as tb1_H104811"
        sSql = sSql & ",tb1.H104812 as tb1_H104812"
        sSql = sSql & ",tb1.H104813 as tb1_H104813"
        sSql = sSql & ",tb1.H104814 as tb1_H104814"
        sSql = sSql & ",tb1.H104815 as tb1_H104815"
        sSql = sSql & ",tb1.H104901 as tb1_H104901"
        sSql = sSql & ",tb1.H104902 as tb1_H104902"
        sSql = sSql & ",tb1.H104903 as tb1_H104903"
        sSql = sSql & ",tb1.H104904 as tb1_H104904"
        sSql = sSql & ",tb1.H104905 as tb1_H104905"
        sSql = sSql & ",tb1.H104906 as tb1_H104906"
        sSql = sSql & ",tb1.H104907 as tb1_H104907"
        sSql = sSql & ",tb1.H104908 as tb1_H104908"
        sSql = sSql & ",tb1.H104909 as tb1_H104909"
        sSql = sSql & ",tb1.H104910 as tb1_H104910"
        sSql = sSql & ",tb1.H104911 as tb1_H104911"
        sSql = sSql & ",tb1.H104912 as tb1_H104912"
        sSql = sSql & ",tb1.H104913 as tb1_H104913"
        sSql = sSql & ",tb1.H104914 as tb1_H104914"
        sSql = sSql & ",tb1.H104915 as tb1_H104915"
        ' All columns come from a single table alias, tb1. The correlated subquery below also uses
        ' tb1.TCD and tb1.HCD.
        sSql = sSql & " from HENY08001 as tb1"

        ' The filter is built by concatenation. FiscalYear is quoted as a string, and the numeric
        ' keys plus gikbn1 are inlined unquoted. With gikbn1 = 0 and InsurerNumber = 5, the clause
        ' reads "(tb1.HCD = 5 and 0 = 0) or (... and 0= 1)", so only HCD 5 matches. With gikbn1 =
        ' 1 the first branch becomes "1 = 0" and the subquery decides: a row qualifies only if its
        ' insurer's SEL is 1. With gikbn1 = 2 both branches are false, no rows come back, and the
        ' method still returns True.
        sSql = sSql & "  where tb1.NENDO =  '" & FiscalYear & "' " & _
                      " and  tb1.TCD =  " & PrefectureNumber.ToString & " " & _
                      " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" & _
                      " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD" & _
                      "  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) "


        ' A failure anywhere, in the SELECT or in any UPDATE, leaves the loop at that point. Rows
        ' updated before the failure keep their changes, because no transaction handling appears
        ' here.
        Try
            ' ExecuteSql2 is the call that returns a reader. ExecuteSql, used for each UPDATE
            ' below, is called without using a return value.
            myRd = _database.ExecuteSql2(sSql)

            ' When the select finds no rows, the loop is skipped and judge still becomes True. An
            ' empty result therefore counts as success.
            If myRd.HasRows = True Then
                ' One UPDATE is built and run per row read, while the reader is still on that row.
                ' Values such as PKSEQ and the kept groups therefore come from the current record.
                While myRd.Read = True

                    ' The statement is rebuilt from scratch for each row by overwriting sSql.
                    ' Nothing from the previous row's statement carries over.
                    sSql = "UPDATE HENY08001 SET "
                    ' NENDO is quoted, matching how it is compared in the WHERE clause. TCD, HCD
                    ' and DIV are inserted without quotes. Assigning the values just read means
                    ' these columns keep their current contents.
                    sSql = sSql & " NENDO =  '" & myRd("tb1_NENDO") & "'"
                    sSql = sSql & "," & "TCD =  " & myRd("tb1_TCD")
                    sSql = sSql & "," & "HCD =  " & myRd("tb1_HCD")
                    sSql = sSql & "," & "DIV =  " & myRd("tb1_DIV")
                    ' The H1001–H1004 groups (sixty columns) are set to the empty string literal
                    ' '', not to NULL or 0.
                    sSql = sSql & "," & "H100101 =  ''"
                    sSql = sSql & "," & "H100102 =  ''"
                    sSql = sSql & "," & "H100103 =  ''"
                    sSql = sSql & "," & "H100104 =  ''"
                    sSql = sSql & "," & "H100105 =  ''"
                    sSql = sSql & "," & "H100106 =  ''"
                    sSql = sSql & "," & "H100107 =  ''"
                    sSql = sSql & "," & "H100108 =  ''"
                    sSql = sSql & "," & "H100109 =  ''"
                    sSql = sSql & "," & "H100110 =  ''"
                    sSql = sSql & "," & "H100111 =  ''"
                    sSql = sSql & "," & "H100112 =  ''"
                    sSql = sSql & "," & "H100113 =  ''"
                    sSql = sSql & "," & "H100114 =  ''"
                    sSql = sSql & "," & "H100115 =  ''"
                    sSql = sSql & "," & "H100201 =  ''"
                    sSql = sSql & "," & "H100202 =  ''"
                    sSql = sSql & "," & "H100203 =  ''"
                    sSql = sSql & "," & "H100204 =  ''"
                    sSql = sSql & "," & "H100205 =  ''"
                    sSql = sSql & "," & "H100206 =  ''"
                    sSql = sSql & "," & "H100207 =  ''"
                    sSql = sSql & "," & "H100208 =  ''"
                    sSql = sSql & "," & "H100209 =  ''"
                    sSql = sSql & "," & "H100210 =  ''"
                    sSql = sSql & "," & "H100211 =  ''"
                    sSql = sSql & "," & "H100212 =  ''"
                    sSql = sSql & "," & "H100213 =  ''"
                    sSql = sSql & "," & "H100214 =  ''"
                    sSql = sSql & "," & "H100215 =  ''"
                    sSql = sSql & "," & "H100301 =  ''"
                    sSql = sSql & "," & "H100302 =  ''"
                    sSql = sSql & "," & "H100303 =  ''"
                    sSql = sSql & "," & "H100304 =  ''"
                    sSql = sSql & "," & "H100305 =  ''"
                    sSql = sSql & "," & "H100306 =  ''"
                    sSql = sSql & "," & "H100307 =  ''"
                    sSql = sSql & "," & "H100308 =  ''"
                    sSql = sSql & "," & "H100309 =  ''"
                    sSql = sSql & "," & "H100310 =  ''"
                    sSql = sSql & "," & "H100311 =  ''"
                    sSql = sSql & "," & "H100312 =  ''"
                    sSql = sSql & "," & "H100313 =  ''"
                    sSql = sSql & "," & "H100314 =  ''"
                    sSql = sSql & "," & "H100315 =  ''"
                    sSql = sSql & "," & "H100401 =  ''"
                    sSql = sSql & "," & "H100402 =  ''"
                    sSql = sSql & "," & "H100403 =  ''"
                    sSql = sSql & "," & "H100404 =  ''"
                    sSql = sSql & "," & "H100405 =  ''"
                    sSql = sSql & "," & "H100406 =  ''"
                    sSql = sSql & "," & "H100407 =  ''"
                    sSql = sSql & "," & "H100408 =  ''"
                    sSql = sSql & "," & "H100409 =  ''"
                    sSql = sSql & "," & "H100410 =  ''"
                    sSql = sSql & "," & "H100411 =  ''"
                    sSql = sSql & "," & "H100412 =  ''"
                    sSql = sSql & "," & "H100413 =  ''"
                    sSql = sSql & "," & "H100414 =  ''"
                    sSql = sSql & "," & "H100415 =  ''"
                    ' H1040 is cleared the same way as H100x, with '' rather than a number.
                    sSql = sSql & "," & "H104001 =  ''"
                    sSql = sSql & "," & "H104002 =  ''"
                    sSql = sSql & "," & "H104003 =  ''"
                    sSql = sSql & "," & "H104004 =  ''"
                    sSql = sSql & "," & "H104005 =  ''"
                    sSql = sSql & "," & "H104006 =  ''"
                    sSql = sSql & "," & "H104007 =  ''"
                    sSql = sSql & "," & "H104008 =  ''"
                    sSql = sSql & "," & "H104009 =  ''"
                    sSql = sSql & "," & "H104010 =  ''"
                    sSql = sSql & "," & "H104011 =  ''"
                    sSql = sSql & "," & "H104012 =  ''"
                    sSql = sSql & "," & "H104013 =  ''"
                    sSql = sSql & "," & "H104014 =  ''"
                    sSql = sSql & "," & "H104015 =  ''"
                    ' From H1041 onward, cleared columns take the unquoted number 0. The &
                    ' operator turns the Integer 0 into the text "0" inside the SQL.
                    sSql = sSql & "," & "H104101 =  " & 0
                    sSql = sSql & "," & "H104102 =  " & 0
                    sSql = sSql & "," & "H104103 =  " & 0
                    sSql = sSql & "," & "H104104 =  " & 0
                    sSql = sSql & "," & "H104105 =  " & 0
                    sSql = sSql & "," & "H104106 =  " & 0
                    sSql = sSql & "," & "H104107 =  " & 0
                    sSql = sSql & "," & "H104108 =  " & 0
                    sSql = sSql & "," & "H104109 =  " & 0
                    sSql = sSql & "," & "H104110 =  " & 0
                    sSql = sSql & "," & "H104111 =  " & 0
                    sSql = sSql & "," & "H104112 =  " & 0
                    sSql = sSql & "," & "H104113 =  " & 0
                    sSql = sSql & "," & "H104114 =  " & 0
                    sSql = sSql & "," & "H104115 =  " & 0
                    sSql = sSql & "," & "H104201 =  " & 0
                    sSql = sSql & "," & "H104202 =  " & 0
                    sSql = sSql & "," & "H104203 =  " & 0
                    sSql = sSql & "," & "H104204 =  " & 0
                    sSql = sSql & "," & "H104205 =  " & 0
                    sSql = sSql & "," & "H104206 =  " & 0
                    sSql = sSql & "," & "H104207 =  " & 0
                    sSql = sSql & "," & "H104208 =  " & 0
                    sSql = sSql & "," & "H104209 =  " & 0
                    sSql = sSql & "," & "H104210 =  " & 0
                    sSql = sSql & "," & "H104211 =  " & 0
                    sSql = sSql & "," & "H104212 =  " & 0
                    sSql = sSql & "," & "H104213 =  " & 0
                    sSql = sSql & "," & "H104214 =  " & 0
                    sSql = sSql & "," & "H104215 =  " & 0
                    sSql = sSql & "," & "H104301 =  " & 0
                    sSql = sSql & "," & "H104302 =  " & 0
                    sSql = sSql & "," & "H104303 =  " & 0
                    sSql = sSql & "," & "H104304 =  " & 0
                    sSql = sSql & "," & "H104305 =  " & 0
                    sSql = sSql & "," & "H104306 =  " & 0
                    sSql = sSql & "," & "H104307 =  " & 0
                    sSql = sSql & "," & "H104308 =  " & 0
                    sSql = sSql & "," & "H104309 =  " & 0
                    sSql = sSql & "," & "H104310 =  " & 0
                    sSql = sSql & "," & "H104311 =  " & 0
                    sSql = sSql & "," & "H104312 =  " & 0
                    sSql = sSql & "," & "H104313 =  " & 0
                    sSql = sSql & "," & "H104314 =  " & 0
                    sSql = sSql & "," & "H104315 =  " & 0

                    ' H1044 keeps its data. Each value is concatenated in its text form and
                    ' unquoted, so a stored 12 becomes "H104401 =  12". These fifteen assignments
                    ' are why the group was part of the SELECT.
                    sSql = sSql & "," & "H104401 =  " & myRd("tb1_H104401")
                    sSql = sSql & "," & "H104402 =  " & myRd("tb1_H104402")
                    sSql = sSql & "," & "H104403 =  " & myRd("tb1_H104403")
                    sSql = sSql & "," & "H104404 =  " & myRd("tb1_H104404")
                    sSql = sSql & "," & "H104405 =  " & myRd("tb1_H104405")
                    sSql = sSql & "," & "H104406 =  " & myRd("tb1_H104406")
                    sSql = sSql & "," & "H104407 =  " & myRd("tb1_H104407")
                    sSql = sSql & "," & "H104408 =  " & myRd("tb1_H104408")
                    sSql = sSql & "," & "H104409 =  " & myRd("tb1_H104409")
                    sSql = sSql & "," & "H104410 =  " & myRd("tb1_H104410")
                    sSql = sSql & "," & "H104411 =  " & myRd("tb1_H104411")
                    sSql = sSql & "," & "H104412 =  " & myRd("tb1_H104412")
                    sSql = sSql & "," & "H104413 =  " & myRd("tb1_H104413")
                    sSql = sSql & "," & "H104414 =  " & myRd("tb1_H104414")
                    sSql = sSql & "," & "H104415 =  " & myRd("tb1_H104415")

                    ' H1046 and H1047 are reset to 0 like H1041–H1043. Together they are the
                    ' thirty columns between the two kept groups.
                    sSql = sSql & "," & "H104601 =  " & 0
                    sSql = sSql & "," & "H104602 =  " & 0
                    sSql = sSql & "," & "H104603 =  " & 0
                    sSql = sSql & "," & "H104604 =  " & 0
                    sSql = sSql & "," & "H104605 =  " & 0
                    sSql = sSql & "," & "H104606 =  " & 0
                    sSql = sSql & "," & "H104607 =  " & 0
                    sSql = sSql & "," & "H104608 =  " & 0
                    sSql = sSql & "," & "H104609 =  " & 0
                    sSql = sSql & "," & "H104610 =  " & 0
                    sSql = sSql & "," & "H104611 =  " & 0
                    sSql = sSql & "," & "H104612 =  " & 0
                    sSql = sSql & "," & "H104613 =  " & 0
                    sSql = sSql & "," & "H104614 =  " & 0
                    sSql = sSql & "," & "H104615 =  " & 0
                    sSql = sSql & "," & "H104701 =  " & 0
                    sSql = sSql & "," & "H104702 =  " & 0
                    sSql = sSql & "," & "H104703 =  " & 0
                    sSql = sSql & "," & "H104704 =  " & 0
                    sSql = sSql & "," & "H104705 =  " & 0
                    sSql = sSql & "," & "H104706 =  " & 0
                    sSql = sSql & "," & "H104707 =  " & 0
                    sSql = sSql & "," & "H104708 =  " & 0
                    sSql = sSql & "," & "H104709 =  " & 0
                    sSql = sSql & "," & "H104710 =  " & 0
                    sSql = sSql & "," & "H104711 =  " & 0
                    sSql = sSql & "," & "H104712 =  " & 0
                    sSql = sSql & "," & "H104713 =  " & 0
                    sSql = sSql & "," & "H104714 =  " & 0
                    sSql = sSql & "," & "H104715 =  " & 0

                    ' H1048 is written back from the reader in the same unquoted form as H1044, so
                    ' its stored values survive the reset.
                    sSql = sSql & "," & "H104801 =  " & myRd("tb1_H104801")
                    sSql = sSql & "," & "H104802 =  " & myRd("tb1_H104802")
                    sSql = sSql & "," & "H104803 =  " & myRd("tb1_H104803")
                    sSql = sSql & "," & "H104804 =  " & myRd("tb1_H104804")
                    sSql = sSql & "," & "H104805 =  " & myRd("tb1_H104805")
                    sSql = sSql & "," & "H104806 =  " & myRd("tb1_H104806")
                    sSql = sSql & "," & "H104807 =  " & myRd("tb1_H104807")
                    sSql = sSql & "," & "H104808 =  " & myRd("tb1_H104808")
                    sSql = sSql & "," & "H104809 =  " & myRd("tb1_H104809")
                    sSql = sSql & "," & "H104810 =  " & myRd("tb1_H104810")
                    sSql = sSql & "," & "H104811 =  " & myRd("tb1_H104811")
                    sSql = sSql & "," & "H104812 =  " & myRd("tb1_H104812")
                    sSql = sSql & "," & "H104813 =  " & myRd("tb1_H104813")
                    sSql = sSql & "," & "H104814 =  " & myRd("tb1_H104814")
                    sSql = sSql & "," & "H104815 =  " & myRd("tb1_H104815")

                    ' H1049 is the last kept group and the last assignment in the SET list. The
                    ' WHERE clause is appended right after it.
                    sSql = sSql & "," & "H104901 =  " & myRd("tb1_H104901")
                    sSql = sSql & "," & "H104902 =  " & myRd("tb1_H104902")
                    sSql = sSql & "," & "H104903 =  " & myRd("tb1_H104903")
                    sSql = sSql & "," & "H104904 =  " & myRd("tb1_H104904")
                    sSql = sSql & "," & "H104905 =  " & myRd("tb1_H104905")
                    sSql = sSql & "," & "H104906 =  " & myRd("tb1_H104906")
                    sSql = sSql & "," & "H104907 =  " & myRd("tb1_H104907")
                    sSql = sSql & "," & "H104908 =  " & myRd("tb1_H104908")
                    sSql = sSql & "," & "H104909 =  " & myRd("tb1_H104909")
                    sSql = sSql & "," & "H104910 =  " & myRd("tb1_H104910")
                    sSql = sSql & "," & "H104911 =  " & myRd("tb1_H104911")
                    sSql = sSql & "," & "H104912 =  " & myRd("tb1_H104912")
                    sSql = sSql & "," & "H104913 =  " & myRd("tb1_H104913")
                    sSql = sSql & "," & "H104914 =  " & myRd("tb1_H104914")
                    sSql = sSql & "," & "H104915 =  " & myRd("tb1_H104915")
                    ' PKSEQ is concatenated unquoted from the current row and ends the statement
                    ' with a semicolon. Exactly one record, the one just read, is targeted.
                    sSql = sSql & " where PKSEQ = " & myRd("tb1_PKSEQ") & ";"

                    ' Each row's update runs right away, before the next Read. A row whose update
                    ' throws stops processing of all later rows.
                    _database.ExecuteSql(sSql)


                End While
            End If

            ' Reached only after every matched row, or none, has been processed without an
            ' exception.
            judge = True

        Catch ex As Exception
            ' The original exception is kept as InnerException, and the method name is prefixed to
            ' the message so callers can tell which reset step failed.
            Throw New Exception("H07更CL1 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure alike, so the reader is released even when an UPDATE
            ' throws partway through the rows.
            If myRd IsNot Nothing Then
                myRd.Dispose()
            End If
        End Try

        ' Only reached on the success path, since the Catch rethrows. In practice the value
        ' returned is always True.
        Return judge

    End Function

End Class

Option Strict Off
Imports Microsoft.VisualBasic
Imports System
Imports System.Linq
Imports System.Web
Imports System.Data.Odbc


Partial Public Class ClsKousinJ

    '介護保険被認定者台帳(明細)データをインポートする時の更新処理

    ''' <summary>
    ''' Resets the ledger detail rows chosen by PrefectureNumber, FiscalYear and either
    ''' InsurerNumber or the selected insurers, depending on gikbn1. Coded text fields are cleared
    ''' and amount fields are set to zero. Returns True when finished.
    ''' </summary>
    Public Function J06001更12(ByVal gikbn1 As Integer) As Boolean

        ' The reader starts as Nothing so the Finally block can tell whether ExecuteSql2 ever
        ' returned one before it disposes it.
        Dim dr As OdbcDataReader = Nothing
        ' This False is overwritten on success. The catch block rethrows instead of returning, so
        ' it never reaches a caller.
        J06001更12 = False

        ' The same string holds the select text first and then, once per row, the UPDATE text for
        ' that row.
        Dim strSQL As String = ""

        ' Every selected column gets a tb1_ alias, and the loop reads values by that alias, for
        ' example dr("tb1_PKSEQ"). A column added here needs the same tb1_ naming, or reads by
        ' alias will not find it.
        strSQL = strSQL & "select "
        ' PKSEQ is the value the update loop uses to address each row it resets, so it must stay
        ' in the select list.
        strSQL = strSQL & " tb1.PKSEQ as tb1_PKSEQ"
        ' In the filter, NENDO is compared with FiscalYear wrapped in single quotes, so it is
        ' matched as text. TCD and HCD are compared with unquoted numbers.
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        ' The filter tests DIV = 00 with no quotes. As a number literal, 00 is the same as 0, so
        ' only rows whose DIV compares equal to zero are picked.
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.CHKKEY as tb1_CHKKEY"
        ' The detail columns come in groups of fifteen, with suffixes 01 to 15. The J1001 to J1004
        ' groups selected here are the ones the update later sets to empty strings.
        strSQL = strSQL & ",tb1.J100101 as tb1_J100101"
        strSQL = strSQL & ",tb1.J100102 as tb1_J100102"
        strSQL = strSQL & ",tb1.J100103 as tb1_J100103"
        strSQL = strSQL & ",tb1.J100104 as tb1_J100104"
        strSQL = strSQL & ",tb1.J100105 as tb1_J100105"
        strSQL = strSQL & ",tb1.J100106 as tb1_J100106"
        strSQL = strSQL & ",tb1.J100107 as tb1_J100107"
        strSQL = strSQL & ",tb1.J100108 as tb1_J100108"
        strSQL = strSQL & ",tb1.J100109 as tb1_J100109"
        strSQL = strSQL & ",tb1.J100110 as tb1_J100110"
        strSQL = strSQL & ",tb1.J100111 as tb1_J100111"
        strSQL = strSQL & ",tb1.J100112 as tb1_J100112"
        strSQL = strSQL & ",tb1.J100113 as tb1_J100113"
        strSQL = strSQL & ",tb1.J100114 as tb1_J100114"
        strSQL = strSQL & ",tb1.J100115 as tb1_J100115"
        strSQL = strSQL & ",tb1.J100201 as tb1_J100201"
        strSQL = strSQL & ",tb1.J100202 as tb1_J100202"
        strSQL = strSQL & ",tb1.J100203 as tb1_J100203"
        strSQL = strSQL & ",tb1.J100204 as tb1_J100204"
        strSQL = strSQL & ",tb1.J100205 as tb1_J100205"
        strSQL = strSQL & ",tb1.J100206 as tb1_J100206"
        strSQL = strSQL & ",tb1.J100207 as tb1_J100207"
        strSQL = strSQL & ",tb1.J100208 as tb1_J100208"
        strSQL = strSQL & ",tb1.J100209 as tb1_J100209"
        strSQL = strSQL & ",tb1.J100210 as tb1_J100210"
        strSQL = strSQL & ",tb1.J100211 as tb1_J100211"
        strSQL = strSQL & ",tb1.J100212 as tb1_J100212"
        strSQL = strSQL & ",tb1.J100213 as tb1_J100213"
        strSQL = strSQL & ",tb1.J100214 as tb1_J100214"
        strSQL = strSQL & ",tb1.J100215 as tb1_J100215"
        strSQL = strSQL & ",tb1.J100301 as tb1_J100301"
        strSQL = strSQL & ",tb1.J100302 as tb1_J100302"
        strSQL = strSQL & ",tb1.J100303 as tb1_J100303"
        strSQL = strSQL & ",tb1.J100304 as tb1_J100304"
        strSQL = strSQL & ",tb1.J100305 as tb1_J100305"
        strSQL = strSQL & ",tb1.J100306 as tb1_J100306"
        strSQL = strSQL & ",tb1.J100307 as tb1_J100307"
        strSQL = strSQL & ",tb1.J100308 as tb1_J100308"
        strSQL = strSQL & ",tb1.J100309 as tb1_J100309"
        strSQL = strSQL & ",tb1.J100310 as tb1_J100310"
        strSQL = strSQL & ",tb1.J100311 as tb1_J100311"
        strSQL = strSQL & ",tb1.J100312 as tb1_J100312"
        strSQL = strSQL & ",tb1.J100313 as tb1_J100313"
        strSQL = strSQL & ",tb1.J100314 as tb1_J100314"
        strSQL = strSQL & ",tb1.J100315 as tb1_J100315"
        strSQL = strSQL & ",tb1.J100401 as tb1_J100401"
        strSQL = strSQL & ",tb1.J100402 as tb1_J100402"
        strSQL = strSQL & ",tb1.J100403 as tb1_J100403"
        strSQL = strSQL & ",tb1.J100404 as tb1_J100404"
        strSQL = strSQL & ",tb1.J100405 as tb1_J100405"
        strSQL = strSQL & ",tb1.J100406 as tb1_J100406"
        strSQL = strSQL & ",tb1.J100407 as tb1_J100407"
        strSQL = strSQL & ",tb1.J100408 as tb1_J100408"
        strSQL = strSQL & ",tb1.J100409 as tb1_J100409"
        strSQL = strSQL & ",tb1.J100410 as tb1_J100410"
        strSQL = strSQL & ",tb1.J100411 as tb1_J100411"
        strSQL = strSQL & ",tb1.J100412 as tb1_J100412"
        strSQL = strSQL & ",tb1.J100413 as tb1_J100413"
        strSQL = strSQL & ",tb1.J100414 as tb1_J100414"
        strSQL = strSQL & ",tb1.J100415 as tb1_J100415"
        ' The J1040 group is also set to empty strings in the update, even though the J1041 group
        ' after it is set to numeric zero.
        strSQL = strSQL & ",tb1.J104001 as tb1_J104001"
        strSQL = strSQL & ",tb1.J104002 as tb1_J104002"
        strSQL = strSQL & ",tb1.J104003 as tb1_J104003"
        strSQL = strSQL & ",tb1.J104004 as tb1_J104004"
        strSQL = strSQL & ",tb1.J104005 as tb1_J104005"
        strSQL = strSQL & ",tb1.J104006 as tb1_J104006"
        strSQL = strSQL & ",tb1.J104007 as tb1_J104007"
        strSQL = strSQL & ",tb1.J104008 as tb1_J104008"
        strSQL = strSQL & ",tb1.J104009 as tb1_J104009"
        strSQL = strSQL & ",tb1.J104010 as tb1_J104010"
        strSQL = strSQL & ",tb1.J104011 as tb1_J104011"
        strSQL = strSQL & ",tb1.J104012 as tb1_J104012"
        strSQL = strSQL & ",tb1.J104013 as tb1_J104013"
        strSQL = strSQL & ",tb1.J104014 as tb1_J104014"
        strSQL = strSQL & ",tb1.J104015 as tb1_J104015"
        ' The J1041 group is one of the three groups that the update sets to the number 0.
        strSQL = strSQL & ",tb1.J104101 as tb1_J104101"
        strSQL = strSQL & ",tb1.J104102 as tb1_J104102"
        strSQL = strSQL & ",tb1.J104103 as tb1_J104103"
        strSQL = strSQL & ",tb1.J104104 as tb1_J104104"
        strSQL = strSQL & ",tb1.J104105 as tb1_J104105"
        strSQL = strSQL & ",tb1.J104106 as tb1_J104106"
        strSQL = strSQL & ",tb1.J104107 as tb1_J104107"
        strSQL = strSQL & ",tb1.J104108 as tb1_J104108"
        strSQL = strSQL & ",tb1.J104109 as tb1_J104109"
        strSQL = strSQL & ",tb1.J104110 as tb1_J104110"
        strSQL = strSQL & ",tb1.J104111 as tb1_J104111"
        strSQL = strSQL & ",tb1.J104112 as tb1_J104112"
        strSQL = strSQL & ",tb1.J104113 as tb1_J104113"
        strSQL = strSQL & ",tb1.J104114 as tb1_J104114"
        strSQL = strSQL & ",tb1.J104115 as tb1_J104115"
        ' The J1042 group is selected but never appears in the UPDATE, so it keeps whatever values
        ' it already has.
        strSQL = strSQL & ",tb1.J104201 as tb1_J104201"
        strSQL = strSQL & ",tb1.J104202 as tb1_J104202"
        strSQL = strSQL & ",tb1.J104203 as tb1_J104203"
        strSQL = strSQL & ",tb1.J104204 as tb1_J104204"
        strSQL = strSQL & ",tb1.J104205 as tb1_J104205"
        strSQL = strSQL & ",tb1.J104206 as tb1_J104206"
        strSQL = strSQL & ",tb1.J104207 as tb1_J104207"
        strSQL = strSQL & ",tb1.J104208 as tb1_J104208"
        strSQL = strSQL & ",tb1.J104209 as tb1_J104209"
        strSQL = strSQL & ",tb1.J104210 as tb1_J104210"
        strSQL = strSQL & ",tb1.J104211 as tb1_J104211"
        strSQL = strSQL & ",tb1.J104212 as tb1_J104212"
        strSQL = strSQL & ",tb1.J104213 as tb1_J104213"
        strSQL = strSQL & ",tb1.J104214 as tb1_J104214"
        strSQL = strSQL & ",tb1.J104215 as tb1_J104215"
        ' The J1044 group is set to 0 in the update, like J1041.
        strSQL = strSQL & ",tb1.J104401 as tb1_J104401"
        strSQL = strSQL & ",tb1.J104402 as tb1_J104402"
        strSQL = strSQL & ",tb1.J104403 as tb1_J104403"
        strSQL = strSQL & ",tb1.J104404 as tb1_J104404"
        strSQL = strSQL & ",tb1.J104405 as tb1_J104405"
        strSQL = strSQL & ",tb1.J104406 as tb1_J104406"
        strSQL = strSQL & ",tb1.J104407 as tb1_J104407"
        strSQL = strSQL & ",tb1.J104408 as tb1_J104408"
        strSQL = strSQL & ",tb1.J104409 as tb1_J104409"
        strSQL = strSQL & ",tb1.J104410 as tb1_J104410"
        strSQL = strSQL & ",tb1.J104411 as tb1_J104411"
        strSQL = strSQL & ",tb1.J104412 as tb1_J104412"
        strSQL = strSQL & ",tb1.J104413 as tb1_J104413"
        strSQL = strSQL & ",tb1.J104414 as tb1_J104414"
        strSQL = strSQL & ",tb1.J104415 as tb1_J104415"
        ' The J1045 group is the last group the update sets to 0. Its final column is followed
        ' directly by the where clause.
        strSQL = strSQL & ",tb1.J104501 as tb1_J104501"
        strSQL = strSQL & ",tb1.J104502 as tb1_J104502"
        strSQL = strSQL & ",tb1.J104503 as tb1_J104503"
        strSQL = strSQL & ",tb1.J104504 as tb1_J104504"
        strSQL = strSQL & ",tb1.J104505 as tb1_J104505"
        strSQL = strSQL & ",tb1.J104506 as tb1_J104506"
        strSQL = strSQL & ",tb1.J104507 as tb1_J104507"
        strSQL = strSQL & ",tb1.J104508 as tb1_J104508"
        strSQL = strSQL & ",tb1.J104509 as tb1_J104509"
        strSQL = strSQL & ",tb1.J104510 as tb1_J104510"
        strSQL = strSQL & ",tb1.J104511 as tb1_J104511"
        strSQL = strSQL & ",tb1.J104512 as tb1_J104512"
        strSQL = strSQL & ",tb1.J104513 as tb1_J104513"
        strSQL = strSQL & ",tb1.J104514 as tb1_J104514"
        strSQL = strSQL & ",tb1.J104515 as tb1_J104515"
        ' The J1047 group is selected but not listed in the UPDATE, so its stored values survive
        ' the reset.
        strSQL = strSQL & ",tb1.J104701 as tb1_J104701"
        strSQL = strSQL & ",tb1.J104702 as tb1_J104702"
        strSQL = strSQL & ",tb1.J104703 as tb1_J104703"
        strSQL = strSQL & ",tb1.J104704 as tb1_J104704"
        strSQL = strSQL & ",tb1.J104705 as tb1_J104705"
        strSQL = strSQL & ",tb1.J104706 as tb1_J104706"
        strSQL = strSQL & ",tb1.J104707 as tb1_J104707"
        strSQL = strSQL & ",tb1.J104708 as tb1_J104708"
        strSQL = strSQL & ",tb1.J104709 as tb1_J104709"
        strSQL = strSQL & ",tb1.J104710 as tb1_J104710"
        strSQL = strSQL & ",tb1.J104711 as tb1_J104711"
        strSQL = strSQL & ",tb1.J104712 as tb1_J104712"
        strSQL = strSQL & ",tb1.J104713 as tb1_J104713"
        strSQL = strSQL & ",tb1.J104714 as tb1_J104714"
        strSQL = strSQL & ",tb1.J104715 as tb1_J104715"
        ' The J1048 group is likewise left out of the UPDATE. In total, 165 detail columns are
        ' read and 120 of them are reset.
        strSQL = strSQL & ",tb1.J104801 as tb1_J104801"
        strSQL = strSQL & ",tb1.J104802 as tb1_J104802"
        strSQL = strSQL & ",tb1.J104803 as tb1_J104803"
        strSQL = strSQL & ",tb1.J104804 as tb1_J104804"
        strSQL = strSQL & ",tb1.J104805 as tb1_J104805"
        strSQL = strSQL & ",tb1.J104806 as tb1_J104806"
        strSQL = strSQL & ",tb1.J104807 as tb1_J104807"
        strSQL = strSQL & ",tb1.J104808 as tb1_J104808"
        strSQL = strSQL & ",tb1.J104809 as tb1_J104809"
        strSQL = strSQL & ",tb1.J104810 as tb1_J104810"
        strSQL = strSQL & ",tb1.J104811 as tb1_J104811"
        strSQL = strSQL & ",tb1.J104812 as tb1_J104812"
        strSQL = strSQL & ",tb1.J104813 as tb1_J104813"
        strSQL = strSQL & ",tb1.J104814 as tb1_J104814"
        strSQL = strSQL & ",tb1.J104815 as tb1_J104815"
        ' The table is aliased tb1 because the correlated subquery in the filter refers to tb1.TCD
        ' and tb1.HCD to look up the SEL flag for the current row's insurer.
        strSQL = strSQL & " from JISY07001 as tb1"
        ' The filter depends on gikbn1. When it is 0, only rows whose HCD equals InsurerNumber
        ' match. When it is 1, only rows whose insurer has SEL = 1 in 保険者マスタ match, and
        ' InsurerNumber is ignored. Any other value matches no rows, yet the method still returns
        ' True. Every branch also requires NENDO = FiscalYear, TCD = PrefectureNumber and DIV =
        ' 00.
        strSQL = strSQL & "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString() & " " & " and " & " ((" & "tb1.HCD =  " & InsurerNumber.ToString() & " " & " and   " & gikbn1.ToString() & " = 0)" & " or " & "( (select SEL from 保険者マスタ where  TCD = tb1" & ".TCD" & " " & " and  HCD = tb1" & ".HCD)" & " " & " = 1 " & " and   " & gikbn1.ToString() & "= 1))" & " " & " and " & " tb1.DIV = 00 "

        ' Only the database work runs inside the Try. Building the select text happens before it
        ' and is not wrapped by the rethrow below.
        Try

            ' For example, with gikbn1 = 0 and InsurerNumber = 5, the condition reads (tb1.HCD = 5
            ' and 0 = 0) or ((select SEL ...) = 1 and 0 = 1). Only the first half can be true, so
            ' the master lookup never decides the match. With gikbn1 = 1, the tests become 1 = 0
            ' and 1 = 1, so only the SEL flag counts.
            dr = _database.ExecuteSql2(strSQL)

            ' With no matching rows, the loop is skipped and the method goes straight to setting
            ' its result to True. Nothing is updated in that case.
            If dr.HasRows Then
                ' Each matching row gets its own UPDATE, sent while the reader is still open, and
                ' there is no enclosing transaction. If an update fails partway, the rows already
                ' processed stay reset and the rest stay untouched.
                While dr.Read

                    ' strSQL is reused here. The select text has already been sent, so overwriting
                    ' it does not affect the reader.
                    strSQL = "UPDATE JISY07001 SET "
                    ' The first assignment has no leading comma, and every later one starts with a
                    ' comma. This keeps the SET list valid, so any reordering must keep one
                    ' comma-free entry at the front.
                    strSQL = strSQL & " J100101 = ''"
                    strSQL = strSQL & ",J100102 = ''"
                    strSQL = strSQL & ",J100103 = ''"
                    strSQL = strSQL & ",J100104 = ''"
                    strSQL = strSQL & ",J100105 = ''"
                    strSQL = strSQL & ",J100106 = ''"
                    strSQL = strSQL & ",J100107 = ''"
                    strSQL = strSQL & ",J100108 = ''"
                    strSQL = strSQL & ",J100109 = ''"
                    strSQL = strSQL & ",J100110 = ''"
                    strSQL = strSQL & ",J100111 = ''"
                    strSQL = strSQL & ",J100112 = ''"
                    strSQL = strSQL & ",J100113 = ''"
                    strSQL = strSQL & ",J100114 = ''"
                    strSQL = strSQL & ",J100115 = ''"
                    strSQL = strSQL & ",J100201 = ''"
                    strSQL = strSQL & ",J100202 = ''"
                    strSQL = strSQL & ",J100203 = ''"
                    strSQL = strSQL & ",J100204 = ''"
                    strSQL = strSQL & ",J100205 = ''"
                    strSQL = strSQL & ",J100206 = ''"
                    strSQL = strSQL & ",J100207 = ''"
                    strSQL = strSQL & ",J100208 = ''"
                    strSQL = strSQL & ",J100209 = ''"
                    strSQL = strSQL & ",J100210 = ''"
                    strSQL = strSQL & ",J100211 = ''"
                    strSQL = strSQL & ",J100212 = ''"
                    strSQL = strSQL & ",J100213 = ''"
                    strSQL = strSQL & ",J100214 = ''"
                    strSQL = strSQL & ",J100215 = ''"
                    strSQL = strSQL & ",J100301 = ''"
                    strSQL = strSQL & ",J100302 = ''"
                    strSQL = strSQL & ",J100303 = ''"
                    strSQL = strSQL & ",J100304 = ''"
                    strSQL = strSQL & ",J100305 = ''"
                    strSQL = strSQL & ",J100306 = ''"
                    strSQL = strSQL & ",J100307 = ''"
                    strSQL = strSQL & ",J100308 = ''"
                    strSQL = strSQL & ",J100309 = ''"
                    strSQL = strSQL & ",J100310 = ''"
                    strSQL = strSQL & ",J100311 = ''"
                    strSQL = strSQL & ",J100312 = ''"
                    strSQL = strSQL & ",J100313 = ''"
                    strSQL = strSQL & ",J100314 = ''"
                    strSQL = strSQL & ",J100315 = ''"
                    strSQL = strSQL & ",J100401 = ''"
                    strSQL = strSQL & ",J100402 = ''"
                    strSQL = strSQL & ",J100403 = ''"
                    strSQL = strSQL & ",J100404 = ''"
                    strSQL = strSQL & ",J100405 = ''"
                    strSQL = strSQL & ",J100406 = ''"
                    strSQL = strSQL & ",J100407 = ''"
                    strSQL = strSQL & ",J100408 = ''"
                    strSQL = strSQL & ",J100409 = ''"
                    strSQL = strSQL & ",J100410 = ''"
                    strSQL = strSQL & ",J100411 = ''"
                    strSQL = strSQL & ",J100412 = ''"
                    strSQL = strSQL & ",J100413 = ''"
                    strSQL = strSQL & ",J100414 = ''"
                    strSQL = strSQL & ",J100415 = ''"
                    ' These fifteen J1040 columns are written as quoted empty strings, unlike the
                    ' J1041 group that follows, which is written as unquoted numbers.
                    strSQL = strSQL & ",J104001 = ''"
                    strSQL = strSQL & ",J104002 = ''"
                    strSQL = strSQL & ",J104003 = ''"
                    strSQL = strSQL & ",J104004 = ''"
                    strSQL = strSQL & ",J104005 = ''"
                    strSQL = strSQL & ",J104006 = ''"
                    strSQL = strSQL & ",J104007 = ''"
                    strSQL = strSQL & ",J104008 = ''"
                    strSQL = strSQL & ",J104009 = ''"
                    strSQL = strSQL & ",J104010 = ''"
                    strSQL = strSQL & ",J104011 = ''"
                    strSQL = strSQL & ",J104012 = ''"
                    strSQL = strSQL & ",J104013 = ''"
                    strSQL = strSQL & ",J104014 = ''"
                    strSQL = strSQL & ",J104015 = ''"
                    ' Concatenating 0 yields the literal text 0 in the statement. These columns
                    ' must therefore accept a numeric value rather than a quoted string.
                    strSQL = strSQL & ",J104101 =  " & 0
                    strSQL = strSQL & ",J104102 =  " & 0
                    strSQL = strSQL & ",J104103 =  " & 0
                    strSQL = strSQL & ",J104104 =  " & 0
                    strSQL = strSQL & ",J104105 =  " & 0
                    strSQL = strSQL & ",J104106 =  " & 0
                    strSQL = strSQL & ",J104107 =  " & 0
                    strSQL = strSQL & ",J104108 =  " & 0
                    strSQL = strSQL & ",J104109 =  " & 0
                    strSQL = strSQL & ",J104110 =  " & 0
                    strSQL = strSQL & ",J104111 =  " & 0
                    strSQL = strSQL & ",J104112 =  " & 0
                    strSQL = strSQL & ",J104113 =  " & 0
                    strSQL = strSQL & ",J104114 =  " & 0
                    strSQL = strSQL & ",J104115 =  " & 0
                    ' The J1042 group is skipped between J1041 and J1044. The SET list jumps
                    ' directly from J104115 to J104401.
                    strSQL = strSQL & ",J104401 =  " & 0
                    strSQL = strSQL & ",J104402 =  " & 0
                    strSQL = strSQL & ",J104403 =  " & 0
                    strSQL = strSQL & ",J104404 =  " & 0
                    strSQL = strSQL & ",J104405 =  " & 0
                    strSQL = strSQL & ",J104406 =  " & 0
                    strSQL = strSQL & ",J104407 =  " & 0
                    strSQL = strSQL & ",J104408 =  " & 0
                    strSQL = strSQL & ",J104409 =  " & 0
                    strSQL = strSQL & ",J104410 =  " & 0
                    strSQL = strSQL & ",J104411 =  " & 0
                    strSQL = strSQL & ",J104412 =  " & 0
                    strSQL = strSQL & ",J104413 =  " & 0
                    strSQL = strSQL & ",J104414 =  " & 0
                    strSQL = strSQL & ",J104415 =  " & 0
                    ' No comma follows J104515. The where clause appended next begins with a
                    ' space, which keeps the statement valid.
                    strSQL = strSQL & ",J104501 =  " & 0
                    strSQL = strSQL & ",J104502 =  " & 0
                    strSQL = strSQL & ",J104503 =  " & 0
                    strSQL = strSQL & ",J104504 =  " & 0
                    strSQL = strSQL & ",J104505 =  " & 0
                    strSQL = strSQL & ",J104506 =  " & 0
                    strSQL = strSQL & ",J104507 =  " & 0
                    strSQL = strSQL & ",J104508 =  " & 0
                    strSQL = strSQL & ",J104509 =  " & 0
                    strSQL = strSQL & ",J104510 =  " & 0
                    strSQL = strSQL & ",J104511 =  " & 0
                    strSQL = strSQL & ",J104512 =  " & 0
                    strSQL = strSQL & ",J104513 =  " & 0
                    strSQL = strSQL & ",J104514 =  " & 0
                    strSQL = strSQL & ",J104515 =  " & 0

                    ' PKSEQ limits each update to exactly the row just read, so other rows with
                    ' the same year, prefecture and insurer are not touched.
                    strSQL += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    ' The statement ends with the semicolon appended in the where clause. Any
                    ' value ExecuteSql returns is discarded, so an update that matches no row goes
                    ' unnoticed and the loop moves on to the next row. Because the update runs
                    ' while dr is still open, the connection behind _database must allow a command
                    ' to run during an active read.
                    Call _database.ExecuteSql(strSQL)
                End While
            End If

            ' This is reached only after every selected row has been updated. An empty result set
            ' also lands here and returns True.
            J06001更12 = True

        Catch ex As Exception
            ' Any failure is rethrown with the method name prefixed and the original kept as the
            ' inner exception. Callers therefore see either True or an exception, never the False
            ' set at the start.
            Throw New Exception("J06001更12 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and failure paths. It stays null only if
            ' ExecuteSql2 itself threw.
            If dr IsNot Nothing Then
                ' Disposing the reader closes it, which releases the result set held since the
                ' select ran.
                dr.Dispose()
            End If
        End Try

    End Function

End Class

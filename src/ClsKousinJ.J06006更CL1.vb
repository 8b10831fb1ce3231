Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Partial Public Class ClsKousinJ
    '===介護保険:  認定情報更新(トラン）
    Public Function J06006更CL1(ByVal gikbn1 As Integer) As Boolean
        ' Declared before the Try and set to Nothing, so the Finally block can see it and test it
        ' whether or not the query ran.
        Dim dr1 As OdbcDataReader = Nothing
        ' flag changes in only one place, and never inside the loop, so it carries no row count.
        ' One reset row, a hundred rows or none all end with the same True.
        Dim flag As Boolean = False

' The select also returns every J column, but each row's PKSEQ is the key that decides which row
' gets reset.
Dim sql As String = "select "
' Every column gets the tb1_ prefix as its alias. The loop looks up only tb1_PKSEQ by that alias,
' so renaming this alias without changing that lookup makes the first row fail. The other 198
' columns are fetched but not read by this method.
sql &= " tb1.PKSEQ as tb1_PKSEQ"
' NENDO and TCD are also filtered in the where clause. NENDO is compared with FiscalYear wrapped
' in quotes, while TCD and HCD are compared unquoted, with PrefectureNumber and InsurerNumber
' inserted through ToString.
sql &= ",tb1.NENDO as tb1_NENDO"
sql &= ",tb1.TUKI as tb1_TUKI"
sql &= ",tb1.TCD as tb1_TCD"
sql &= ",tb1.HCD as tb1_HCD"
sql &= ",tb1.DIV as tb1_DIV"
sql &= ",tb1.CHKKEY as tb1_CHKKEY"
' The J columns listed here are the same 192 columns, in the same order, as the SET list of the
' UPDATE in the loop. The five J1 text groups give 5 × 15 = 75 and the three J1 numeric groups 3 ×
' 15 = 45. The five J2 text groups give 5 × 9 = 45 and the three J2 numeric groups 3 × 9 = 27. So
' 75 + 45 + 45 + 27 = 192, and with the seven key columns the select returns 199.
sql &= ",tb1.J100101 as tb1_J100101"
sql &= ",tb1.J100102 as tb1_J100102"
sql &= ",tb1.J100103 as tb1_J100103"
sql &= ",tb1.J100104 as tb1_J100104"
sql &= ",tb1.J100105 as tb1_J100105"
sql &= ",tb1.J100106 as tb1_J100106"
sql &= ",tb1.J100107 as tb1_J100107"
sql &= ",tb1.J100108 as tb1_J100108"
sql &= ",tb1.J100109 as tb1_J100109"
sql &= ",tb1.J100110 as tb1_J100110"
sql &= ",tb1.J100111 as tb1_J100111"
sql &= ",tb1.J100112 as tb1_J100112"
sql &= ",tb1.J100113 as tb1_J100113"
sql &= ",tb1.J100114 as tb1_J100114"
sql &= ",tb1.J100115 as tb1_J100115"
sql &= ",tb1.J100201 as tb1_J100201"
sql &= ",tb1.J100202 as tb1_J100202"
sql &= ",tb1.J100203 as tb1_J100203"
sql &= ",tb1.J100204 as tb1_J100204"
sql &= ",tb1.J100205 as tb1_J100205"
sql &= ",tb1.J100206 as tb1_J100206"
sql &= ",tb1.J100207 as tb1_J100207"
sql &= ",tb1.J100208 as tb1_J100208"
sql &= ",tb1.J100209 as tb1_J100209"
sql &= ",tb1.J100210 as tb1_J100210"
sql &= ",tb1.J100211 as tb1_J100211"
sql &= ",tb1.J100212 as tb1_J100212"
sql &= ",tb1.J100213 as tb1_J100213"
sql &= ",tb1.J100214 as tb1_J100214"
sql &= ",tb1.J100215 as tb1_J100215"
sql &= ",tb1.J100301 as tb1_J100301"
sql &= ",tb1.J100302 as tb1_J100302"
sql &= ",tb1.J100303 as tb1_J100303"
sql &= ",tb1.J100304 as tb1_J100304"
sql &= ",tb1.J100305 as tb1_J100305"
sql &= ",tb1.J100306 as tb1_J100306"
sql &= ",tb1.J100307 as tb1_J100307"
sql &= ",tb1.J100308 as tb1_J100308"
sql &= ",tb1.J100309 as tb1_J100309"
sql &= ",tb1.J100310 as tb1_J100310"
sql &= ",tb1.J100311 as tb1_J100311"
sql &= ",tb1.J100312 as tb1_J100312"
sql &= ",tb1.J100313 as tb1_J100313"
sql &= ",tb1.J100314 as tb1_J100314"
sql &= ",tb1.J100315 as tb1_J100315"
sql &= ",tb1.J100401 as tb1_J100401"
sql &= ",tb1.J100402 as tb1_J100402"
sql &= ",tb1.J100403 as tb1_J100403"
sql &= ",tb1.J100404 as tb1_J100404"
sql &= ",tb1.J100405 as tb1_J100405"
sql &= ",tb1.J100406 as tb1_J100406"
sql &= ",tb1.J100407 as tb1_J100407"
sql &= ",tb1.J100408 as tb1_J100408"
sql &= ",tb1.J100409 as tb1_J100409"
sql &= ",tb1.J100410 as tb1_J100410"
sql &= ",tb1.J100411 as tb1_J100411"
sql &= ",tb1.J100412 as tb1_J100412"
sql &= ",tb1.J100413 as tb1_J100413"
sql &= ",tb1.J100414 as tb1_J100414"
sql &= ",tb1.J100415 as tb1_J100415"
sql &= ",tb1.J104001 as tb1_J104001"
sql &= ",tb1.J104002 as tb1_J104002"
sql &= ",tb1.J104003 as tb1_J104003"
sql &= ",tb1.J104004 as tb1_J104004"
sql &= ",tb1.J104005 as tb1_J104005"
sql &= ",tb1.J104006 as tb1_J104006"
sql &= ",tb1.J104007 as tb1_J104007"
sql &= ",tb1.J104008 as tb1_J104008"
sql &= ",tb1.J104009 as tb1_J104009"
sql &= ",tb1.J104010 as tb1_J104010"
sql &= ",tb1.J104011 as tb1_J104011"
sql &= ",tb1.J104012 as tb1_J104012"
sql &= ",tb1.J104013 as tb1_J104013"
sql &= ",tb1.J104014 as tb1_J104014"
sql &= ",tb1.J104015 as tb1_J104015"
' Whatever J1041xx holds, the loop writes 0 into it, so the value fetched here plays no part in
' the reset.
sql &= ",tb1.J104101 as tb1_J104101"
sql &= ",tb1.J104102 as tb1_J104102"
sql &= ",tb1.J104103 as tb1_J104103"
sql &= ",tb1.J104104 as tb1_J104104"
sql &= ",tb1.J104105 as tb1_J104105"
sql &= ",tb1.J104106 as tb1_J104106"
sql &= ",tb1.J104107 as tb1_J104107"
sql &= ",tb1.J104108 as tb1_J104108"
sql &= ",tb1.J104109 as tb1_J104109"
sql &= ",tb1.J104110 as tb1_J104110"
sql &= ",tb1.J104111 as tb1_J104111"
sql &= ",tb1.J104112 as tb1_J104112"
sql &= ",tb1.J104113 as tb1_J104113"
sql &= ",tb1.J104114 as tb1_J104114"
sql &= ",tb1.J104115 as tb1_J104115"
sql &= ",tb1.J104401 as tb1_J104401"
sql &= ",tb1.J104402 as tb1_J104402"
sql &= ",tb1.J104403 as tb1_J104403"
sql &= ",tb1.J104404 as tb1_J104404"
sql &= ",tb1.J104405 as tb1_J104405"
sql &= ",tb1.J104406 as tb1_J104406"
sql &= ",tb1.J104407 as tb1_J104407"
sql &= ",tb1.J104408 as tb1_J104408"
sql &= ",tb1.J104409 as tb1_J104409"
sql &= ",tb1.J104410 as tb1_J104410"
sql &= ",tb1.J104411 as tb1_J104411"
sql &= ",tb1.J104412 as tb1_J104412"
sql &= ",tb1.J104413 as tb1_J104413"
sql &= ",tb1.J104414 as tb1_J104414"
sql &= ",tb1.J104415 as tb1_J104415"
sql &= ",tb1.J104501 as tb1_J104501"
sql &= ",tb1.J104502 as tb1_J104502"
sql &= ",tb1.J104503 as tb1_J104503"
sql &= ",tb1.J104504 as tb1_J104504"
sql &= ",tb1.J104505 as tb1_J104505"
sql &= ",tb1.J104506 as tb1_J104506"
sql &= ",tb1.J104507 as tb1_J104507"
sql &= ",tb1.J104508 as tb1_J104508"
sql &= ",tb1.J104509 as tb1_J104509"
sql &= ",tb1.J104510 as tb1_J104510"
sql &= ",tb1.J104511 as tb1_J104511"
sql &= ",tb1.J104512 as tb1_J104512"
sql &= ",tb1.J104513 as tb1_J104513"
sql &= ",tb1.J104514 as tb1_J104514"
sql &= ",tb1.J104515 as tb1_J104515"
' From here the J2 columns follow the J1 group names with 2 in place of 1. The update treats each
' J2 group the same way as its J1 counterpart: J2001xx to J2004xx and J2040xx get '', and J2041xx,
' J2044xx and J2045xx get 0.
sql &= ",tb1.J200101 as tb1_J200101"
sql &= ",tb1.J200102 as tb1_J200102"
sql &= ",tb1.J200103 as tb1_J200103"
sql &= ",tb1.J200104 as tb1_J200104"
sql &= ",tb1.J200105 as tb1_J200105"
sql &= ",tb1.J200106 as tb1_J200106"
sql &= ",tb1.J200107 as tb1_J200107"
sql &= ",tb1.J200108 as tb1_J200108"
sql &= ",tb1.J200109 as tb1_J200109"
sql &= ",tb1.J200201 as tb1_J200201"
sql &= ",tb1.J200202 as tb1_J200202"
sql &= ",tb1.J200203 as tb1_J200203"
sql &= ",tb1.J200204 as tb1_J200204"
sql &= ",tb1.J200205 as tb1_J200205"
sql &= ",tb1.J200206 as tb1_J200206"
sql &= ",tb1.J200207 as tb1_J200207"
sql &= ",tb1.J200208 as tb1_J200208"
sql &= ",tb1.J200209 as tb1_J200209"
sql &= ",tb1.J200301 as tb1_J200301"
sql &= ",tb1.J200302 as tb1_J200302"
sql &= ",tb1.J200303 as tb1_J200303"
sql &= ",tb1.J200304 as tb1_J200304"
sql &= ",tb1.J200305 as tb1_J200305"
sql &= ",tb1.J200306 as tb1_J200306"
sql &= ",tb1.J200307 as tb1_J200307"
sql &= ",tb1.J200308 as tb1_J200308"
sql &= ",tb1.J200309 as tb1_J200309"
sql &= ",tb1.J200401 as tb1_J200401"
sql &= ",tb1.J200402 as tb1_J200402"
sql &= ",tb1.J200403 as tb1_J200403"
sql &= ",tb1.J200404 as tb1_J200404"
sql &= ",tb1.J200405 as tb1_J200405"
sql &= ",tb1.J200406 as tb1_J200406"
sql &= ",tb1.J200407 as tb1_J200407"
sql &= ",tb1.J200408 as tb1_J200408"
sql &= ",tb1.J200409 as tb1_J200409"
' J2040xx is the last J2 group reset to ''. The J2 groups that follow it here are the ones the
' loop sets to 0.
sql &= ",tb1.J204001 as tb1_J204001"
sql &= ",tb1.J204002 as tb1_J204002"
sql &= ",tb1.J204003 as tb1_J204003"
sql &= ",tb1.J204004 as tb1_J204004"
sql &= ",tb1.J204005 as tb1_J204005"
sql &= ",tb1.J204006 as tb1_J204006"
sql &= ",tb1.J204007 as tb1_J204007"
sql &= ",tb1.J204008 as tb1_J204008"
sql &= ",tb1.J204009 as tb1_J204009"
sql &= ",tb1.J204101 as tb1_J204101"
sql &= ",tb1.J204102 as tb1_J204102"
sql &= ",tb1.J204103 as tb1_J204103"
sql &= ",tb1.J204104 as tb1_J204104"
sql &= ",tb1.J204105 as tb1_J204105"
sql &= ",tb1.J204106 as tb1_J204106"
sql &= ",tb1.J204107 as tb1_J204107"
sql &= ",tb1.J204108 as tb1_J204108"
sql &= ",tb1.J204109 as tb1_J204109"
sql &= ",tb1.J204401 as tb1_J204401"
sql &= ",tb1.J204402 as tb1_J204402"
sql &= ",tb1.J204403 as tb1_J204403"
sql &= ",tb1.J204404 as tb1_J204404"
sql &= ",tb1.J204405 as tb1_J204405"
sql &= ",tb1.J204406 as tb1_J204406"
sql &= ",tb1.J204407 as tb1_J204407"
sql &= ",tb1.J204408 as tb1_J204408"
sql &= ",tb1.J204409 as tb1_J204409"
sql &= ",tb1.J204501 as tb1_J204501"
sql &= ",tb1.J204502 as tb1_J204502"
sql &= ",tb1.J204503 as tb1_J204503"
sql &= ",tb1.J204504 as tb1_J204504"
sql &= ",tb1.J204505 as tb1_J204505"
sql &= ",tb1.J204506 as tb1_J204506"
sql &= ",tb1.J204507 as tb1_J204507"
sql &= ",tb1.J204508 as tb1_J204508"
sql &= ",tb1.J204509 as tb1_J204509"
' The alias tb1 lets the subquery in the where clause look up 保険者マスタ by the current row's own TCD
' and HCD. FiscalYear, PrefectureNumber and InsurerNumber are read from the instance when this
' text is built, so they must hold the wanted values before the call. The HCD range applies under
' both gikbn1 values: with gikbn1 = 1, an insurer with HCD 350 and SEL = 1 is still left out. With
' gikbn1 = 1, an insurer with no row in 保険者マスタ gives a NULL subquery result, which never equals 1,
' so its rows are skipped.
sql &= " from JISY07001B as tb1"
' gikbn1 picks the filter. With 0, only rows whose HCD equals InsurerNumber match. With 1, only
' rows whose insurer has SEL = 1 in 保険者マスタ match. Any other value matches no row, so nothing
' changes and the method still returns True. For example, with gikbn1 = 0 and InsurerNumber = 12,
' only HCD 12 rows are reset.
sql &= "  where tb1.NENDO =  '" & FiscalYear & "'  and  tb1.TCD =  " & PrefectureNumber.ToString & "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))  and  tb1.HCD between 001 and 299 "


        ' Only the query, the reads and the updates run inside the Try, so only failures in those
        ' steps get the method-name prefix from the Catch.
        Try
            ' Declared once, but the first assignment in the loop replaces its whole text on every
            ' pass, so nothing from the previous row's statement carries into the next.
            Dim updSql As String

            ' _database is an Object, so with Option Strict Off, ExecuteSql2 and ExecuteSql are
            ' bound at run time. A missing member, or a result that is not an OdbcDataReader,
            ' fails only when this line runs, and the Catch below wraps it.
            dr1 = _database.ExecuteSql2(sql)
            ' With no matching rows the loop is skipped, and flag still becomes True below.
            If dr1.HasRows Then
                ' The select has no order by, so rows come in whatever order the database returns.
                ' The order does not change the outcome, because each update writes the same
                ' constants into the one row picked by its PKSEQ.
                Do While dr1.Read

                    ' Only J columns are reset. PKSEQ, NENDO, TUKI, TCD, HCD, DIV and CHKKEY keep
                    ' their values, so the row stays in the same year, prefecture and insurer. The
                    ' J1 groups run from 01 to 15 and the J2 groups from 01 to 09, the same as in
                    ' the select list.
                    updSql = "UPDATE JISY07001B SET "
                    ' Only this first column has no leading comma, and every later one starts with
                    ' a comma. A column inserted before this line must take the bare form, and
                    ' this one must then gain a comma, or the statement will not parse.
                    updSql &= " J100101 = ''"
                    updSql &= ",J100102 = ''"
                    updSql &= ",J100103 = ''"
                    updSql &= ",J100104 = ''"
                    updSql &= ",J100105 = ''"
                    updSql &= ",J100106 = ''"
                    updSql &= ",J100107 = ''"
                    updSql &= ",J100108 = ''"
                    updSql &= ",J100109 = ''"
                    updSql &= ",J100110 = ''"
                    updSql &= ",J100111 = ''"
                    updSql &= ",J100112 = ''"
                    updSql &= ",J100113 = ''"
                    updSql &= ",J100114 = ''"
                    updSql &= ",J100115 = ''"
                    ' Each J1 text group has fifteen entries here, 01 to 15, matching the select.
                    ' Dropping an entry leaves that column holding its old value while the rest of
                    ' the row is reset.
                    updSql &= ",J100201 = ''"
                    updSql &= ",J100202 = ''"
                    updSql &= ",J100203 = ''"
                    updSql &= ",J100204 = ''"
                    updSql &= ",J100205 = ''"
                    updSql &= ",J100206 = ''"
                    updSql &= ",J100207 = ''"
                    updSql &= ",J100208 = ''"
                    updSql &= ",J100209 = ''"
                    updSql &= ",J100210 = ''"
                    updSql &= ",J100211 = ''"
                    updSql &= ",J100212 = ''"
                    updSql &= ",J100213 = ''"
                    updSql &= ",J100214 = ''"
                    updSql &= ",J100215 = ''"
                    updSql &= ",J100301 = ''"
                    updSql &= ",J100302 = ''"
                    updSql &= ",J100303 = ''"
                    updSql &= ",J100304 = ''"
                    updSql &= ",J100305 = ''"
                    updSql &= ",J100306 = ''"
                    updSql &= ",J100307 = ''"
                    updSql &= ",J100308 = ''"
                    updSql &= ",J100309 = ''"
                    updSql &= ",J100310 = ''"
                    updSql &= ",J100311 = ''"
                    updSql &= ",J100312 = ''"
                    updSql &= ",J100313 = ''"
                    updSql &= ",J100314 = ''"
                    updSql &= ",J100315 = ''"
                    updSql &= ",J100401 = ''"
                    updSql &= ",J100402 = ''"
                    updSql &= ",J100403 = ''"
                    updSql &= ",J100404 = ''"
                    updSql &= ",J100405 = ''"
                    updSql &= ",J100406 = ''"
                    updSql &= ",J100407 = ''"
                    updSql &= ",J100408 = ''"
                    updSql &= ",J100409 = ''"
                    updSql &= ",J100410 = ''"
                    updSql &= ",J100411 = ''"
                    updSql &= ",J100412 = ''"
                    updSql &= ",J100413 = ''"
                    updSql &= ",J100414 = ''"
                    updSql &= ",J100415 = ''"
                    updSql &= ",J104001 = ''"
                    updSql &= ",J104002 = ''"
                    updSql &= ",J104003 = ''"
                    updSql &= ",J104004 = ''"
                    updSql &= ",J104005 = ''"
                    updSql &= ",J104006 = ''"
                    updSql &= ",J104007 = ''"
                    updSql &= ",J104008 = ''"
                    updSql &= ",J104009 = ''"
                    updSql &= ",J104010 = ''"
                    updSql &= ",J104011 = ''"
                    updSql &= ",J104012 = ''"
                    updSql &= ",J104013 = ''"
                    updSql &= ",J104014 = ''"
                    updSql &= ",J104015 = ''"
                    ' The numeric groups J1041xx, J1044xx and J1045xx get the value 0, appended as
                    ' the text "0". Every other J group gets ''. A column added to a group must
                    ' follow that group's choice, or its type may not accept the value.
                    updSql &= ",J104101 =  " & 0
                    ' Each numeric entry has two spaces after the equals sign, and the extra
                    ' whitespace does not matter to SQL. For example, this line appends ",J104102
                    ' =  0".
                    updSql &= ",J104102 =  " & 0
                    updSql &= ",J104103 =  " & 0
                    updSql &= ",J104104 =  " & 0
                    updSql &= ",J104105 =  " & 0
                    updSql &= ",J104106 =  " & 0
                    updSql &= ",J104107 =  " & 0
                    updSql &= ",J104108 =  " & 0
                    updSql &= ",J104109 =  " & 0
                    updSql &= ",J104110 =  " & 0
                    updSql &= ",J104111 =  " & 0
                    updSql &= ",J104112 =  " & 0
                    updSql &= ",J104113 =  " & 0
                    updSql &= ",J104114 =  " & 0
                    updSql &= ",J104115 =  " & 0
                    ' The numbering jumps from J1041xx to J1044xx, here and in the select. Only
                    ' the columns named in this SET list are written, and every other column of
                    ' JISY07001B keeps its value.
                    updSql &= ",J104401 =  " & 0
                    updSql &= ",J104402 =  " & 0
                    updSql &= ",J104403 =  " & 0
                    updSql &= ",J104404 =  " & 0
                    updSql &= ",J104405 =  " & 0
                    updSql &= ",J104406 =  " & 0
                    updSql &= ",J104407 =  " & 0
                    updSql &= ",J104408 =  " & 0
                    updSql &= ",J104409 =  " & 0
                    updSql &= ",J104410 =  " & 0
                    updSql &= ",J104411 =  " & 0
                    updSql &= ",J104412 =  " & 0
                    updSql &= ",J104413 =  " & 0
                    updSql &= ",J104414 =  " & 0
                    updSql &= ",J104415 =  " & 0
                    ' J1045xx is the third and last J1 numeric group. Together with J1041xx and
                    ' J1044xx it makes 3 × 15 = 45 columns set to 0.
                    updSql &= ",J104501 =  " & 0
                    updSql &= ",J104502 =  " & 0
                    updSql &= ",J104503 =  " & 0
                    updSql &= ",J104504 =  " & 0
                    updSql &= ",J104505 =  " & 0
                    updSql &= ",J104506 =  " & 0
                    updSql &= ",J104507 =  " & 0
                    updSql &= ",J104508 =  " & 0
                    updSql &= ",J104509 =  " & 0
                    updSql &= ",J104510 =  " & 0
                    updSql &= ",J104511 =  " & 0
                    updSql &= ",J104512 =  " & 0
                    updSql &= ",J104513 =  " & 0
                    updSql &= ",J104514 =  " & 0
                    updSql &= ",J104515 =  " & 0
                    ' The J2 text groups begin here, each nine wide. J1 and J2 columns go in the
                    ' same single UPDATE, so for a given row they are written by one statement
                    ' rather than two.
                    updSql &= ",J200101 = ''"
                    updSql &= ",J200102 = ''"
                    updSql &= ",J200103 = ''"
                    updSql &= ",J200104 = ''"
                    updSql &= ",J200105 = ''"
                    updSql &= ",J200106 = ''"
                    updSql &= ",J200107 = ''"
                    updSql &= ",J200108 = ''"
                    updSql &= ",J200109 = ''"
                    updSql &= ",J200201 = ''"
                    updSql &= ",J200202 = ''"
                    updSql &= ",J200203 = ''"
                    updSql &= ",J200204 = ''"
                    updSql &= ",J200205 = ''"
                    updSql &= ",J200206 = ''"
                    updSql &= ",J200207 = ''"
                    updSql &= ",J200208 = ''"
                    updSql &= ",J200209 = ''"
                    ' J2003xx and J2004xx stop at 09 like every J2 group, so there are no entries
                    ' 10 to 15 for them here or in the select.
                    updSql &= ",J200301 = ''"
                    updSql &= ",J200302 = ''"
                    updSql &= ",J200303 = ''"
                    updSql &= ",J200304 = ''"
                    updSql &= ",J200305 = ''"
                    updSql &= ",J200306 = ''"
                    updSql &= ",J200307 = ''"
                    updSql &= ",J200308 = ''"
                    updSql &= ",J200309 = ''"
                    updSql &= ",J200401 = ''"
                    updSql &= ",J200402 = ''"
                    updSql &= ",J200403 = ''"
                    updSql &= ",J200404 = ''"
                    updSql &= ",J200405 = ''"
                    updSql &= ",J200406 = ''"
                    updSql &= ",J200407 = ''"
                    updSql &= ",J200408 = ''"
                    updSql &= ",J200409 = ''"
                    ' J2040xx is reset to '', like J1040xx, and the J2 numeric groups start right
                    ' after it.
                    updSql &= ",J204001 = ''"
                    updSql &= ",J204002 = ''"
                    updSql &= ",J204003 = ''"
                    updSql &= ",J204004 = ''"
                    updSql &= ",J204005 = ''"
                    updSql &= ",J204006 = ''"
                    updSql &= ",J204007 = ''"
                    updSql &= ",J204008 = ''"
                    updSql &= ",J204009 = ''"
                    ' J2041xx, J2044xx and J2045xx take 0, just as J1041xx, J1044xx and J1045xx
                    ' do. Being nine wide, they add 27 numeric columns against the 45 in J1.
                    updSql &= ",J204101 =  " & 0
                    updSql &= ",J204102 =  " & 0
                    updSql &= ",J204103 =  " & 0
                    updSql &= ",J204104 =  " & 0
                    updSql &= ",J204105 =  " & 0
                    updSql &= ",J204106 =  " & 0
                    updSql &= ",J204107 =  " & 0
                    updSql &= ",J204108 =  " & 0
                    updSql &= ",J204109 =  " & 0
                    updSql &= ",J204401 =  " & 0
                    updSql &= ",J204402 =  " & 0
                    updSql &= ",J204403 =  " & 0
                    updSql &= ",J204404 =  " & 0
                    updSql &= ",J204405 =  " & 0
                    updSql &= ",J204406 =  " & 0
                    updSql &= ",J204407 =  " & 0
                    updSql &= ",J204408 =  " & 0
                    updSql &= ",J204409 =  " & 0
                    updSql &= ",J204501 =  " & 0
                    updSql &= ",J204502 =  " & 0
                    updSql &= ",J204503 =  " & 0
                    updSql &= ",J204504 =  " & 0
                    updSql &= ",J204505 =  " & 0
                    updSql &= ",J204506 =  " & 0
                    updSql &= ",J204507 =  " & 0
                    updSql &= ",J204508 =  " & 0
                    ' This is the last SET entry, so it has no trailing comma. The where clause
                    ' appended next begins with a space so that it does not run into this 0.
                    updSql &= ",J204509 =  " & 0
                    ' PKSEQ is placed unquoted, so it must be numeric. Each UPDATE touches exactly
                    ' the one row just read.
                    updSql += " where PKSEQ = " & dr1("tb1_PKSEQ") & ";"

                    ' Each row is updated by its own statement while the reader is still open. If
                    ' one update fails, rows already reset by earlier statements stay reset, since
                    ' nothing here undoes them.
                    _database.ExecuteSql(updSql)

                Loop
            End If

            ' Reached only after every row has been updated. An exception skips this line and
            ' leaves through the Catch, so False is never returned.
            flag = True

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException for the caller.
            Throw New Exception("J06006更CL1 " & ex.Message, ex)
        Finally
            ' dr1 is still Nothing if ExecuteSql2 threw before returning. Otherwise the reader is
            ' released on both the success path and the failure path.
            If dr1 IsNot Nothing Then
                ' The Finally runs before the wrapped exception leaves the method, so the reader
                ' is released before the caller sees the failure.
                dr1.Dispose()
            End If
        End Try
        ' Because the Catch always throws, a caller must catch the exception to learn of a
        ' failure. Testing this return value alone cannot detect one.
        Return flag

    End Function
End Class

' For one fiscal year and prefecture, J06022更CL1 finds the DIV 1 rows of JISY07021 for either one
' insurer or every insurer flagged in 保険者マスタ. It then resets each found row's J1/J2 figures to
' blanks or zeros while keeping its key columns. A single SELECT feeds a reader, and each row read
' drives its own UPDATE keyed by PKSEQ through the class's _database object. The filter values
' come from the class's FiscalYear, PrefectureNumber and InsurerNumber members, so these must be
' set before the call. The function returns True when it finishes and otherwise throws, wrapping
' the cause.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Public Class ClsKousinJ
    '変数設定******************************************************

    Function J06022更CL1(ByVal gikbn1 As Integer) As Boolean

        '年度更新　取込しない

        Dim tdr As Odbc.OdbcDataReader = Nothing

        ' Holds the SELECT text; every filter value is spliced in as text, so the quoting on each
        ' line decides whether it is read as a string or a number.
        Dim wsql As String = ""

        ' The column list covers PKSEQ, the key columns and every J column, each with a tb1_
        ' alias. Only tb1_PKSEQ, tb1_NENDO, tb1_TCD, tb1_HCD, tb1_DIV and tb1_CHKKEY are read back
        ' in the loop below, so those six aliases must stay in step with the tdr.Item names.
        wsql = "select "
        wsql = wsql & " tb1.PKSEQ as tb1_PKSEQ"
        wsql = wsql & ",tb1.NENDO as tb1_NENDO"			' 年度
        wsql = wsql & ",tb1.TUKI as tb1_TUKI"			' 月
        wsql = wsql & ",tb1.TCD as tb1_TCD"			' 都道府県番号
        wsql = wsql & ",tb1.HCD as tb1_HCD"			' 保険者番号
        wsql = wsql & ",tb1.DIV as tb1_DIV"			' 区分
        wsql = wsql & ",tb1.CHKKEY as tb1_CHKKEY"			' チェックキー
        ' J1001xx to J1004xx are the female block: two-year age bands from 43 upward, followed by
        ' subtotal and 86-year split columns. The UPDATE below sets all of them to an empty
        ' string.
        wsql = wsql & ",tb1.J100101 as tb1_J100101"			' 女43･44歳
        wsql = wsql & ",tb1.J100102 as tb1_J100102"			' 女45･46歳
        wsql = wsql & ",tb1.J100103 as tb1_J100103"			' 女47･48歳
        wsql = wsql & ",tb1.J100104 as tb1_J100104"			' 女49･50歳
        wsql = wsql & ",tb1.J100105 as tb1_J100105"			' 女51･52歳
        wsql = wsql & ",tb1.J100106 as tb1_J100106"			' 女53･54歳
        wsql = wsql & ",tb1.J100107 as tb1_J100107"			' 女55･56歳
        wsql = wsql & ",tb1.J100108 as tb1_J100108"			' 女57･58歳
        wsql = wsql & ",tb1.J100109 as tb1_J100109"			' 女59･60歳
        wsql = wsql & ",tb1.J100201 as tb1_J100201"			' 女61･62歳
        wsql = wsql & ",tb1.J100202 as tb1_J100202"			' 女63･64歳
        wsql = wsql & ",tb1.J100203 as tb1_J100203"			' 女65･66歳
        wsql = wsql & ",tb1.J100204 as tb1_J100204"			' 女67･68歳
        wsql = wsql & ",tb1.J100205 as tb1_J100205"			' 女69･70歳
        wsql = wsql & ",tb1.J100206 as tb1_J100206"			' 女71･72歳
        wsql = wsql & ",tb1.J100207 as tb1_J100207"			' 女73･74歳
        wsql = wsql & ",tb1.J100208 as tb1_J100208"			' 女75･76歳
        wsql = wsql & ",tb1.J100209 as tb1_J100209"			' 女77･78歳
        wsql = wsql & ",tb1.J100301 as tb1_J100301"			' 女79･80歳
        wsql = wsql & ",tb1.J100302 as tb1_J100302"			' 女81･82歳
        wsql = wsql & ",tb1.J100303 as tb1_J100303"			' 女83･84歳
        wsql = wsql & ",tb1.J100304 as tb1_J100304"			' 女85･86歳
        wsql = wsql & ",tb1.J100305 as tb1_J100305"			' 女87･88歳
        wsql = wsql & ",tb1.J100306 as tb1_J100306"			' 女89･90歳
        wsql = wsql & ",tb1.J100307 as tb1_J100307"			' 女91･92歳
        wsql = wsql & ",tb1.J100308 as tb1_J100308"			' 女93･94歳
        wsql = wsql & ",tb1.J100309 as tb1_J100309"			' 女95･96歳
        wsql = wsql & ",tb1.J100401 as tb1_J100401"			' 女97･98歳
        wsql = wsql & ",tb1.J100402 as tb1_J100402"			' 女99･100歳
        wsql = wsql & ",tb1.J100403 as tb1_J100403"			' 女101歳
        wsql = wsql & ",tb1.J100404 as tb1_J100404"
        wsql = wsql & ",tb1.J100405 as tb1_J100405"
        wsql = wsql & ",tb1.J100406 as tb1_J100406"			' 女小計
        wsql = wsql & ",tb1.J100407 as tb1_J100407"
        wsql = wsql & ",tb1.J100408 as tb1_J100408"			' 女86歳未満
        wsql = wsql & ",tb1.J100409 as tb1_J100409"			' 女86歳以上
        ' The J1040xx group, like J1001xx to J1004xx, is cleared to an empty string, while the
        ' J1041xx, J1044xx and J1045xx groups that follow are set to 0, so the blank-versus-zero
        ' split in the UPDATE follows these group boundaries.
        wsql = wsql & ",tb1.J104001 as tb1_J104001"			' 女40代
        wsql = wsql & ",tb1.J104002 as tb1_J104002"			' 女50代
        wsql = wsql & ",tb1.J104003 as tb1_J104003"			' 女60代
        wsql = wsql & ",tb1.J104004 as tb1_J104004"			' 女70代
        wsql = wsql & ",tb1.J104005 as tb1_J104005"			' 女80代
        wsql = wsql & ",tb1.J104006 as tb1_J104006"
        wsql = wsql & ",tb1.J104007 as tb1_J104007"
        wsql = wsql & ",tb1.J104008 as tb1_J104008"			' 女平均年齢
        wsql = wsql & ",tb1.J104009 as tb1_J104009"
        wsql = wsql & ",tb1.J104101 as tb1_J104101"			' 女40代
        wsql = wsql & ",tb1.J104102 as tb1_J104102"			' 女50代
        wsql = wsql & ",tb1.J104103 as tb1_J104103"			' 女60代
        wsql = wsql & ",tb1.J104104 as tb1_J104104"			' 女70代
        wsql = wsql & ",tb1.J104105 as tb1_J104105"			' 女80代
        wsql = wsql & ",tb1.J104106 as tb1_J104106"
        wsql = wsql & ",tb1.J104107 as tb1_J104107"
        wsql = wsql & ",tb1.J104108 as tb1_J104108"			' 女平均年齢
        wsql = wsql & ",tb1.J104109 as tb1_J104109"
        wsql = wsql & ",tb1.J104401 as tb1_J104401"
        wsql = wsql & ",tb1.J104402 as tb1_J104402"
        wsql = wsql & ",tb1.J104403 as tb1_J104403"
        wsql = wsql & ",tb1.J104404 as tb1_J104404"
        wsql = wsql & ",tb1.J104405 as tb1_J104405"
        wsql = wsql & ",tb1.J104406 as tb1_J104406"
        wsql = wsql & ",tb1.J104407 as tb1_J104407"
        wsql = wsql & ",tb1.J104408 as tb1_J104408"			' 女平均年齢
        wsql = wsql & ",tb1.J104409 as tb1_J104409"
        wsql = wsql & ",tb1.J104501 as tb1_J104501"			' 女40代
        wsql = wsql & ",tb1.J104502 as tb1_J104502"			' 女50代
        wsql = wsql & ",tb1.J104503 as tb1_J104503"			' 女60代
        wsql = wsql & ",tb1.J104504 as tb1_J104504"			' 女70代
        wsql = wsql & ",tb1.J104505 as tb1_J104505"			' 女80代
        wsql = wsql & ",tb1.J104506 as tb1_J104506"
        wsql = wsql & ",tb1.J104507 as tb1_J104507"
        wsql = wsql & ",tb1.J104508 as tb1_J104508"			' 女平均年齢
        wsql = wsql & ",tb1.J104509 as tb1_J104509"
        ' The J2 columns repeat the J1 layout for males and are reset with the same split of empty
        ' strings and zeros.
        wsql = wsql & ",tb1.J200101 as tb1_J200101"			' 男43･44歳
        wsql = wsql & ",tb1.J200102 as tb1_J200102"			' 男45･46歳
        wsql = wsql & ",tb1.J200103 as tb1_J200103"			' 男47･48歳
        wsql = wsql & ",tb1.J200104 as tb1_J200104"			' 男49･50歳
        wsql = wsql & ",tb1.J200105 as tb1_J200105"			' 男51･52歳
        wsql = wsql & ",tb1.J200106 as tb1_J200106"			' 男53･54歳
        wsql = wsql & ",tb1.J200107 as tb1_J200107"			' 男55･56歳
        wsql = wsql & ",tb1.J200108 as tb1_J200108"			' 男57･58歳
        wsql = wsql & ",tb1.J200109 as tb1_J200109"			' 男59･60歳
        wsql = wsql & ",tb1.J200201 as tb1_J200201"			' 男61･62歳
        wsql = wsql & ",tb1.J200202 as tb1_J200202"			' 男63･64歳
        wsql = wsql & ",tb1.J200203 as tb1_J200203"			' 男65･66歳
        wsql = wsql & ",tb1.J200204 as tb1_J200204"			' 男67･68歳
        wsql = wsql & ",tb1.J200205 as tb1_J200205"			' 男69･70歳
        wsql = wsql & ",tb1.J200206 as tb1_J200206"			' 男71･72歳
        wsql = wsql & ",tb1.J200207 as tb1_J200207"			' 男73･74歳
        wsql = wsql & ",tb1.J200208 as tb1_J200208"			' 男75･76歳
        wsql = wsql & ",tb1.J200209 as tb1_J200209"			' 男77･78歳
        wsql = wsql & ",tb1.J200301 as tb1_J200301"			' 男79･80歳
        wsql = wsql & ",tb1.J200302 as tb1_J200302"			' 男81･82歳
        wsql = wsql & ",tb1.J200303 as tb1_J200303"			' 男83･84歳
        wsql = wsql & ",tb1.J200304 as tb1_J200304"			' 男85･86歳
        wsql = wsql & ",tb1.J200305 as tb1_J200305"			' 男87･88歳
        wsql = wsql & ",tb1.J200306 as tb1_J200306"			' 男89･90歳
        wsql = wsql & ",tb1.J200307 as tb1_J200307"			' 男91･92歳
        wsql = wsql & ",tb1.J200308 as tb1_J200308"			' 男93･94歳
        wsql = wsql & ",tb1.J200309 as tb1_J200309"			' 男95･96歳
        wsql = wsql & ",tb1.J200401 as tb1_J200401"			' 男97･98歳
        wsql = wsql & ",tb1.J200402 as tb1_J200402"			' 男99･100歳
        wsql = wsql & ",tb1.J200403 as tb1_J200403"			' 男101歳
        wsql = wsql & ",tb1.J200404 as tb1_J200404"
        wsql = wsql & ",tb1.J200405 as tb1_J200405"
        wsql = wsql & ",tb1.J200406 as tb1_J200406"			' 男小計
        wsql = wsql & ",tb1.J200407 as tb1_J200407"
        wsql = wsql & ",tb1.J200408 as tb1_J200408"			' 男86歳未満
        wsql = wsql & ",tb1.J200409 as tb1_J200409"			' 男86歳以上
        wsql = wsql & ",tb1.J204001 as tb1_J204001"			' 男40代
        wsql = wsql & ",tb1.J204002 as tb1_J204002"			' 男50代
        wsql = wsql & ",tb1.J204003 as tb1_J204003"			' 男60代
        wsql = wsql & ",tb1.J204004 as tb1_J204004"			' 男70代
        wsql = wsql & ",tb1.J204005 as tb1_J204005"			' 男80代
        wsql = wsql & ",tb1.J204006 as tb1_J204006"
        wsql = wsql & ",tb1.J204007 as tb1_J204007"
        wsql = wsql & ",tb1.J204008 as tb1_J204008"			' 男平均年齢
        wsql = wsql & ",tb1.J204009 as tb1_J204009"
        wsql = wsql & ",tb1.J204101 as tb1_J204101"			' 男40代
        wsql = wsql & ",tb1.J204102 as tb1_J204102"			' 男50代
        wsql = wsql & ",tb1.J204103 as tb1_J204103"			' 男60代
        wsql = wsql & ",tb1.J204104 as tb1_J204104"			' 男70代
        wsql = wsql & ",tb1.J204105 as tb1_J204105"			' 男80代
        wsql = wsql & ",tb1.J204106 as tb1_J204106"
        wsql = wsql & ",tb1.J204107 as tb1_J204107"
        wsql = wsql & ",tb1.J204108 as tb1_J204108"			' 男平均年齢
        wsql = wsql & ",tb1.J204109 as tb1_J204109"
        wsql = wsql & ",tb1.J204401 as tb1_J204401"
        wsql = wsql & ",tb1.J204402 as tb1_J204402"
        wsql = wsql & ",tb1.J204403 as tb1_J204403"
        wsql = wsql & ",tb1.J204404 as tb1_J204404"
        wsql = wsql & ",tb1.J204405 as tb1_J204405"
        wsql = wsql & ",tb1.J204406 as tb1_J204406"
        wsql = wsql & ",tb1.J204407 as tb1_J204407"
        wsql = wsql & ",tb1.J204408 as tb1_J204408"			' 男平均年齢
        wsql = wsql & ",tb1.J204409 as tb1_J204409"
        wsql = wsql & ",tb1.J204501 as tb1_J204501"			' 男40代
        wsql = wsql & ",tb1.J204502 as tb1_J204502"			' 男50代
        wsql = wsql & ",tb1.J204503 as tb1_J204503"			' 男60代
        wsql = wsql & ",tb1.J204504 as tb1_J204504"			' 男70代
        wsql = wsql & ",tb1.J204505 as tb1_J204505"			' 男80代
        wsql = wsql & ",tb1.J204506 as tb1_J204506"
        wsql = wsql & ",tb1.J204507 as tb1_J204507"
        wsql = wsql & ",tb1.J204508 as tb1_J204508"			' 男平均年齢
        wsql = wsql & ",tb1.J204509 as tb1_J204509"
        ' The same table is read here and updated in the loop, so the SELECT and the UPDATE must
        ' name the same table for PKSEQ to point at the right row.
        wsql = wsql & " from JISY07021 as tb1"
        ' NENDO is compared as a quoted string, so FiscalYear is inserted between single quotes;
        ' TCD and HCD below are compared unquoted as numbers.
        wsql = wsql & "  where tb1.NENDO =  '" & FiscalYear & "' "
        wsql = wsql & " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 picks the insurer scope inside SQL. With 0, the first branch keeps only rows
        ' whose HCD equals InsurerNumber; with 1, the second branch keeps every insurer of the
        ' prefecture whose 保険者マスタ row has SEL = 1. Example: gikbn1 = 0 and InsurerNumber 350 gives
        ' "(tb1.HCD = 350 and 0 = 0) or (... and 0= 1)", so only HCD 350 matches. Any other gikbn1
        ' value makes both branches false and no rows are found.
        wsql = wsql & " and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or "
        ' The subquery looks up the insurer master by the row's own TCD and HCD. If no master row
        ' exists, its result is NULL, NULL = 1 is not true, and that data row is skipped in the
        ' gikbn1 = 1 case.
        wsql = wsql & "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)) "
        ' The HCD range applies in both scopes. With gikbn1 = 0, an InsurerNumber outside 300 to
        ' 887, such as 100, selects nothing and the function still returns True.
        wsql = wsql & " and  tb1.HCD between 300 and 887 "
        ' DIV is compared unquoted, so 01 is read as the number 1.
        wsql = wsql & " and  tb1.DIV = 01 "

        Try

            ' ExecuteSql2 returns the reader that drives the loop; if it throws, tdr stays Nothing
            ' and the Finally block skips disposal.
            tdr = _database.ExecuteSql2(wsql)

            ' With no matching rows, the loop is skipped and nothing is updated, yet the function
            ' still reports True.
            If tdr.HasRows = True Then

                ' Each row read produces one UPDATE, executed before the next Read, so the number
                ' of statements equals the number of matching rows.
                Do While tdr.Read = True
                    Dim usql1 As String = ""

                    ' The UPDATE is rebuilt from scratch for each row. NENDO, TCD, HCD, DIV and
                    ' CHKKEY are written back with the values just read, so they end unchanged and
                    ' only the J columns are reset.
                    usql1 = "UPDATE JISY07021 SET "

                    ' NENDO is quoted as in the WHERE clause; TCD, HCD and DIV go in unquoted as
                    ' numbers.
                    usql1 += " NENDO =  '" & tdr.Item("tb1_NENDO") & "'"
                    usql1 += ",TCD =  " & tdr.Item("tb1_TCD")
                    usql1 += ",HCD =  " & tdr.Item("tb1_HCD")
                    usql1 += ",DIV =  " & tdr.Item("tb1_DIV")
                    ' CHKKEY is the only written-back value whose single quotes are doubled, so a
                    ' key such as A'B becomes 'A''B' and stays one string literal.
                    usql1 += ",CHKKEY =  '" & tdr.Item("tb1_CHKKEY").ToString.Replace("'", "''") & "'"
                    ' The age-band, total and J1040xx columns of the female block are cleared with
                    ' an empty string rather than 0.
                    usql1 += ",J100101 =  ''"
                    usql1 += ",J100102 =  ''"
                    usql1 += ",J100103 =  ''"
                    usql1 += ",J100104 =  ''"
                    usql1 += ",J100105 =  ''"
                    usql1 += ",J100106 =  ''"
                    usql1 += ",J100107 =  ''"
                    usql1 += ",J100108 =  ''"
                    usql1 += ",J100109 =  ''"
                    usql1 += ",J100201 =  ''"
                    usql1 += ",J100202 =  ''"
                    usql1 += ",J100203 =  ''"
                    usql1 += ",J100204 =  ''"
                    usql1 += ",J100205 =  ''"
                    usql1 += ",J100206 =  ''"
                    usql1 += ",J100207 =  ''"
                    usql1 += ",J100208 =  ''"
                    usql1 += ",J100209 =  ''"
                    usql1 += ",J100301 =  ''"
                    usql1 += ",J100302 =  ''"
                    usql1 += ",J100303 =  ''"
                    usql1 += ",J100304 =  ''"
                    usql1 += ",J100305 =  ''"
                    usql1 += ",J100306 =  ''"
                    usql1 += ",J100307 =  ''"
                    usql1 += ",J100308 =  ''"
                    usql1 += ",J100309 =  ''"
                    usql1 += ",J100401 =  ''"
                    usql1 += ",J100402 =  ''"
                    usql1 += ",J100403 =  ''"
                    usql1 += ",J100404 =  ''"
                    usql1 += ",J100405 =  ''"
                    usql1 += ",J100406 =  ''"
                    usql1 += ",J100407 =  ''"
                    usql1 += ",J100408 =  ''"
                    usql1 += ",J100409 =  ''"
                    usql1 += ",J104001 =  ''"
                    usql1 += ",J104002 =  ''"
                    usql1 += ",J104003 =  ''"
                    usql1 += ",J104004 =  ''"
                    usql1 += ",J104005 =  ''"
                    usql1 += ",J104006 =  ''"
                    usql1 += ",J104007 =  ''"
                    usql1 += ",J104008 =  ''"
                    usql1 += ",J104009 =  ''"
                    ' From J104101 through J104509, the female columns are set to the number 0;
                    ' the & 0 appends the text "0" to the statement.
                    usql1 += ",J104101 =  " & 0
                    usql1 += ",J104102 =  " & 0
                    usql1 += ",J104103 =  " & 0
                    usql1 += ",J104104 =  " & 0
                    usql1 += ",J104105 =  " & 0
                    usql1 += ",J104106 =  " & 0
                    usql1 += ",J104107 =  " & 0
                    usql1 += ",J104108 =  " & 0
                    usql1 += ",J104109 =  " & 0
                    usql1 += ",J104401 =  " & 0
                    usql1 += ",J104402 =  " & 0
                    usql1 += ",J104403 =  " & 0
                    usql1 += ",J104404 =  " & 0
                    usql1 += ",J104405 =  " & 0
                    usql1 += ",J104406 =  " & 0
                    usql1 += ",J104407 =  " & 0
                    usql1 += ",J104408 =  " & 0
                    usql1 += ",J104409 =  " & 0
                    usql1 += ",J104501 =  " & 0
                    usql1 += ",J104502 =  " & 0
                    usql1 += ",J104503 =  " & 0
                    usql1 += ",J104504 =  " & 0
                    usql1 += ",J104505 =  " & 0
                    usql1 += ",J104506 =  " & 0
                    usql1 += ",J104507 =  " & 0
                    usql1 += ",J104508 =  " & 0
                    usql1 += ",J104509 =  " & 0
                    ' The male block mirrors the female one: J2001xx to J2040xx get an empty
                    ' string.
                    usql1 += ",J200101 =  ''"
                    usql1 += ",J200102 =  ''"
                    usql1 += ",J200103 =  ''"
                    usql1 += ",J200104 =  ''"
                    usql1 += ",J200105 =  ''"
                    usql1 += ",J200106 =  ''"
                    usql1 += ",J200107 =  ''"
                    usql1 += ",J200108 =  ''"
                    usql1 += ",J200109 =  ''"
                    usql1 += ",J200201 =  ''"
                    usql1 += ",J200202 =  ''"
                    usql1 += ",J200203 =  ''"
                    usql1 += ",J200204 =  ''"
                    usql1 += ",J200205 =  ''"
                    usql1 += ",J200206 =  ''"
                    usql1 += ",J200207 =  ''"
                    usql1 += ",J200208 =  ''"
                    usql1 += ",J200209 =  ''"
                    usql1 += ",J200301 =  ''"
                    usql1 += ",J200302 =  ''"
                    usql1 += ",J200303 =  ''"
                    usql1 += ",J200304 =  ''"
                    usql1 += ",J200305 =  ''"
                    usql1 += ",J200306 =  ''"
                    usql1 += ",J200307 =  ''"
                    usql1 += ",J200308 =  ''"
                    usql1 += ",J200309 =  ''"
                    usql1 += ",J200401 =  ''"
                    usql1 += ",J200402 =  ''"
                    usql1 += ",J200403 =  ''"
                    usql1 += ",J200404 =  ''"
                    usql1 += ",J200405 =  ''"
                    usql1 += ",J200406 =  ''"
                    usql1 += ",J200407 =  ''"
                    usql1 += ",J200408 =  ''"
                    usql1 += ",J200409 =  ''"
                    usql1 += ",J204001 =  ''"
                    usql1 += ",J204002 =  ''"
                    usql1 += ",J204003 =  ''"
                    usql1 += ",J204004 =  ''"
                    usql1 += ",J204005 =  ''"
                    usql1 += ",J204006 =  ''"
                    usql1 += ",J204007 =  ''"
                    usql1 += ",J204008 =  ''"
                    usql1 += ",J204009 =  ''"
                    ' J204101 through J204509 get 0, matching the female J1041xx to J1045xx
                    ' groups.
                    usql1 += ",J204101 =  " & 0
                    usql1 += ",J204102 =  " & 0
                    usql1 += ",J204103 =  " & 0
                    usql1 += ",J204104 =  " & 0
                    usql1 += ",J204105 =  " & 0
                    usql1 += ",J204106 =  " & 0
                    usql1 += ",J204107 =  " & 0
                    usql1 += ",J204108 =  " & 0
                    usql1 += ",J204109 =  " & 0
                    usql1 += ",J204401 =  " & 0
                    usql1 += ",J204402 =  " & 0
                    usql1 += ",J204403 =  " & 0
                    usql1 += ",J204404 =  " & 0
                    usql1 += ",J204405 =  " & 0
                    usql1 += ",J204406 =  " & 0
                    usql1 += ",J204407 =  " & 0
                    usql1 += ",J204408 =  " & 0
                    usql1 += ",J204409 =  " & 0
                    usql1 += ",J204501 =  " & 0
                    usql1 += ",J204502 =  " & 0
                    usql1 += ",J204503 =  " & 0
                    usql1 += ",J204504 =  " & 0
                    usql1 += ",J204505 =  " & 0
                    usql1 += ",J204506 =  " & 0
                    usql1 += ",J204507 =  " & 0
                    usql1 += ",J204508 =  " & 0
                    usql1 += ",J204509 =  " & 0

                    ' PKSEQ from the current row is the only WHERE condition, so each statement
                    ' touches the rows carrying the PKSEQ just read; the trailing semicolon ends
                    ' the statement.
                    usql1 += " where PKSEQ = " & tdr.Item("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs through _database.ExecuteSql while tdr is still open on the
                    ' SELECT. A failure here ends the loop and goes to the Catch block, so later
                    ' rows are not reached.
                    _database.ExecuteSql(usql1)
                Loop
            End If

            ' This line is reached only after the loop finishes without an exception, so True is
            ' the only value returned; failures surface as exceptions instead.
            J06022更CL1 = True

        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner exception, so callers can tell which step failed and still see the cause.
            ' A Nothing reader from ExecuteSql2 would also land here, as a NullReferenceException
            ' from HasRows.
            Throw New Exception("J06022更CL1 " & ex.Message, ex)
        Finally
            ' Disposing the reader here runs on success and on failure alike, closing the SELECT
            ' result even when an UPDATE throws.
            If tdr IsNot Nothing Then
                tdr.Dispose()
            End If
        End Try

    End Function


End Class

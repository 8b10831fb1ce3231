' Clears or zeroes a fixed set of columns in table JISY07032 for selected rows, while leaving
' other columns at their current values. It reads matching rows first, then builds and runs one
' UPDATE per row, keyed by PKSEQ. The rows are chosen by FiscalYear and PrefectureNumber, and
' either by InsurerNumber or by the SEL flag in 保険者マスタ, depending on gikbn1. Option Strict Off
' lets the Object values returned by the reader indexer be joined straight into the SQL text with
' &. The reader stays open during the loop, so each update runs while the SELECT result is still
' being read.
Option Strict Off
Imports System
Imports System.Data.OleDb
Imports System.Linq
Imports System.Web

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' gikbn1 picks the row set. With 0, only the row whose HCD equals InsurerNumber qualifies.
    ''' With 1, every HCD whose 保険者マスタ row has SEL = 1 qualifies. Any other value makes both
    ''' branches of the filter false, so no rows are read and nothing is updated. The Boolean result
    ''' reports normal completion.
    ''' </summary>
    Public Function J06031更CL2(ByVal gikbn1 As Integer) As Boolean

        ' Declared outside the Try and set to Nothing, so the Finally block can tell whether a
        ' reader was ever opened before disposing it.
        Dim R_Reader As Odbc.OdbcDataReader = Nothing
        ' Starts False and is set True only after the query and every per-row update have finished
        ' without an exception.
        Dim WW_ErrSW As Boolean = False

        Dim SQLtxt As String

        ' The SELECT text is built by appending each column in turn. The column groups follow a
        ' seven-column pattern with suffixes 01 to 07.
        SQLtxt = "select "
        ' Each column gets a tb1_ alias. The update loop reads values by these aliases, so
        ' renaming an alias here needs the same change in the matching R_Reader("tb1_...") lookup
        ' below.
        SQLtxt &= " tb1.PKSEQ as tb1_PKSEQ" 'PKSEQ
        SQLtxt &= ",tb1.NENDO as tb1_NENDO" 'NENDO
        SQLtxt &= ",tb1.TUKI as tb1_TUKI" 'TUKI
        SQLtxt &= ",tb1.TCD as tb1_TCD" 'TCD
        SQLtxt &= ",tb1.HCD as tb1_HCD" 'HCD
        SQLtxt &= ",tb1.DIV as tb1_DIV" 'DIV
        SQLtxt &= ",tb1.CHKKEY as tb1_CHKKEY" 'CHKKEY
        SQLtxt &= ",tb1.J300101 as tb1_J300101" 'J300101
        SQLtxt &= ",tb1.J300102 as tb1_J300102" 'J300102
        SQLtxt &= ",tb1.J300103 as tb1_J300103" 'J300103
        SQLtxt &= ",tb1.J300104 as tb1_J300104" 'J300104
        SQLtxt &= ",tb1.J300105 as tb1_J300105" 'J300105
        SQLtxt &= ",tb1.J300106 as tb1_J300106" 'J300106
        SQLtxt &= ",tb1.J300107 as tb1_J300107" 'J300107
        SQLtxt &= ",tb1.J300201 as tb1_J300201" 'J300201
        SQLtxt &= ",tb1.J300202 as tb1_J300202" 'J300202
        SQLtxt &= ",tb1.J300203 as tb1_J300203" 'J300203
        SQLtxt &= ",tb1.J300204 as tb1_J300204" 'J300204
        SQLtxt &= ",tb1.J300205 as tb1_J300205" 'J300205
        SQLtxt &= ",tb1.J300206 as tb1_J300206" 'J300206
        SQLtxt &= ",tb1.J300207 as tb1_J300207" 'J300207
        SQLtxt &= ",tb1.J300301 as tb1_J300301" 'J300301
        SQLtxt &= ",tb1.J300302 as tb1_J300302" 'J300302
        SQLtxt &= ",tb1.J300303 as tb1_J300303" 'J300303
        SQLtxt &= ",tb1.J300304 as tb1_J300304" 'J300304
        SQLtxt &= ",tb1.J300305 as tb1_J300305" 'J300305
        SQLtxt &= ",tb1.J300306 as tb1_J300306" 'J300306
        SQLtxt &= ",tb1.J300307 as tb1_J300307" 'J300307
        SQLtxt &= ",tb1.J300401 as tb1_J300401" 'J300401
        SQLtxt &= ",tb1.J300402 as tb1_J300402" 'J300402
        SQLtxt &= ",tb1.J300403 as tb1_J300403" 'J300403
        SQLtxt &= ",tb1.J300404 as tb1_J300404" 'J300404
        SQLtxt &= ",tb1.J300405 as tb1_J300405" 'J300405
        SQLtxt &= ",tb1.J300406 as tb1_J300406" 'J300406
        SQLtxt &= ",tb1.J300407 as tb1_J300407" 'J300407
        SQLtxt &= ",tb1.J304001 as tb1_J304001" 'J304001
        SQLtxt &= ",tb1.J304002 as tb1_J304002" 'J304002
        SQLtxt &= ",tb1.J304003 as tb1_J304003" 'J304003
        SQLtxt &= ",tb1.J304004 as tb1_J304004" 'J304004
        SQLtxt &= ",tb1.J304005 as tb1_J304005" 'J304005
        SQLtxt &= ",tb1.J304006 as tb1_J304006" 'J304006
        SQLtxt &= ",tb1.J304007 as tb1_J304007" 'J304007
        SQLtxt &= ",tb1.J304101 as tb1_J304101" 'J304101
        SQLtxt &= ",tb1.J304102 as tb1_J304102" 'J304102
        SQLtxt &= ",tb1.J304103 as tb1_J304103" 'J304103
        SQLtxt &= ",tb1.J304104 as tb1_J304104" 'J304104
        SQLtxt &= ",tb1.J304105 as tb1_J304105" 'J304105
        SQLtxt &= ",tb1.J304106 as tb1_J304106" 'J304106
        SQLtxt &= ",tb1.J304107 as tb1_J304107" 'J304107
        SQLtxt &= ",tb1.J304201 as tb1_J304201" 'J304201
        SQLtxt &= ",tb1.J304202 as tb1_J304202" 'J304202
        SQLtxt &= ",tb1.J304203 as tb1_J304203" 'J304203
        SQLtxt &= ",tb1.J304204 as tb1_J304204" 'J304204
        SQLtxt &= ",tb1.J304205 as tb1_J304205" 'J304205
        SQLtxt &= ",tb1.J304206 as tb1_J304206" 'J304206
        SQLtxt &= ",tb1.J304207 as tb1_J304207" 'J304207
        SQLtxt &= ",tb1.J304701 as tb1_J304701" 'J304701
        SQLtxt &= ",tb1.J304702 as tb1_J304702" 'J304702
        SQLtxt &= ",tb1.J304703 as tb1_J304703" 'J304703
        SQLtxt &= ",tb1.J304704 as tb1_J304704" 'J304704
        SQLtxt &= ",tb1.J304705 as tb1_J304705" 'J304705
        SQLtxt &= ",tb1.J304706 as tb1_J304706" 'J304706
        SQLtxt &= ",tb1.J304707 as tb1_J304707" 'J304707
        SQLtxt &= ",tb1.J304801 as tb1_J304801" 'J304801
        SQLtxt &= ",tb1.J304802 as tb1_J304802" 'J304802
        SQLtxt &= ",tb1.J304803 as tb1_J304803" 'J304803
        SQLtxt &= ",tb1.J304804 as tb1_J304804" 'J304804
        SQLtxt &= ",tb1.J304805 as tb1_J304805" 'J304805
        SQLtxt &= ",tb1.J304806 as tb1_J304806" 'J304806
        SQLtxt &= ",tb1.J304807 as tb1_J304807" 'J304807
        SQLtxt &= ",tb1.J304401 as tb1_J304401" 'J304401
        SQLtxt &= ",tb1.J304402 as tb1_J304402" 'J304402
        SQLtxt &= ",tb1.J304403 as tb1_J304403" 'J304403
        SQLtxt &= ",tb1.J304404 as tb1_J304404" 'J304404
        SQLtxt &= ",tb1.J304405 as tb1_J304405" 'J304405
        SQLtxt &= ",tb1.J304406 as tb1_J304406" 'J304406
        SQLtxt &= ",tb1.J304407 as tb1_J304407" 'J304407
        SQLtxt &= ",tb1.J304501 as tb1_J304501" 'J304501
        SQLtxt &= ",tb1.J304502 as tb1_J304502" 'J304502
        SQLtxt &= ",tb1.J304503 as tb1_J304503" 'J304503
        SQLtxt &= ",tb1.J304504 as tb1_J304504" 'J304504
        SQLtxt &= ",tb1.J304505 as tb1_J304505" 'J304505
        SQLtxt &= ",tb1.J304506 as tb1_J304506" 'J304506
        SQLtxt &= ",tb1.J304507 as tb1_J304507" 'J304507
        SQLtxt &= ",tb1.J400101 as tb1_J400101" 'J400101
        SQLtxt &= ",tb1.J400102 as tb1_J400102" 'J400102
        SQLtxt &= ",tb1.J400103 as tb1_J400103" 'J400103
        SQLtxt &= ",tb1.J400104 as tb1_J400104" 'J400104
        SQLtxt &= ",tb1.J400105 as tb1_J400105" 'J400105
        SQLtxt &= ",tb1.J400106 as tb1_J400106" 'J400106
        SQLtxt &= ",tb1.J400107 as tb1_J400107" 'J400107
        SQLtxt &= ",tb1.J400201 as tb1_J400201" 'J400201
        SQLtxt &= ",tb1.J400202 as tb1_J400202" 'J400202
        SQLtxt &= ",tb1.J400203 as tb1_J400203" 'J400203
        SQLtxt &= ",tb1.J400204 as tb1_J400204" 'J400204
        SQLtxt &= ",tb1.J400205 as tb1_J400205" 'J400205
        SQLtxt &= ",tb1.J400206 as tb1_J400206" 'J400206
        SQLtxt &= ",tb1.J400207 as tb1_J400207" 'J400207
        SQLtxt &= ",tb1.J400301 as tb1_J400301" 'J400301
        SQLtxt &= ",tb1.J400302 as tb1_J400302" 'J400302
        SQLtxt &= ",tb1.J400303 as tb1_J400303" 'J400303
        SQLtxt &= ",tb1.J400304 as tb1_J400304" 'J400304
        SQLtxt &= ",tb1.J400305 as tb1_J400305" 'J400305
        SQLtxt &= ",tb1.J400306 as tb1_J400306" 'J400306
        SQLtxt &= ",tb1.J400307 as tb1_J400307" 'J400307
        SQLtxt &= ",tb1.J400401 as tb1_J400401" 'J400401
        SQLtxt &= ",tb1.J400402 as tb1_J400402" 'J400402
        SQLtxt &= ",tb1.J400403 as tb1_J400403" 'J400403
        SQLtxt &= ",tb1.J400404 as tb1_J400404" 'J400404
        SQLtxt &= ",tb1.J400405 as tb1_J400405" 'J400405
        SQLtxt &= ",tb1.J400406 as tb1_J400406" 'J400406
        SQLtxt &= ",tb1.J400407 as tb1_J400407" 'J400407
        SQLtxt &= ",tb1.J404001 as tb1_J404001" 'J404001
        SQLtxt &= ",tb1.J404002 as tb1_J404002" 'J404002
        SQLtxt &= ",tb1.J404003 as tb1_J404003" 'J404003
        SQLtxt &= ",tb1.J404004 as tb1_J404004" 'J404004
        SQLtxt &= ",tb1.J404005 as tb1_J404005" 'J404005
        SQLtxt &= ",tb1.J404006 as tb1_J404006" 'J404006
        SQLtxt &= ",tb1.J404007 as tb1_J404007" 'J404007
        SQLtxt &= ",tb1.J404101 as tb1_J404101" 'J404101
        SQLtxt &= ",tb1.J404102 as tb1_J404102" 'J404102
        SQLtxt &= ",tb1.J404103 as tb1_J404103" 'J404103
        SQLtxt &= ",tb1.J404104 as tb1_J404104" 'J404104
        SQLtxt &= ",tb1.J404105 as tb1_J404105" 'J404105
        SQLtxt &= ",tb1.J404106 as tb1_J404106" 'J404106
        SQLtxt &= ",tb1.J404107 as tb1_J404107" 'J404107
        SQLtxt &= ",tb1.J404201 as tb1_J404201" 'J404201
        SQLtxt &= ",tb1.J404202 as tb1_J404202" 'J404202
        SQLtxt &= ",tb1.J404203 as tb1_J404203" 'J404203
        SQLtxt &= ",tb1.J404204 as tb1_J404204" 'J404204
        SQLtxt &= ",tb1.J404205 as tb1_J404205" 'J404205
        SQLtxt &= ",tb1.J404206 as tb1_J404206" 'J404206
        SQLtxt &= ",tb1.J404207 as tb1_J404207" 'J404207
        SQLtxt &= ",tb1.J404701 as tb1_J404701" 'J404701
        SQLtxt &= ",tb1.J404702 as tb1_J404702" 'J404702
        SQLtxt &= ",tb1.J404703 as tb1_J404703" 'J404703
        SQLtxt &= ",tb1.J404704 as tb1_J404704" 'J404704
        SQLtxt &= ",tb1.J404705 as tb1_J404705" 'J404705
        SQLtxt &= ",tb1.J404706 as tb1_J404706" 'J404706
        SQLtxt &= ",tb1.J404707 as tb1_J404707" 'J404707
        SQLtxt &= ",tb1.J404801 as tb1_J404801" 'J404801
        SQLtxt &= ",tb1.J404802 as tb1_J404802" 'J404802
        SQLtxt &= ",tb1.J404803 as tb1_J404803" 'J404803
        SQLtxt &= ",tb1.J404804 as tb1_J404804" 'J404804
        SQLtxt &= ",tb1.J404805 as tb1_J404805" 'J404805
        SQLtxt &= ",tb1.J404806 as tb1_J404806" 'J404806
        SQLtxt &= ",tb1.J404807 as tb1_J404807" 'J404807
        SQLtxt &= ",tb1.J404401 as tb1_J404401" 'J404401
        SQLtxt &= ",tb1.J404402 as tb1_J404402" 'J404402
        SQLtxt &= ",tb1.J404403 as tb1_J404403" 'J404403
        SQLtxt &= ",tb1.J404404 as tb1_J404404" 'J404404
        SQLtxt &= ",tb1.J404405 as tb1_J404405" 'J404405
        SQLtxt &= ",tb1.J404406 as tb1_J404406" 'J404406
        SQLtxt &= ",tb1.J404407 as tb1_J404407" 'J404407
        SQLtxt &= ",tb1.J404501 as tb1_J404501" 'J404501
        SQLtxt &= ",tb1.J404502 as tb1_J404502" 'J404502
        SQLtxt &= ",tb1.J404503 as tb1_J404503" 'J404503
        SQLtxt &= ",tb1.J404504 as tb1_J404504" 'J404504
        SQLtxt &= ",tb1.J404505 as tb1_J404505" 'J404505
        SQLtxt &= ",tb1.J404506 as tb1_J404506" 'J404506
        SQLtxt &= ",tb1.J404507 as tb1_J404507" 'J404507
        ' The alias tb1 is also what the correlated subquery in the WHERE clause uses to reach the
        ' current row's TCD and HCD.
        SQLtxt &= " from JISY07032 as tb1"
        ' Single quotes in FiscalYear are doubled, so the value stays inside the quoted string
        ' literal. For example, a value containing one quote is written with two.
        SQLtxt &= "  where tb1.NENDO =  '" & CStr(FiscalYear).Replace("'", "''") & "'"
        ' PrefectureNumber is inserted unquoted, so it is compared as a number.
        SQLtxt &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' This branch and the next each pair a condition with a test on gikbn1. Only one branch
        ' can be true for a given call. With gikbn1 = 0, this branch reduces to "HCD =
        ' InsurerNumber and 0 = 0" and the next one to "... and 0 = 1". So only the insurer's own
        ' row passes.
        SQLtxt &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString
        SQLtxt &= "  and   " & gikbn1.ToString & " = 0)"
        ' The correlated subquery fetches SEL from 保険者マスタ for the same TCD and HCD as the current
        ' row. If no master row exists, the subquery yields NULL, and NULL = 1 is not true, so
        ' that row is excluded. With gikbn1 = 1, only this branch can select rows.
        SQLtxt &= " or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)"
        SQLtxt &= "  = 1  and   " & gikbn1.ToString & "= 1))"
        ' BETWEEN includes both ends, so HCD 300 and HCD 887 both qualify. This range applies in
        ' both modes. In mode 0, an InsurerNumber outside it therefore matches nothing.
        SQLtxt &= "  and  tb1.HCD between 300 and 887"
        ' The unquoted 00 is a numeric literal, so only rows whose DIV compares equal to zero are
        ' read.
        SQLtxt &= "  and  tb1.DIV = 00 "
        Try
            ' ExecuteSql2 returns an ODBC reader over the matching rows. Each row is then turned
            ' into its own UPDATE statement, which runs while this reader is still open.
            R_Reader = _database.ExecuteSql2(SQLtxt)
            ' When no row matches, the loop is skipped and the method still reaches the success
            ' flag. Zero matching rows therefore counts as success.
            If R_Reader.HasRows Then
                Dim updsql As String
                ' Each pass over the loop rebuilds the statement from scratch for the current row.
                ' Nothing is carried over from the previous row except the reused string variable.
                Do While R_Reader.Read

                    ' The SET list follows the same column order as the SELECT list. Each group is
                    ' either blanked, zeroed, or reassigned the value just read.
                    updsql = "UPDATE JISY07032 SET "
                    ' NENDO, and CHKKEY below, are assigned to themselves. This keeps them in the
                    ' SET list without changing their stored values.
                    updsql &= " NENDO =  NENDO"
                    ' TCD, HCD and DIV are written back with the values just read from this same
                    ' row, and the PKSEQ condition targets that row. The values are appended
                    ' unquoted, exactly as the reader returns them.
                    updsql &= ",TCD =  " & R_Reader("tb1_TCD")
                    updsql &= ",HCD =  " & R_Reader("tb1_HCD")
                    updsql &= ",DIV =  " & R_Reader("tb1_DIV")
                    updsql &= ",CHKKEY =  CHKKEY"
                    ' The J3001 to J3004 groups are set to empty strings. So are the J3040, J4001
                    ' to J4004 and J4040 groups further down.
                    updsql &= ",J300101 =  ''"
                    updsql &= ",J300102 =  ''"
                    updsql &= ",J300103 =  ''"
                    updsql &= ",J300104 =  ''"
                    updsql &= ",J300105 =  ''"
                    updsql &= ",J300106 =  ''"
                    updsql &= ",J300107 =  ''"
                    updsql &= ",J300201 =  ''"
                    updsql &= ",J300202 =  ''"
                    updsql &= ",J300203 =  ''"
                    updsql &= ",J300204 =  ''"
                    updsql &= ",J300205 =  ''"
                    updsql &= ",J300206 =  ''"
                    updsql &= ",J300207 =  ''"
                    updsql &= ",J300301 =  ''"
                    updsql &= ",J300302 =  ''"
                    updsql &= ",J300303 =  ''"
                    updsql &= ",J300304 =  ''"
                    updsql &= ",J300305 =  ''"
                    updsql &= ",J300306 =  ''"
                    updsql &= ",J300307 =  ''"
                    updsql &= ",J300401 =  ''"
                    updsql &= ",J300402 =  ''"
                    updsql &= ",J300403 =  ''"
                    updsql &= ",J300404 =  ''"
                    updsql &= ",J300405 =  ''"
                    updsql &= ",J300406 =  ''"
                    updsql &= ",J300407 =  ''"
                    updsql &= ",J304001 =  ''"
                    updsql &= ",J304002 =  ''"
                    updsql &= ",J304003 =  ''"
                    updsql &= ",J304004 =  ''"
                    updsql &= ",J304005 =  ''"
                    updsql &= ",J304006 =  ''"
                    updsql &= ",J304007 =  ''"
                    ' Appending the integer 0 adds the text "0", so the J3041 group is set to
                    ' zero. The J3044, J3045, J4041, J4044 and J4045 groups below are zeroed the
                    ' same way.
                    updsql &= ",J304101 =  " & 0
                    updsql &= ",J304102 =  " & 0
                    updsql &= ",J304103 =  " & 0
                    updsql &= ",J304104 =  " & 0
                    updsql &= ",J304105 =  " & 0
                    updsql &= ",J304106 =  " & 0
                    updsql &= ",J304107 =  " & 0
                    ' The J3042 group is assigned the value it already held in the row that was
                    ' read. The J3047, J3048, J4042, J4047 and J4048 groups are handled the same
                    ' way. These are the groups whose contents survive the update.
                    updsql &= ",J304201 =  " & R_Reader("tb1_J304201")
                    updsql &= ",J304202 =  " & R_Reader("tb1_J304202")
                    updsql &= ",J304203 =  " & R_Reader("tb1_J304203")
                    updsql &= ",J304204 =  " & R_Reader("tb1_J304204")
                    updsql &= ",J304205 =  " & R_Reader("tb1_J304205")
                    updsql &= ",J304206 =  " & R_Reader("tb1_J304206")
                    updsql &= ",J304207 =  " & R_Reader("tb1_J304207")
                    ' The J3047 group is copied back from the reader in the same way, so its
                    ' contents are kept.
                    updsql &= ",J304701 =  " & R_Reader("tb1_J304701")
                    updsql &= ",J304702 =  " & R_Reader("tb1_J304702")
                    updsql &= ",J304703 =  " & R_Reader("tb1_J304703")
                    updsql &= ",J304704 =  " & R_Reader("tb1_J304704")
                    updsql &= ",J304705 =  " & R_Reader("tb1_J304705")
                    updsql &= ",J304706 =  " & R_Reader("tb1_J304706")
                    updsql &= ",J304707 =  " & R_Reader("tb1_J304707")
                    ' The J3048 group is also copied back from the reader, so its values stay as
                    ' read.
                    updsql &= ",J304801 =  " & R_Reader("tb1_J304801")
                    updsql &= ",J304802 =  " & R_Reader("tb1_J304802")
                    updsql &= ",J304803 =  " & R_Reader("tb1_J304803")
                    updsql &= ",J304804 =  " & R_Reader("tb1_J304804")
                    updsql &= ",J304805 =  " & R_Reader("tb1_J304805")
                    updsql &= ",J304806 =  " & R_Reader("tb1_J304806")
                    updsql &= ",J304807 =  " & R_Reader("tb1_J304807")
                    ' From here the J3044 and J3045 groups are zeroed, matching the J3041 group
                    ' above.
                    updsql &= ",J304401 =  " & 0
                    updsql &= ",J304402 =  " & 0
                    updsql &= ",J304403 =  " & 0
                    updsql &= ",J304404 =  " & 0
                    updsql &= ",J304405 =  " & 0
                    updsql &= ",J304406 =  " & 0
                    updsql &= ",J304407 =  " & 0
                    updsql &= ",J304501 =  " & 0
                    updsql &= ",J304502 =  " & 0
                    updsql &= ",J304503 =  " & 0
                    updsql &= ",J304504 =  " & 0
                    updsql &= ",J304505 =  " & 0
                    updsql &= ",J304506 =  " & 0
                    updsql &= ",J304507 =  " & 0
                    ' The J4 half repeats the J3 pattern group for group. It blanks the text
                    ' groups, zeroes the J4041, J4044 and J4045 groups, and copies back J4042,
                    ' J4047 and J4048.
                    updsql &= ",J400101 =  ''"
                    updsql &= ",J400102 =  ''"
                    updsql &= ",J400103 =  ''"
                    updsql &= ",J400104 =  ''"
                    updsql &= ",J400105 =  ''"
                    updsql &= ",J400106 =  ''"
                    updsql &= ",J400107 =  ''"
                    updsql &= ",J400201 =  ''"
                    updsql &= ",J400202 =  ''"
                    updsql &= ",J400203 =  ''"
                    updsql &= ",J400204 =  ''"
                    updsql &= ",J400205 =  ''"
                    updsql &= ",J400206 =  ''"
                    updsql &= ",J400207 =  ''"
                    updsql &= ",J400301 =  ''"
                    updsql &= ",J400302 =  ''"
                    updsql &= ",J400303 =  ''"
                    updsql &= ",J400304 =  ''"
                    updsql &= ",J400305 =  ''"
                    updsql &= ",J400306 =  ''"
                    updsql &= ",J400307 =  ''"
                    updsql &= ",J400401 =  ''"
                    updsql &= ",J400402 =  ''"
                    updsql &= ",J400403 =  ''"
                    updsql &= ",J400404 =  ''"
                    updsql &= ",J400405 =  ''"
                    updsql &= ",J400406 =  ''"
                    updsql &= ",J400407 =  ''"
                    updsql &= ",J404001 =  ''"
                    updsql &= ",J404002 =  ''"
                    updsql &= ",J404003 =  ''"
                    updsql &= ",J404004 =  ''"
                    updsql &= ",J404005 =  ''"
                    updsql &= ",J404006 =  ''"
                    updsql &= ",J404007 =  ''"
                    updsql &= ",J404101 =  " & 0
                    updsql &= ",J404102 =  " & 0
                    updsql &= ",J404103 =  " & 0
                    updsql &= ",J404104 =  " & 0
                    updsql &= ",J404105 =  " & 0
                    updsql &= ",J404106 =  " & 0
                    updsql &= ",J404107 =  " & 0
                    ' These reader values come from the same row as the J3 copies, so both halves
                    ' of the row keep their 42, 47 and 48 groups.
                    updsql &= ",J404201 =  " & R_Reader("tb1_J404201")
                    updsql &= ",J404202 =  " & R_Reader("tb1_J404202")
                    updsql &= ",J404203 =  " & R_Reader("tb1_J404203")
                    updsql &= ",J404204 =  " & R_Reader("tb1_J404204")
                    updsql &= ",J404205 =  " & R_Reader("tb1_J404205")
                    updsql &= ",J404206 =  " & R_Reader("tb1_J404206")
                    updsql &= ",J404207 =  " & R_Reader("tb1_J404207")
                    updsql &= ",J404701 =  " & R_Reader("tb1_J404701")
                    updsql &= ",J404702 =  " & R_Reader("tb1_J404702")
                    updsql &= ",J404703 =  " & R_Reader("tb1_J404703")
                    updsql &= ",J404704 =  " & R_Reader("tb1_J404704")
                    updsql &= ",J404705 =  " & R_Reader("tb1_J404705")
                    updsql &= ",J404706 =  " & R_Reader("tb1_J404706")
                    updsql &= ",J404707 =  " & R_Reader("tb1_J404707")
                    updsql &= ",J404801 =  " & R_Reader("tb1_J404801")
                    updsql &= ",J404802 =  " & R_Reader("tb1_J404802")
                    updsql &= ",J404803 =  " & R_Reader("tb1_J404803")
                    updsql &= ",J404804 =  " & R_Reader("tb1_J404804")
                    updsql &= ",J404805 =  " & R_Reader("tb1_J404805")
                    updsql &= ",J404806 =  " & R_Reader("tb1_J404806")
                    updsql &= ",J404807 =  " & R_Reader("tb1_J404807")
                    updsql &= ",J404401 =  " & 0
                    updsql &= ",J404402 =  " & 0
                    updsql &= ",J404403 =  " & 0
                    updsql &= ",J404404 =  " & 0
                    updsql &= ",J404405 =  " & 0
                    updsql &= ",J404406 =  " & 0
                    updsql &= ",J404407 =  " & 0
                    updsql &= ",J404501 =  " & 0
                    updsql &= ",J404502 =  " & 0
                    updsql &= ",J404503 =  " & 0
                    updsql &= ",J404504 =  " & 0
                    updsql &= ",J404505 =  " & 0
                    updsql &= ",J404506 =  " & 0
                    updsql &= ",J404507 =  " & 0
                    ' PKSEQ comes from the current reader row, so each statement updates exactly
                    ' the row it was built from. The statement ends with a semicolon.
                    updsql &= " where PKSEQ = " & R_Reader("tb1_PKSEQ") & ";"
                    ' Updates run one at a time, in the order the reader returns rows. An
                    ' exception from any update leaves the loop at once and goes to the Catch
                    ' block.
                    _database.ExecuteSql(updsql)

                Loop
            End If

            ' Reached only after the SELECT and all updates have finished without throwing.
            WW_ErrSW = True

        Catch ex As Exception
            ' The new message starts with the method name. The original exception is kept as
            ' InnerException, so its details and stack trace are still available to the caller.
            Throw New Exception("J06031更CL2 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure. The Nothing check covers the case where
            ' ExecuteSql2 threw before a reader was assigned.
            If R_Reader IsNot Nothing Then
                R_Reader.Dispose()
            End If
        End Try
        ' Because the Catch block always throws again, this line is reached only on normal
        ' completion, so the function only returns True.
        Return WW_ErrSW
    End Function

End Class

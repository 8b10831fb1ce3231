' Clears a fixed set of data columns in HENY08022 for one fiscal year and prefecture, either for
' one insurer or for every insurer flagged in 保険者マスタ. The function builds a select from the class
' members FiscalYear, PrefectureNumber and InsurerNumber plus its gikbn1 argument, and reads the
' matching rows through _database.ExecuteSql2. For each row it sends a separate UPDATE through
' _database.ExecuteSql, keyed on PKSEQ. Text columns in the H3001–H3004, H3040, H4001–H4004 and
' H4040 groups get an empty quoted literal, and the H3041, H3042, H3043, H3046, H3047 groups and
' their H4 counterparts get 0. NENDO, TCD, HCD and DIV are written back with the values just read,
' and the call either returns True or throws.
Imports System.Data.Odbc

Partial Public Class ClsKousinH

    ''' <summary>
    ''' gikbn1 chooses the row set: 0 limits the work to InsurerNumber, and 1 covers every insurer
    ''' whose 保険者マスタ SEL is 1. Any other value matches no rows, so nothing is updated and the
    ''' function still returns True.
    ''' </summary>
    Public Function H0702更CL2(gikbn1 As Integer) As Boolean
        ' Declared outside the Try so that the Finally block can reach it; it stays Nothing if
        ' ExecuteSql2 throws before assigning it.
        Dim DR As OdbcDataReader = Nothing
        Dim Sql As String
        Dim uSql As String
        ' Set to True only after the loop completes. Every failure leaves through the Throw in the
        ' Catch, so the function returns True or throws.
        Dim Rtn As Boolean = False
        'SQL文の設定
        Sql = "select "
        ' Every column is exposed under a tb1_ alias, and the update loop reads values back by
        ' these aliases. Renaming an alias here means changing the matching DR(...) lookup below.
        Sql = Sql & " tb1.PKSEQ as tb1_PKSEQ"

        ' NENDO, TCD, HCD and DIV are read so that the update can write them back with the same
        ' values.
        Sql = Sql & ",tb1.NENDO as tb1_NENDO"
        Sql = Sql & ",tb1.TUKI as tb1_TUKI"
        Sql = Sql & ",tb1.TCD as tb1_TCD"
        Sql = Sql & ",tb1.HCD as tb1_HCD"
        Sql = Sql & ",tb1.DIV as tb1_DIV"
        ' The H columns come in groups of seven with suffixes 01 to 07, one group per code such as
        ' H3001. The update below visits the same groups in the same order.
        Sql = Sql & ",tb1.H300101 as tb1_H300101"
        Sql = Sql & ",tb1.H300102 as tb1_H300102"
        Sql = Sql & ",tb1.H300103 as tb1_H300103"
        Sql = Sql & ",tb1.H300104 as tb1_H300104"
        Sql = Sql & ",tb1.H300105 as tb1_H300105"
        Sql = Sql & ",tb1.H300106 as tb1_H300106"
        Sql = Sql & ",tb1.H300107 as tb1_H300107"
        Sql = Sql & ",tb1.H300201 as tb1_H300201"
        Sql = Sql & ",tb1.H300202 as tb1_H300202"
        Sql = Sql & ",tb1.H300203 as tb1_H300203"
        Sql = Sql & ",tb1.H300204 as tb1_H300204"
        Sql = Sql & ",tb1.H300205 as tb1_H300205"
        Sql = Sql & ",tb1.H300206 as tb1_H300206"
        Sql = Sql & ",tb1.H300207 as tb1_H300207"
        Sql = Sql & ",tb1.H300301 as tb1_H300301"
        Sql = Sql & ",tb1.H300302 as tb1_H300302"
        Sql = Sql & ",tb1.H300303 as tb1_H300303"
        Sql = Sql & ",tb1.H300304 as tb1_H300304"
        Sql = Sql & ",tb1.H300305 as tb1_H300305"
        Sql = Sql & ",tb1.H300306 as tb1_H300306"
        Sql = Sql & ",tb1.H300307 as tb1_H300307"
        Sql = Sql & ",tb1.H300401 as tb1_H300401"
        Sql = Sql & ",tb1.H300402 as tb1_H300402"
        Sql = Sql & ",tb1.H300403 as tb1_H300403"
        Sql = Sql & ",tb1.H300404 as tb1_H300404"
        Sql = Sql & ",tb1.H300405 as tb1_H300405"
        Sql = Sql & ",tb1.H300406 as tb1_H300406"
        Sql = Sql & ",tb1.H300407 as tb1_H300407"
        ' From the H3040 group onward come the H304 groups. In the update, H3040 is still cleared
        ' as text, while H3041, H3042, H3043, H3046 and H3047 are set to 0.
        Sql = Sql & ",tb1.H304001 as tb1_H304001"
        Sql = Sql & ",tb1.H304002 as tb1_H304002"
        Sql = Sql & ",tb1.H304003 as tb1_H304003"
        Sql = Sql & ",tb1.H304004 as tb1_H304004"
        Sql = Sql & ",tb1.H304005 as tb1_H304005"
        Sql = Sql & ",tb1.H304006 as tb1_H304006"
        Sql = Sql & ",tb1.H304007 as tb1_H304007"
        Sql = Sql & ",tb1.H304101 as tb1_H304101"
        Sql = Sql & ",tb1.H304102 as tb1_H304102"
        Sql = Sql & ",tb1.H304103 as tb1_H304103"
        Sql = Sql & ",tb1.H304104 as tb1_H304104"
        Sql = Sql & ",tb1.H304105 as tb1_H304105"
        Sql = Sql & ",tb1.H304106 as tb1_H304106"
        Sql = Sql & ",tb1.H304107 as tb1_H304107"
        Sql = Sql & ",tb1.H304201 as tb1_H304201"
        Sql = Sql & ",tb1.H304202 as tb1_H304202"
        Sql = Sql & ",tb1.H304203 as tb1_H304203"
        Sql = Sql & ",tb1.H304204 as tb1_H304204"
        Sql = Sql & ",tb1.H304205 as tb1_H304205"
        Sql = Sql & ",tb1.H304206 as tb1_H304206"
        Sql = Sql & ",tb1.H304207 as tb1_H304207"
        Sql = Sql & ",tb1.H304301 as tb1_H304301"
        Sql = Sql & ",tb1.H304302 as tb1_H304302"
        Sql = Sql & ",tb1.H304303 as tb1_H304303"
        Sql = Sql & ",tb1.H304304 as tb1_H304304"
        Sql = Sql & ",tb1.H304305 as tb1_H304305"
        Sql = Sql & ",tb1.H304306 as tb1_H304306"
        Sql = Sql & ",tb1.H304307 as tb1_H304307"
        Sql = Sql & ",tb1.H304601 as tb1_H304601"
        Sql = Sql & ",tb1.H304602 as tb1_H304602"
        Sql = Sql & ",tb1.H304603 as tb1_H304603"
        Sql = Sql & ",tb1.H304604 as tb1_H304604"
        Sql = Sql & ",tb1.H304605 as tb1_H304605"
        Sql = Sql & ",tb1.H304606 as tb1_H304606"
        Sql = Sql & ",tb1.H304607 as tb1_H304607"
        Sql = Sql & ",tb1.H304701 as tb1_H304701"
        Sql = Sql & ",tb1.H304702 as tb1_H304702"
        Sql = Sql & ",tb1.H304703 as tb1_H304703"
        Sql = Sql & ",tb1.H304704 as tb1_H304704"
        Sql = Sql & ",tb1.H304705 as tb1_H304705"
        Sql = Sql & ",tb1.H304706 as tb1_H304706"
        Sql = Sql & ",tb1.H304707 as tb1_H304707"
        ' The H4 groups mirror the H3 groups code for code, and the update treats each one the
        ' same way as its H3 counterpart.
        Sql = Sql & ",tb1.H400101 as tb1_H400101"
        Sql = Sql & ",tb1.H400102 as tb1_H400102"
        Sql = Sql & ",tb1.H400103 as tb1_H400103"
        Sql = Sql & ",tb1.H400104 as tb1_H400104"
        Sql = Sql & ",tb1.H400105 as tb1_H400105"
        Sql = Sql & ",tb1.H400106 as tb1_H400106"
        Sql = Sql & ",tb1.H400107 as tb1_H400107"
        Sql = Sql & ",tb1.H400201 as tb1_H400201"
        Sql = Sql & ",tb1.H400202 as tb1_H400202"
        Sql = Sql & ",tb1.H400203 as tb1_H400203"
        Sql = Sql & ",tb1.H400204 as tb1_H400204"
        Sql = Sql & ",tb1.H400205 as tb1_H400205"
        Sql = Sql & ",tb1.H400206 as tb1_H400206"
        Sql = Sql & ",tb1.H400207 as tb1_H400207"
        Sql = Sql & ",tb1.H400301 as tb1_H400301"
        Sql = Sql & ",tb1.H400302 as tb1_H400302"
        Sql = Sql & ",tb1.H400303 as tb1_H400303"
        Sql = Sql & ",tb1.H400304 as tb1_H400304"
        Sql = Sql & ",tb1.H400305 as tb1_H400305"
        Sql = Sql & ",tb1.H400306 as tb1_H400306"
        Sql = Sql & ",tb1.H400307 as tb1_H400307"
        Sql = Sql & ",tb1.H400401 as tb1_H400401"
        Sql = Sql & ",tb1.H400402 as tb1_H400402"
        Sql = Sql & ",tb1.H400403 as tb1_H400403"
        Sql = Sql & ",tb1.H400404 as tb1_H400404"
        Sql = Sql & ",tb1.H400405 as tb1_H400405"
        Sql = Sql & ",tb1.H400406 as tb1_H400406"
        Sql = Sql & ",tb1.H400407 as tb1_H400407"
        Sql = Sql & ",tb1.H404001 as tb1_H404001"
        Sql = Sql & ",tb1.H404002 as tb1_H404002"
        Sql = Sql & ",tb1.H404003 as tb1_H404003"
        Sql = Sql & ",tb1.H404004 as tb1_H404004"
        Sql = Sql & ",tb1.H404005 as tb1_H404005"
        Sql = Sql & ",tb1.H404006 as tb1_H404006"
        Sql = Sql & ",tb1.H404007 as tb1_H404007"
        Sql = Sql & ",tb1.H404101 as tb1_H404101"
        Sql = Sql & ",tb1.H404102 as tb1_H404102"
        Sql = Sql & ",tb1.H404103 as tb1_H404103"
        Sql = Sql & ",tb1.H404104 as tb1_H404104"
        Sql = Sql & ",tb1.H404105 as tb1_H404105"
        Sql = Sql & ",tb1.H404106 as tb1_H404106"
        Sql = Sql & ",tb1.H404107 as tb1_H404107"
        Sql = Sql & ",tb1.H404201 as tb1_H404201"
        Sql = Sql & ",tb1.H404202 as tb1_H404202"
        Sql = Sql & ",tb1.H404203 as tb1_H404203"
        Sql = Sql & ",tb1.H404204 as tb1_H404204"
        Sql = Sql & ",tb1.H404205 as tb1_H404205"
        Sql = Sql & ",tb1.H404206 as tb1_H404206"
        Sql = Sql & ",tb1.H404207 as tb1_H404207"
        Sql = Sql & ",tb1.H404301 as tb1_H404301"
        Sql = Sql & ",tb1.H404302 as tb1_H404302"
        Sql = Sql & ",tb1.H404303 as tb1_H404303"
        Sql = Sql & ",tb1.H404304 as tb1_H404304"
        Sql = Sql & ",tb1.H404305 as tb1_H404305"
        Sql = Sql & ",tb1.H404306 as tb1_H404306"
        Sql = Sql & ",tb1.H404307 as tb1_H404307"
        Sql = Sql & ",tb1.H404601 as tb1_H404601"
        Sql = Sql & ",tb1.H404602 as tb1_H404602"
        Sql = Sql & ",tb1.H404603 as tb1_H404603"
        Sql = Sql & ",tb1.H404604 as tb1_H404604"
        Sql = Sql & ",tb1.H404605 as tb1_H404605"
        Sql = Sql & ",tb1.H404606 as tb1_H404606"
        Sql = Sql & ",tb1.H404607 as tb1_H404607"
        Sql = Sql & ",tb1.H404701 as tb1_H404701"
        Sql = Sql & ",tb1.H404702 as tb1_H404702"
        Sql = Sql & ",tb1.H404703 as tb1_H404703"
        Sql = Sql & ",tb1.H404704 as tb1_H404704"
        Sql = Sql & ",tb1.H404705 as tb1_H404705"
        Sql = Sql & ",tb1.H404706 as tb1_H404706"
        Sql = Sql & ",tb1.H404707 as tb1_H404707"

        ' The filters are concatenated into the statement as literals, not passed as parameters.
        ' FiscalYear therefore has to fit inside single quotes, and PrefectureNumber and
        ' InsurerNumber have to render as plain numbers through ToString.
        Sql = Sql & " from HENY08022 as tb1"
        ' NENDO is compared as a quoted string, while TCD and HCD below are compared unquoted.
        Sql = Sql & "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        Sql = Sql & " and  tb1.TCD =  " & PrefectureNumber.ToString
        ' With gikbn1 = 0 and InsurerNumber = 5, the text reads (tb1.HCD = 5 and 0 = 0) or
        ' (subquery = 1 and 0= 1), so only rows for insurer 5 survive. With gikbn1 = 1 the first
        ' term fails on 1 = 0, and rows survive when 保険者マスタ has SEL = 1 for the same TCD and HCD.
        ' A row with no master entry yields a NULL subquery result and is left out.
        Sql = Sql & "  and  (" & "(tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" & " or " & "( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)" & ") "

        ' The select and all updates share one Try, so an error on any row stops the loop. This
        ' method issues no rollback for updates already sent for earlier rows.
        Try
            ' ExecuteSql2 hands back an OdbcDataReader over the selected rows, which is read
            ' forward once.
            DR = _database.ExecuteSql2(Sql)
            ' With no matching rows the loop is skipped and the method still reports success.
            If DR.HasRows Then
                ' Each Read advances to the next selected row, and the DR(...) lookups below refer
                ' to that current row.
                While DR.Read

                    ' A fresh UPDATE string is built for every row and sent on its own, giving one
                    ' statement per PKSEQ.
                    uSql = "UPDATE HENY08022 SET "

                    ' NENDO is re-quoted from the reader, while TCD, HCD and DIV are written
                    ' unquoted. These four columns end up holding the values that were just read.
                    uSql += " NENDO = " & " '" & DR("tb1_NENDO") & "'"
                    uSql += ",TCD =  " & DR("tb1_TCD")
                    uSql += ",HCD =  " & DR("tb1_HCD")
                    uSql += ",DIV =  " & DR("tb1_DIV")
                    ' Each text column in this block is assigned a pair of quotes built around an
                    ' empty string.
                    uSql = uSql + ",H300101 = " + " '" & "" & "'"

                    uSql = uSql + ",H300102 = " + " '" & "" & "'"

                    uSql = uSql + ",H300103 = " + " '" & "" & "'"

                    uSql = uSql + ",H300104 = " + " '" & "" & "'"

                    uSql = uSql + ",H300105 = " + " '" & "" & "'"

                    uSql = uSql + ",H300106 = " + " '" & "" & "'"

                    uSql = uSql + ",H300107 = " + " '" & "" & "'"

                    uSql = uSql + ",H300201 = " + " '" & "" & "'"

                    uSql = uSql + ",H300202 = " + " '" & "" & "'"

                    uSql = uSql + ",H300203 = " + " '" & "" & "'"

                    uSql = uSql + ",H300204 = " + " '" & "" & "'"

                    uSql = uSql + ",H300205 = " + " '" & "" & "'"

                    uSql = uSql + ",H300206 = " + " '" & "" & "'"

                    uSql = uSql + ",H300207 = " + " '" & "" & "'"

                    uSql = uSql + ",H300301 = " + " '" & "" & "'"

                    uSql = uSql + ",H300302 = " + " '" & "" & "'"

                    uSql = uSql + ",H300303 = " + " '" & "" & "'"

                    uSql = uSql + ",H300304 = " + " '" & "" & "'"

                    uSql = uSql + ",H300305 = " + " '" & "" & "'"

                    uSql = uSql + ",H300306 = " + " '" & "" & "'"

                    uSql = uSql + ",H300307 = " + " '" & "" & "'"

                    uSql = uSql + ",H300401 = " + " '" & "" & "'"

                    uSql = uSql + ",H300402 = " + " '" & "" & "'"

                    uSql = uSql + ",H300403 = " + " '" & "" & "'"

                    uSql = uSql + ",H300404 = " + " '" & "" & "'"

                    uSql = uSql + ",H300405 = " + " '" & "" & "'"

                    uSql = uSql + ",H300406 = " + " '" & "" & "'"

                    uSql = uSql + ",H300407 = " + " '" & "" & "'"

                    uSql = uSql + ",H304001 = " + " '" & "" & "'"

                    uSql = uSql + ",H304002 = " + " '" & "" & "'"

                    uSql = uSql + ",H304003 = " + " '" & "" & "'"

                    uSql = uSql + ",H304004 = " + " '" & "" & "'"

                    uSql = uSql + ",H304005 = " + " '" & "" & "'"

                    uSql = uSql + ",H304006 = " + " '" & "" & "'"

                    uSql = uSql + ",H304007 = " + " '" & "" & "'"

                    ' From H304101 the assigned value switches to an unquoted 0 for the H3041,
                    ' H3042, H3043, H3046 and H3047 groups. The quoted block and the numeric block
                    ' differ only in quoting, so an added column must go into the block matching
                    ' how it is set.
                    uSql = uSql + ",H304101 =  " & 0
                    uSql = uSql + ",H304102 =  " & 0
                    uSql = uSql + ",H304103 =  " & 0
                    uSql = uSql + ",H304104 =  " & 0
                    uSql = uSql + ",H304105 =  " & 0
                    uSql = uSql + ",H304106 =  " & 0
                    uSql = uSql + ",H304107 =  " & 0
                    uSql = uSql + ",H304201 =  " & 0
                    uSql = uSql + ",H304202 =  " & 0
                    uSql = uSql + ",H304203 =  " & 0
                    uSql = uSql + ",H304204 =  " & 0
                    uSql = uSql + ",H304205 =  " & 0
                    uSql = uSql + ",H304206 =  " & 0
                    uSql = uSql + ",H304207 =  " & 0
                    uSql = uSql + ",H304301 =  " & 0
                    uSql = uSql + ",H304302 =  " & 0
                    uSql = uSql + ",H304303 =  " & 0
                    uSql = uSql + ",H304304 =  " & 0
                    uSql = uSql + ",H304305 =  " & 0
                    uSql = uSql + ",H304306 =  " & 0
                    uSql = uSql + ",H304307 =  " & 0
                    uSql = uSql + ",H304601 =  " & 0
                    uSql = uSql + ",H304602 =  " & 0
                    uSql = uSql + ",H304603 =  " & 0
                    uSql = uSql + ",H304604 =  " & 0
                    uSql = uSql + ",H304605 =  " & 0
                    uSql = uSql + ",H304606 =  " & 0
                    uSql = uSql + ",H304607 =  " & 0
                    uSql = uSql + ",H304701 =  " & 0
                    uSql = uSql + ",H304702 =  " & 0
                    uSql = uSql + ",H304703 =  " & 0
                    uSql = uSql + ",H304704 =  " & 0
                    uSql = uSql + ",H304705 =  " & 0
                    uSql = uSql + ",H304706 =  " & 0
                    uSql = uSql + ",H304707 =  " & 0
                    ' The H4 text groups are reset exactly as their H3 counterparts above, in the
                    ' same suffix order.
                    uSql = uSql + ",H400101 = " + " '" & "" & "'"

                    uSql = uSql + ",H400102 = " + " '" & "" & "'"

                    uSql = uSql + ",H400103 = " + " '" & "" & "'"

                    uSql = uSql + ",H400104 = " + " '" & "" & "'"

                    uSql = uSql + ",H400105 = " + " '" & "" & "'"

                    uSql = uSql + ",H400106 = " + " '" & "" & "'"

                    uSql = uSql + ",H400107 = " + " '" & "" & "'"

                    uSql = uSql + ",H400201 = " + " '" & "" & "'"

                    uSql = uSql + ",H400202 = " + " '" & "" & "'"

                    uSql = uSql + ",H400203 = " + " '" & "" & "'"

                    uSql = uSql + ",H400204 = " + " '" & "" & "'"

                    uSql = uSql + ",H400205 = " + " '" & "" & "'"

                    uSql = uSql + ",H400206 = " + " '" & "" & "'"

                    uSql = uSql + ",H400207 = " + " '" & "" & "'"

                    uSql = uSql + ",H400301 = " + " '" & "" & "'"

                    uSql = uSql + ",H400302 = " + " '" & "" & "'"

                    uSql = uSql + ",H400303 = " + " '" & "" & "'"

                    uSql = uSql + ",H400304 = " + " '" & "" & "'"

                    uSql = uSql + ",H400305 = " + " '" & "" & "'"

                    uSql = uSql + ",H400306 = " + " '" & "" & "'"

                    uSql = uSql + ",H400307 = " + " '" & "" & "'"

                    uSql = uSql + ",H400401 = " + " '" & "" & "'"

                    uSql = uSql + ",H400402 = " + " '" & "" & "'"

                    uSql = uSql + ",H400403 = " + " '" & "" & "'"

                    uSql = uSql + ",H400404 = " + " '" & "" & "'"

                    uSql = uSql + ",H400405 = " + " '" & "" & "'"

                    uSql = uSql + ",H400406 = " + " '" & "" & "'"

                    uSql = uSql + ",H400407 = " + " '" & "" & "'"

                    ' H4040 is the last quoted group before the numeric H4 groups begin.
                    uSql = uSql + ",H404001 = " + " '" & "" & "'"

                    uSql = uSql + ",H404002 = " + " '" & "" & "'"

                    uSql = uSql + ",H404003 = " + " '" & "" & "'"

                    uSql = uSql + ",H404004 = " + " '" & "" & "'"

                    uSql = uSql + ",H404005 = " + " '" & "" & "'"

                    uSql = uSql + ",H404006 = " + " '" & "" & "'"

                    uSql = uSql + ",H404007 = " + " '" & "" & "'"

                    ' The numeric H4 groups are zeroed in the same way as the numeric H3 groups.
                    uSql = uSql + ",H404101 =  " & 0
                    uSql = uSql + ",H404102 =  " & 0
                    uSql = uSql + ",H404103 =  " & 0
                    uSql = uSql + ",H404104 =  " & 0
                    uSql = uSql + ",H404105 =  " & 0
                    uSql = uSql + ",H404106 =  " & 0
                    uSql = uSql + ",H404107 =  " & 0
                    uSql = uSql + ",H404201 =  " & 0
                    uSql = uSql + ",H404202 =  " & 0
                    uSql = uSql + ",H404203 =  " & 0
                    uSql = uSql + ",H404204 =  " & 0
                    uSql = uSql + ",H404205 =  " & 0
                    uSql = uSql + ",H404206 =  " & 0
                    uSql = uSql + ",H404207 =  " & 0
                    uSql = uSql + ",H404301 =  " & 0
                    uSql = uSql + ",H404302 =  " & 0
                    uSql = uSql + ",H404303 =  " & 0
                    uSql = uSql + ",H404304 =  " & 0
                    uSql = uSql + ",H404305 =  " & 0
                    uSql = uSql + ",H404306 =  " & 0
                    uSql = uSql + ",H404307 =  " & 0
                    uSql = uSql + ",H404601 =  " & 0
                    uSql = uSql + ",H404602 =  " & 0
                    uSql = uSql + ",H404603 =  " & 0
                    uSql = uSql + ",H404604 =  " & 0
                    uSql = uSql + ",H404605 =  " & 0
                    uSql = uSql + ",H404606 =  " & 0
                    uSql = uSql + ",H404607 =  " & 0
                    uSql = uSql + ",H404701 =  " & 0
                    uSql = uSql + ",H404702 =  " & 0
                    uSql = uSql + ",H404703 =  " & 0
                    uSql = uSql + ",H404704 =  " & 0
                    uSql = uSql + ",H404705 =  " & 0
                    uSql = uSql + ",H404706 =  " & 0
                    uSql = uSql + ",H404707 =  " & 0

                    ' Every SET entry after NENDO carries its own leading comma, so the WHERE
                    ' clause can follow the last entry directly. Adding or removing a column
                    ' therefore needs no trailing-comma handling. PKSEQ comes unquoted from the
                    ' current row, so each statement targets only the row just read.
                    uSql += " where PKSEQ = " & DR("tb1_PKSEQ") & ";"


                    ' The update runs while the reader is still positioned on the same row of
                    ' HENY08022. The loop then moves on to the next PKSEQ.
                    _database.ExecuteSql(uSql)
                End While
            End If

            ' Reached only when every update succeeded or there was nothing to update.
            Rtn = True

        Catch ex As Exception
            ' The caught exception is kept as InnerException and its message is prefixed with the
            ' method name, so the caller can tell which routine failed and still see the cause.
            Throw New Exception("H0702更CL2 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure; the Nothing check covers a select that threw
            ' before DR was assigned.
            If DR IsNot Nothing Then
                DR.Dispose()
            End If
        End Try

        ' Rtn is True here, because the only other way out of the Try is the Throw in the Catch.
        Return Rtn

    End Function


End Class

Option Strict Off
Option Explicit On
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Math

Partial Public Class ClsKousinJ

    ''' <summary>
    ''' Recalculates the derived columns of the JISY05 rows selected for FiscalYear and
    ''' PrefectureNumber, and writes each row back. Any gikbn1 other than 0 or 1 matches no rows, so
    ''' nothing is written and True is still returned. The function either returns True or throws;
    ''' there is no path that returns False.
    ''' </summary>
    Function J04更(gikbn1 As Integer) As Boolean
        ' The reader is declared before the Try rather than inside it because a variable declared
        ' within a Try block is out of scope in its Finally block, and the Finally block below
        ' needs this variable to dispose the reader once the loop has finished or failed.
        Dim odrTEMP As System.Data.Odbc.OdbcDataReader = Nothing

        ' Assigning to the function's own name sets its return value without leaving the function.
        ' The value stays False until the single assignment of True after the loop. Every earlier
        ' exit goes through the Catch, which throws instead of returning.
        J04更 = False

        '2018/10
        Dim SQL As String

        ' Every column is aliased with a tb1_ prefix, and the reads below look columns up by these
        ' aliases. A column dropped here, or renamed without its alias, makes the lookup by name
        ' throw and aborts the run. The UPDATE rewrites every carried-through column from this
        ' row, so all of them must be selected.
        SQL = "select "
        ' PKSEQ is the only selected column that the UPDATE does not set. It is used only in that
        ' statement's WHERE clause to address the row just read, so the key itself is never
        ' rewritten by this function and each UPDATE targets the row it was built from.
        SQL += " tb1.PKSEQ as tb1_PKSEQ"

        ' These five columns are read back only when the row's UPDATE text is built, and none of
        ' them enters a calculation. NENDO and CHKKEY go into quoted literals there, while TCD,
        ' HCD and DIV are joined without quotes, so the database takes those three as numeric
        ' literals.
        SQL += ",tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.CHKKEY as tb1_CHKKEY"
        ' J001001–J001020 form the first of four text groups, the others being J0012xx, J0013xx
        ' and J0015xx. Their contents are never inspected or changed here; they appear only as
        ' quoted string literals in the UPDATE, so they come out as they went in apart from the
        ' NULL handling.
        SQL += ",tb1.J001001 as tb1_J001001"
        SQL += ",tb1.J001002 as tb1_J001002"
        SQL += ",tb1.J001003 as tb1_J001003"
        SQL += ",tb1.J001004 as tb1_J001004"
        SQL += ",tb1.J001005 as tb1_J001005"
        SQL += ",tb1.J001006 as tb1_J001006"
        SQL += ",tb1.J001007 as tb1_J001007"
        SQL += ",tb1.J001008 as tb1_J001008"
        SQL += ",tb1.J001009 as tb1_J001009"
        SQL += ",tb1.J001010 as tb1_J001010"
        SQL += ",tb1.J001011 as tb1_J001011"
        SQL += ",tb1.J001012 as tb1_J001012"
        SQL += ",tb1.J001013 as tb1_J001013"
        SQL += ",tb1.J001014 as tb1_J001014"
        SQL += ",tb1.J001015 as tb1_J001015"
        SQL += ",tb1.J001016 as tb1_J001016"
        SQL += ",tb1.J001017 as tb1_J001017"
        SQL += ",tb1.J001018 as tb1_J001018"
        SQL += ",tb1.J001019 as tb1_J001019"
        SQL += ",tb1.J001020 as tb1_J001020"
        ' J001101–J001120 are the twenty numeric inputs summed into KIJsKs. Their own stored
        ' values are written back as read, so a run never changes them. Only J0211 and, through
        ' it, J0220 depend on them.
        SQL += ",tb1.J001101 as tb1_J001101"
        SQL += ",tb1.J001102 as tb1_J001102"
        SQL += ",tb1.J001103 as tb1_J001103"
        SQL += ",tb1.J001104 as tb1_J001104"
        SQL += ",tb1.J001105 as tb1_J001105"
        SQL += ",tb1.J001106 as tb1_J001106"
        SQL += ",tb1.J001107 as tb1_J001107"
        SQL += ",tb1.J001108 as tb1_J001108"
        SQL += ",tb1.J001109 as tb1_J001109"
        SQL += ",tb1.J001110 as tb1_J001110"
        SQL += ",tb1.J001111 as tb1_J001111"
        SQL += ",tb1.J001112 as tb1_J001112"
        SQL += ",tb1.J001113 as tb1_J001113"
        SQL += ",tb1.J001114 as tb1_J001114"
        SQL += ",tb1.J001115 as tb1_J001115"
        SQL += ",tb1.J001116 as tb1_J001116"
        SQL += ",tb1.J001117 as tb1_J001117"
        SQL += ",tb1.J001118 as tb1_J001118"
        SQL += ",tb1.J001119 as tb1_J001119"
        SQL += ",tb1.J001120 as tb1_J001120"
        SQL += ",tb1.J001201 as tb1_J001201"
        SQL += ",tb1.J001202 as tb1_J001202"
        SQL += ",tb1.J001203 as tb1_J001203"
        SQL += ",tb1.J001204 as tb1_J001204"
        SQL += ",tb1.J001205 as tb1_J001205"
        SQL += ",tb1.J001206 as tb1_J001206"
        SQL += ",tb1.J001207 as tb1_J001207"
        SQL += ",tb1.J001208 as tb1_J001208"
        SQL += ",tb1.J001209 as tb1_J001209"
        SQL += ",tb1.J001210 as tb1_J001210"
        SQL += ",tb1.J001211 as tb1_J001211"
        SQL += ",tb1.J001212 as tb1_J001212"
        SQL += ",tb1.J001213 as tb1_J001213"
        SQL += ",tb1.J001214 as tb1_J001214"
        SQL += ",tb1.J001215 as tb1_J001215"
        SQL += ",tb1.J001216 as tb1_J001216"
        SQL += ",tb1.J001217 as tb1_J001217"
        SQL += ",tb1.J001218 as tb1_J001218"
        SQL += ",tb1.J001219 as tb1_J001219"
        SQL += ",tb1.J001220 as tb1_J001220"
        SQL += ",tb1.J001301 as tb1_J001301"
        SQL += ",tb1.J001302 as tb1_J001302"
        SQL += ",tb1.J001303 as tb1_J001303"
        SQL += ",tb1.J001304 as tb1_J001304"
        SQL += ",tb1.J001305 as tb1_J001305"
        SQL += ",tb1.J001306 as tb1_J001306"
        SQL += ",tb1.J001307 as tb1_J001307"
        SQL += ",tb1.J001308 as tb1_J001308"
        SQL += ",tb1.J001309 as tb1_J001309"
        SQL += ",tb1.J001310 as tb1_J001310"
        SQL += ",tb1.J001311 as tb1_J001311"
        SQL += ",tb1.J001312 as tb1_J001312"
        SQL += ",tb1.J001313 as tb1_J001313"
        SQL += ",tb1.J001314 as tb1_J001314"
        SQL += ",tb1.J001315 as tb1_J001315"
        SQL += ",tb1.J001316 as tb1_J001316"
        SQL += ",tb1.J001317 as tb1_J001317"
        SQL += ",tb1.J001318 as tb1_J001318"
        SQL += ",tb1.J001319 as tb1_J001319"
        SQL += ",tb1.J001320 as tb1_J001320"
        ' J001401–J001420 supply one count per item. Each count is multiplied with the rounded
        ' unit amount from J001601–J001620 that carries the same suffix, and the result after
        ' division by 12 goes to J001701–J001720.
        SQL += ",tb1.J001401 as tb1_J001401"
        SQL += ",tb1.J001402 as tb1_J001402"
        SQL += ",tb1.J001403 as tb1_J001403"
        SQL += ",tb1.J001404 as tb1_J001404"
        SQL += ",tb1.J001405 as tb1_J001405"
        SQL += ",tb1.J001406 as tb1_J001406"
        SQL += ",tb1.J001407 as tb1_J001407"
        SQL += ",tb1.J001408 as tb1_J001408"
        SQL += ",tb1.J001409 as tb1_J001409"
        SQL += ",tb1.J001410 as tb1_J001410"
        SQL += ",tb1.J001411 as tb1_J001411"
        SQL += ",tb1.J001412 as tb1_J001412"
        SQL += ",tb1.J001413 as tb1_J001413"
        SQL += ",tb1.J001414 as tb1_J001414"
        SQL += ",tb1.J001415 as tb1_J001415"
        SQL += ",tb1.J001416 as tb1_J001416"
        SQL += ",tb1.J001417 as tb1_J001417"
        SQL += ",tb1.J001418 as tb1_J001418"
        SQL += ",tb1.J001419 as tb1_J001419"
        SQL += ",tb1.J001420 as tb1_J001420"
        SQL += ",tb1.J001501 as tb1_J001501"
        SQL += ",tb1.J001502 as tb1_J001502"
        SQL += ",tb1.J001503 as tb1_J001503"
        SQL += ",tb1.J001504 as tb1_J001504"
        SQL += ",tb1.J001505 as tb1_J001505"
        SQL += ",tb1.J001506 as tb1_J001506"
        SQL += ",tb1.J001507 as tb1_J001507"
        SQL += ",tb1.J001508 as tb1_J001508"
        SQL += ",tb1.J001509 as tb1_J001509"
        SQL += ",tb1.J001510 as tb1_J001510"
        SQL += ",tb1.J001511 as tb1_J001511"
        SQL += ",tb1.J001512 as tb1_J001512"
        SQL += ",tb1.J001513 as tb1_J001513"
        SQL += ",tb1.J001514 as tb1_J001514"
        SQL += ",tb1.J001515 as tb1_J001515"
        SQL += ",tb1.J001516 as tb1_J001516"
        SQL += ",tb1.J001517 as tb1_J001517"
        SQL += ",tb1.J001518 as tb1_J001518"
        SQL += ",tb1.J001519 as tb1_J001519"
        SQL += ",tb1.J001520 as tb1_J001520"
        ' J001601–J001620 are both input and output. Each value is passed through _common.Round
        ' when read, and that rounded value replaces the stored one. A later run on the same rows
        ' therefore starts from the figure this run wrote, not from the figure originally entered.
        SQL += ",tb1.J001601 as tb1_J001601"
        SQL += ",tb1.J001602 as tb1_J001602"
        SQL += ",tb1.J001603 as tb1_J001603"
        SQL += ",tb1.J001604 as tb1_J001604"
        SQL += ",tb1.J001605 as tb1_J001605"
        SQL += ",tb1.J001606 as tb1_J001606"
        SQL += ",tb1.J001607 as tb1_J001607"
        SQL += ",tb1.J001608 as tb1_J001608"
        SQL += ",tb1.J001609 as tb1_J001609"
        SQL += ",tb1.J001610 as tb1_J001610"
        SQL += ",tb1.J001611 as tb1_J001611"
        SQL += ",tb1.J001612 as tb1_J001612"
        SQL += ",tb1.J001613 as tb1_J001613"
        SQL += ",tb1.J001614 as tb1_J001614"
        SQL += ",tb1.J001615 as tb1_J001615"
        SQL += ",tb1.J001616 as tb1_J001616"
        SQL += ",tb1.J001617 as tb1_J001617"
        SQL += ",tb1.J001618 as tb1_J001618"
        SQL += ",tb1.J001619 as tb1_J001619"
        SQL += ",tb1.J001620 as tb1_J001620"
        ' The stored J001701–J001720 values take no part in any calculation below. Each row's
        ' UPDATE replaces them with figures recomputed from the counts and the rounded unit
        ' amounts, so whatever they held before a run has no influence on its result.
        SQL += ",tb1.J001701 as tb1_J001701"
        SQL += ",tb1.J001702 as tb1_J001702"
        SQL += ",tb1.J001703 as tb1_J001703"
        SQL += ",tb1.J001704 as tb1_J001704"
        SQL += ",tb1.J001705 as tb1_J001705"
        SQL += ",tb1.J001706 as tb1_J001706"
        SQL += ",tb1.J001707 as tb1_J001707"
        SQL += ",tb1.J001708 as tb1_J001708"
        SQL += ",tb1.J001709 as tb1_J001709"
        SQL += ",tb1.J001710 as tb1_J001710"
        SQL += ",tb1.J001711 as tb1_J001711"
        SQL += ",tb1.J001712 as tb1_J001712"
        SQL += ",tb1.J001713 as tb1_J001713"
        SQL += ",tb1.J001714 as tb1_J001714"
        SQL += ",tb1.J001715 as tb1_J001715"
        SQL += ",tb1.J001716 as tb1_J001716"
        SQL += ",tb1.J001717 as tb1_J001717"
        SQL += ",tb1.J001718 as tb1_J001718"
        SQL += ",tb1.J001719 as tb1_J001719"
        SQL += ",tb1.J001720 as tb1_J001720"
        ' J001801–J001820 are the second factors of the products stored in J001901–J001920,
        ' matched item by item on the same two-digit suffix, so J001803 pairs only with J001603.
        SQL += ",tb1.J001801 as tb1_J001801"
        SQL += ",tb1.J001802 as tb1_J001802"
        SQL += ",tb1.J001803 as tb1_J001803"
        SQL += ",tb1.J001804 as tb1_J001804"
        SQL += ",tb1.J001805 as tb1_J001805"
        SQL += ",tb1.J001806 as tb1_J001806"
        SQL += ",tb1.J001807 as tb1_J001807"
        SQL += ",tb1.J001808 as tb1_J001808"
        SQL += ",tb1.J001809 as tb1_J001809"
        SQL += ",tb1.J001810 as tb1_J001810"
        SQL += ",tb1.J001811 as tb1_J001811"
        SQL += ",tb1.J001812 as tb1_J001812"
        SQL += ",tb1.J001813 as tb1_J001813"
        SQL += ",tb1.J001814 as tb1_J001814"
        SQL += ",tb1.J001815 as tb1_J001815"
        SQL += ",tb1.J001816 as tb1_J001816"
        SQL += ",tb1.J001817 as tb1_J001817"
        SQL += ",tb1.J001818 as tb1_J001818"
        SQL += ",tb1.J001819 as tb1_J001819"
        SQL += ",tb1.J001820 as tb1_J001820"
        ' As with J0017xx, the stored J001901–J001920 values are not read by the loop. Each one is
        ' recomputed from the J0016 and J0018 columns with the same suffix and overwritten in the
        ' row's UPDATE.
        SQL += ",tb1.J001901 as tb1_J001901"
        SQL += ",tb1.J001902 as tb1_J001902"
        SQL += ",tb1.J001903 as tb1_J001903"
        SQL += ",tb1.J001904 as tb1_J001904"
        SQL += ",tb1.J001905 as tb1_J001905"
        SQL += ",tb1.J001906 as tb1_J001906"
        SQL += ",tb1.J001907 as tb1_J001907"
        SQL += ",tb1.J001908 as tb1_J001908"
        SQL += ",tb1.J001909 as tb1_J001909"
        SQL += ",tb1.J001910 as tb1_J001910"
        SQL += ",tb1.J001911 as tb1_J001911"
        SQL += ",tb1.J001912 as tb1_J001912"
        SQL += ",tb1.J001913 as tb1_J001913"
        SQL += ",tb1.J001914 as tb1_J001914"
        SQL += ",tb1.J001915 as tb1_J001915"
        SQL += ",tb1.J001916 as tb1_J001916"
        SQL += ",tb1.J001917 as tb1_J001917"
        SQL += ",tb1.J001918 as tb1_J001918"
        SQL += ",tb1.J001919 as tb1_J001919"
        SQL += ",tb1.J001920 as tb1_J001920"
        ' Of these five trailing columns only J0210 is an input, and it is written back unchanged.
        ' J0211, J0217, J0219 and J0220 are all recomputed for each row from the item groups and
        ' J0210, and replace the stored values.
        SQL += ",tb1.J0210 as tb1_J0210"
        SQL += ",tb1.J0211 as tb1_J0211"
        SQL += ",tb1.J0217 as tb1_J0217"
        SQL += ",tb1.J0219 as tb1_J0219"
        SQL += ",tb1.J0220 as tb1_J0220"

        ' The alias tb1 is also what the correlated subquery in the condition below refers to
        ' through tb1.TCD and tb1.HCD. Each candidate row therefore looks up the master row for
        ' its own TCD and HCD, not for fixed values.
        SQL += " from JISY05 as tb1"

        ' FiscalYear goes in as a quoted literal, while PrefectureNumber and InsurerNumber go in
        ' as bare numbers. NENDO is therefore compared with a string literal, and TCD and HCD with
        ' numeric ones.
        SQL += "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        ' FiscalYear, PrefectureNumber and InsurerNumber are not parameters of this function, so
        ' they must already hold the intended values when it is called. One call handles exactly
        ' one NENDO and one TCD. Rows for other years or other TCD values are never read or
        ' written, whichever gikbn1 is passed.
        SQL += " " & " and " & " tb1.TCD = " & " " & PrefectureNumber.ToString() & " "
        ' gikbn1 is compared inside the SQL itself, so only one branch of the OR can hold for a
        ' given call. With 0, only InsurerNumber is taken. With 1, every insurer whose 保険者マスタ row
        ' for the same TCD and HCD has SEL = 1 is taken. An insurer with no master row yields NULL
        ' from the subquery, which never equals 1, so it is skipped. The subquery must return at
        ' most one row per TCD and HCD.
        SQL += " " & " and " & " ((tb1.HCD = " & " " & InsurerNumber.ToString() & "  and  " & " " & gikbn1.ToString() & " = 0" & ") or ( " _
                                 & "(select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD)" & "  = 1 " _
                                 & " and  " & " " & gikbn1.ToString() & "= 1))"

        ' BETWEEN includes both ends, so HCD 300 and 887 are processed. The range applies to both
        ' branches above, so with gikbn1 = 0 an InsurerNumber outside it updates nothing.
        SQL += " " & " and " & " tb1.HCD between 300 and 887 " '...20181024

        ' Everything from running the query to the last UPDATE sits inside this Try. An exception
        ' at any point, whether from the query, from a conversion of one column or from one row's
        ' UPDATE, abandons the remaining rows and goes straight to the Catch below.
        Try

            ' The reader stays open for the whole loop, while each row's UPDATE is sent through
            ' _database.ExecuteSql.
            odrTEMP = _database.ExecuteSql2(SQL)
            ' With no matching rows the loop is skipped and the function still reports success.
            If odrTEMP.HasRows = True Then
                ' In VB, a local declared inside a loop body without an initializer is not reset
                ' on each pass; it keeps the value from the previous iteration. Every such
                ' variable below is assigned from the current row before it is read, so nothing
                ' carries over between rows. A new variable added here without an assignment would
                ' quietly reuse the previous row's value.
                While odrTEMP.Read

                    ' The KIJs values from J001101–J001120 are written back unchanged and only
                    ' feed the total KIJsKs. CDec throws on a NULL, so a NULL in any numeric
                    ' column read in this loop stops the run at that row. Rows already updated
                    ' earlier in the loop are not undone by this function.
                    Dim KIJs1 As Decimal
                    Dim KIJs2 As Decimal
                    Dim KIJs3 As Decimal
                    Dim KIJs4 As Decimal
                    Dim KIJs5 As Decimal
                    Dim KIJs6 As Decimal
                    Dim KIJs7 As Decimal
                    Dim KIJs8 As Decimal
                    Dim KIJs9 As Decimal
                    Dim KIJs10 As Decimal
                    Dim KIJs11 As Decimal
                    Dim KIJs12 As Decimal
                    Dim KIJs13 As Decimal
                    Dim KIJs14 As Decimal
                    Dim KIJs15 As Decimal
                    Dim KIJs16 As Decimal
                    Dim KIJs17 As Decimal
                    Dim KIJs18 As Decimal
                    Dim KIJs19 As Decimal
                    Dim KIJs20 As Decimal
                    ' The reader returns each column as Object, and CDec turns it into Decimal,
                    ' which Option Strict Off allows without an explicit cast. These twenty values
                    ' are used only twice: in the sum KIJsKs and as the J001101–J001120 values in
                    ' the UPDATE.
                    KIJs1 = CDec(odrTEMP("tb1_J001101"))
                    KIJs2 = CDec(odrTEMP("tb1_J001102"))
                    KIJs3 = CDec(odrTEMP("tb1_J001103"))
                    KIJs4 = CDec(odrTEMP("tb1_J001104"))
                    KIJs5 = CDec(odrTEMP("tb1_J001105"))
                    KIJs6 = CDec(odrTEMP("tb1_J001106"))
                    KIJs7 = CDec(odrTEMP("tb1_J001107"))
                    KIJs8 = CDec(odrTEMP("tb1_J001108"))
                    KIJs9 = CDec(odrTEMP("tb1_J001109"))
                    KIJs10 = CDec(odrTEMP("tb1_J001110"))
                    KIJs11 = CDec(odrTEMP("tb1_J001111"))
                    KIJs12 = CDec(odrTEMP("tb1_J001112"))
                    KIJs13 = CDec(odrTEMP("tb1_J001113"))
                    KIJs14 = CDec(odrTEMP("tb1_J001114"))
                    KIJs15 = CDec(odrTEMP("tb1_J001115"))
                    KIJs16 = CDec(odrTEMP("tb1_J001116"))
                    KIJs17 = CDec(odrTEMP("tb1_J001117"))
                    KIJs18 = CDec(odrTEMP("tb1_J001118"))
                    KIJs19 = CDec(odrTEMP("tb1_J001119"))
                    KIJs20 = CDec(odrTEMP("tb1_J001120"))

                    '被保険者数
                    Dim KIJhk1 As Decimal
                    ' The counts are held as Decimal like every numeric value in this loop. The
                    ' multiplication by the unit amount and the division by 12 below therefore run
                    ' in Decimal arithmetic, with no binary floating-point rounding between the
                    ' steps.
                    Dim KIJhk2 As Decimal
                    Dim KIJhk3 As Decimal
                    Dim KIJhk4 As Decimal
                    Dim KIJhk5 As Decimal
                    Dim KIJhk6 As Decimal
                    Dim KIJhk7 As Decimal
                    Dim KIJhk8 As Decimal
                    Dim KIJhk9 As Decimal
                    Dim KIJhk10 As Decimal
                    Dim KIJhk11 As Decimal
                    Dim KIJhk12 As Decimal
                    Dim KIJhk13 As Decimal
                    Dim KIJhk14 As Decimal
                    Dim KIJhk15 As Decimal
                    Dim KIJhk16 As Decimal
                    Dim KIJhk17 As Decimal
                    Dim KIJhk18 As Decimal
                    Dim KIJhk19 As Decimal
                    Dim KIJhk20 As Decimal
                    ' Item n's count, unit amount, monthly figure, J0018 value and product all
                    ' share the same two-digit suffix n. The 20 slots must stay aligned across the
                    ' J0014xx, J0016xx, J0017xx, J0018xx and J0019xx groups.
                    KIJhk1 = CDec(odrTEMP("tb1_J001401"))
                    ' Example of the alignment: KIJhk1 from J001401 pairs with KIJgk31 from
                    ' J001601, and the resulting KIJr1 is written to J001701. Moving one line to
                    ' another suffix would silently combine the count of one item with the unit
                    ' amount of another.
                    KIJhk2 = CDec(odrTEMP("tb1_J001402"))
                    KIJhk3 = CDec(odrTEMP("tb1_J001403"))
                    KIJhk4 = CDec(odrTEMP("tb1_J001404"))
                    KIJhk5 = CDec(odrTEMP("tb1_J001405"))
                    KIJhk6 = CDec(odrTEMP("tb1_J001406"))
                    KIJhk7 = CDec(odrTEMP("tb1_J001407"))
                    KIJhk8 = CDec(odrTEMP("tb1_J001408"))
                    KIJhk9 = CDec(odrTEMP("tb1_J001409"))
                    KIJhk10 = CDec(odrTEMP("tb1_J001410"))
                    KIJhk11 = CDec(odrTEMP("tb1_J001411"))
                    KIJhk12 = CDec(odrTEMP("tb1_J001412"))
                    KIJhk13 = CDec(odrTEMP("tb1_J001413"))
                    KIJhk14 = CDec(odrTEMP("tb1_J001414"))
                    KIJhk15 = CDec(odrTEMP("tb1_J001415"))
                    KIJhk16 = CDec(odrTEMP("tb1_J001416"))
                    KIJhk17 = CDec(odrTEMP("tb1_J001417"))
                    KIJhk18 = CDec(odrTEMP("tb1_J001418"))
                    KIJhk19 = CDec(odrTEMP("tb1_J001419"))
                    KIJhk20 = CDec(odrTEMP("tb1_J001420"))

                    ' The KIJgk3 prefix is followed directly by the item number. KIJgk31 is item 1
                    ' and KIJgk310 is item 10, so KIJgk31 must not be read as item 31. The other
                    ' groups follow the same pattern: the digits after the fixed prefix give the
                    ' item, from 1 to 20.
                    Dim KIJgk31 As Decimal
                    Dim KIJgk32 As Decimal
                    Dim KIJgk33 As Decimal
                    Dim KIJgk34 As Decimal
                    Dim KIJgk35 As Decimal
                    Dim KIJgk36 As Decimal
                    Dim KIJgk37 As Decimal
                    Dim KIJgk38 As Decimal
                    Dim KIJgk39 As Decimal
                    Dim KIJgk310 As Decimal
                    Dim KIJgk311 As Decimal
                    Dim KIJgk312 As Decimal
                    Dim KIJgk313 As Decimal
                    Dim KIJgk314 As Decimal
                    Dim KIJgk315 As Decimal
                    Dim KIJgk316 As Decimal
                    Dim KIJgk317 As Decimal
                    Dim KIJgk318 As Decimal
                    Dim KIJgk319 As Decimal
                    Dim KIJgk320 As Decimal

                    ' The unit amount is rounded first. That rounded value is both written back to
                    ' J001601–J001620 and used as the factor in KIJr and KIJrs, so the stored unit
                    ' amount always matches the figures derived from it. Rounding after those
                    ' products would make the stored columns disagree with each other.
                    KIJgk31 = _common.Round(CDec(odrTEMP("tb1_J001601")), 1, enmRoundType.ROUND_OFF)
                    KIJgk32 = _common.Round(CDec(odrTEMP("tb1_J001602")), 1, enmRoundType.ROUND_OFF)
                    KIJgk33 = _common.Round(CDec(odrTEMP("tb1_J001603")), 1, enmRoundType.ROUND_OFF)
                    KIJgk34 = _common.Round(CDec(odrTEMP("tb1_J001604")), 1, enmRoundType.ROUND_OFF)
                    KIJgk35 = _common.Round(CDec(odrTEMP("tb1_J001605")), 1, enmRoundType.ROUND_OFF)
                    KIJgk36 = _common.Round(CDec(odrTEMP("tb1_J001606")), 1, enmRoundType.ROUND_OFF)
                    KIJgk37 = _common.Round(CDec(odrTEMP("tb1_J001607")), 1, enmRoundType.ROUND_OFF)
                    KIJgk38 = _common.Round(CDec(odrTEMP("tb1_J001608")), 1, enmRoundType.ROUND_OFF)
                    KIJgk39 = _common.Round(CDec(odrTEMP("tb1_J001609")), 1, enmRoundType.ROUND_OFF)
                    KIJgk310 = _common.Round(CDec(odrTEMP("tb1_J001610")), 1, enmRoundType.ROUND_OFF)
                    KIJgk311 = _common.Round(CDec(odrTEMP("tb1_J001611")), 1, enmRoundType.ROUND_OFF)
                    KIJgk312 = _common.Round(CDec(odrTEMP("tb1_J001612")), 1, enmRoundType.ROUND_OFF)
                    KIJgk313 = _common.Round(CDec(odrTEMP("tb1_J001613")), 1, enmRoundType.ROUND_OFF)
                    KIJgk314 = _common.Round(CDec(odrTEMP("tb1_J001614")), 1, enmRoundType.ROUND_OFF)
                    KIJgk315 = _common.Round(CDec(odrTEMP("tb1_J001615")), 1, enmRoundType.ROUND_OFF)
                    KIJgk316 = _common.Round(CDec(odrTEMP("tb1_J001616")), 1, enmRoundType.ROUND_OFF)
                    KIJgk317 = _common.Round(CDec(odrTEMP("tb1_J001617")), 1, enmRoundType.ROUND_OFF)
                    KIJgk318 = _common.Round(CDec(odrTEMP("tb1_J001618")), 1, enmRoundType.ROUND_OFF)
                    KIJgk319 = _common.Round(CDec(odrTEMP("tb1_J001619")), 1, enmRoundType.ROUND_OFF)
                    KIJgk320 = _common.Round(CDec(odrTEMP("tb1_J001620")), 1, enmRoundType.ROUND_OFF)

                    ' Each KIJr value depends only on the count and the rounded unit amount with
                    ' its own item number. No item's figure depends on another's, so each of the
                    ' twenty lines below can be checked on its own against its J0014 and J0016
                    ' columns.
                    Dim KIJr1 As Decimal
                    Dim KIJr2 As Decimal
                    Dim KIJr3 As Decimal
                    Dim KIJr4 As Decimal
                    Dim KIJr5 As Decimal
                    Dim KIJr6 As Decimal
                    Dim KIJr7 As Decimal
                    Dim KIJr8 As Decimal
                    Dim KIJr9 As Decimal
                    Dim KIJr10 As Decimal
                    Dim KIJr11 As Decimal
                    Dim KIJr12 As Decimal
                    Dim KIJr13 As Decimal
                    Dim KIJr14 As Decimal
                    Dim KIJr15 As Decimal
                    Dim KIJr16 As Decimal
                    Dim KIJr17 As Decimal
                    Dim KIJr18 As Decimal
                    Dim KIJr19 As Decimal
                    Dim KIJr20 As Decimal

                    ' Monthly figure = count × rounded unit amount ÷ 12, then _common.Round with
                    ' 2, 0. Multiplying before dividing keeps the step exact where possible: 30 ×
                    ' 1000 / 12 gives exactly 2500, while 1000 / 12 alone is a repeating fraction
                    ' that Decimal has to cut off. A count of 7 with unit amount 100 gives 700 /
                    ' 12 = 58.333... before rounding. A zero count or zero unit amount gives 0,
                    ' and the divisor is fixed, so no division by zero can occur here.
                    KIJr1 = _common.Round(KIJhk1 * KIJgk31 / 12, 2, enmRoundType.ROUND_OFF)
                    ' Decimal keeps about 28 to 29 significant digits, so a quotient such as 700 /
                    ' 12 is cut off at that precision before _common.Round is applied. A product
                    ' of two very large values can exceed Decimal's range; Decimal arithmetic then
                    ' throws an OverflowException, which ends the run through the Catch.
                    KIJr2 = _common.Round(KIJhk2 * KIJgk32 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr3 = _common.Round(KIJhk3 * KIJgk33 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr4 = _common.Round(KIJhk4 * KIJgk34 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr5 = _common.Round(KIJhk5 * KIJgk35 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr6 = _common.Round(KIJhk6 * KIJgk36 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr7 = _common.Round(KIJhk7 * KIJgk37 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr8 = _common.Round(KIJhk8 * KIJgk38 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr9 = _common.Round(KIJhk9 * KIJgk39 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr10 = _common.Round(KIJhk10 * KIJgk310 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr11 = _common.Round(KIJhk11 * KIJgk311 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr12 = _common.Round(KIJhk12 * KIJgk312 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr13 = _common.Round(KIJhk13 * KIJgk313 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr14 = _common.Round(KIJhk14 * KIJgk314 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr15 = _common.Round(KIJhk15 * KIJgk315 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr16 = _common.Round(KIJhk16 * KIJgk316 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr17 = _common.Round(KIJhk17 * KIJgk317 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr18 = _common.Round(KIJhk18 * KIJgk318 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr19 = _common.Round(KIJhk19 * KIJgk319 / 12, 2, enmRoundType.ROUND_OFF)
                    KIJr20 = _common.Round(KIJhk20 * KIJgk320 / 12, 2, enmRoundType.ROUND_OFF)

                    ' The suffixes here are written with two digits, 01 to 20, unlike the other
                    ' groups. Pairing is still by item number: KIJs21VALUE01 goes with KIJgk31 and
                    ' KIJs21VALUE10 with KIJgk310.
                    Dim KIJs21VALUE01 As Decimal
                    Dim KIJs21VALUE02 As Decimal
                    Dim KIJs21VALUE03 As Decimal
                    Dim KIJs21VALUE04 As Decimal
                    Dim KIJs21VALUE05 As Decimal
                    Dim KIJs21VALUE06 As Decimal
                    Dim KIJs21VALUE07 As Decimal
                    Dim KIJs21VALUE08 As Decimal
                    Dim KIJs21VALUE09 As Decimal
                    Dim KIJs21VALUE10 As Decimal
                    Dim KIJs21VALUE11 As Decimal
                    Dim KIJs21VALUE12 As Decimal
                    Dim KIJs21VALUE13 As Decimal
                    Dim KIJs21VALUE14 As Decimal
                    Dim KIJs21VALUE15 As Decimal
                    Dim KIJs21VALUE16 As Decimal
                    Dim KIJs21VALUE17 As Decimal
                    Dim KIJs21VALUE18 As Decimal
                    Dim KIJs21VALUE19 As Decimal
                    Dim KIJs21VALUE20 As Decimal

                    ' J001801–J001820 are read and written back unchanged; they serve only as the
                    ' second factor of KIJrs.
                    KIJs21VALUE01 = CDec(odrTEMP("tb1_J001801"))
                    KIJs21VALUE02 = CDec(odrTEMP("tb1_J001802"))
                    KIJs21VALUE03 = CDec(odrTEMP("tb1_J001803"))
                    KIJs21VALUE04 = CDec(odrTEMP("tb1_J001804"))
                    KIJs21VALUE05 = CDec(odrTEMP("tb1_J001805"))
                    KIJs21VALUE06 = CDec(odrTEMP("tb1_J001806"))
                    KIJs21VALUE07 = CDec(odrTEMP("tb1_J001807"))
                    KIJs21VALUE08 = CDec(odrTEMP("tb1_J001808"))
                    KIJs21VALUE09 = CDec(odrTEMP("tb1_J001809"))
                    KIJs21VALUE10 = CDec(odrTEMP("tb1_J001810"))
                    KIJs21VALUE11 = CDec(odrTEMP("tb1_J001811"))
                    KIJs21VALUE12 = CDec(odrTEMP("tb1_J001812"))
                    KIJs21VALUE13 = CDec(odrTEMP("tb1_J001813"))
                    KIJs21VALUE14 = CDec(odrTEMP("tb1_J001814"))
                    KIJs21VALUE15 = CDec(odrTEMP("tb1_J001815"))
                    KIJs21VALUE16 = CDec(odrTEMP("tb1_J001816"))
                    KIJs21VALUE17 = CDec(odrTEMP("tb1_J001817"))
                    KIJs21VALUE18 = CDec(odrTEMP("tb1_J001818"))
                    KIJs21VALUE19 = CDec(odrTEMP("tb1_J001819"))
                    KIJs21VALUE20 = CDec(odrTEMP("tb1_J001820"))

                    ' Each KIJrs value is written to the J0019 column with the same suffix and is
                    ' also added into the J0219 total. A change to how one product is computed
                    ' therefore changes both the item column and the total.
                    Dim KIJrs1 As Decimal
                    Dim KIJrs2 As Decimal
                    Dim KIJrs3 As Decimal
                    Dim KIJrs4 As Decimal
                    Dim KIJrs5 As Decimal
                    Dim KIJrs6 As Decimal
                    Dim KIJrs7 As Decimal
                    Dim KIJrs8 As Decimal
                    Dim KIJrs9 As Decimal
                    Dim KIJrs10 As Decimal
                    Dim KIJrs11 As Decimal
                    Dim KIJrs12 As Decimal
                    Dim KIJrs13 As Decimal
                    Dim KIJrs14 As Decimal
                    Dim KIJrs15 As Decimal
                    Dim KIJrs16 As Decimal
                    Dim KIJrs17 As Decimal
                    Dim KIJrs18 As Decimal
                    Dim KIJrs19 As Decimal
                    Dim KIJrs20 As Decimal

                    ' This multiplies the rounded unit amount by the J0018 value, for example 1000
                    ' × 3 = 3000 before rounding. The product uses the argument pair 0, 1, unlike
                    ' the 1, 0 and 2, 0 used for the other roundings, so this group is not rounded
                    ' the same way as the rest.
                    KIJrs1 = _common.Round(KIJgk31 * KIJs21VALUE01, 0, enmRoundType.ROUND_DOWN)
                    ' Further examples: with a rounded unit amount of 1000 and a J0018 value of 0
                    ' the product is 0, and with a J0018 value of 2.5 it is 2500 before
                    ' _common.Round. There is no division in this step, so the product is exact in
                    ' Decimal unless it overflows.
                    KIJrs2 = _common.Round(KIJgk32 * KIJs21VALUE02, 0, enmRoundType.ROUND_DOWN)
                    KIJrs3 = _common.Round(KIJgk33 * KIJs21VALUE03, 0, enmRoundType.ROUND_DOWN)
                    KIJrs4 = _common.Round(KIJgk34 * KIJs21VALUE04, 0, enmRoundType.ROUND_DOWN)
                    KIJrs5 = _common.Round(KIJgk35 * KIJs21VALUE05, 0, enmRoundType.ROUND_DOWN)
                    KIJrs6 = _common.Round(KIJgk36 * KIJs21VALUE06, 0, enmRoundType.ROUND_DOWN)
                    KIJrs7 = _common.Round(KIJgk37 * KIJs21VALUE07, 0, enmRoundType.ROUND_DOWN)
                    KIJrs8 = _common.Round(KIJgk38 * KIJs21VALUE08, 0, enmRoundType.ROUND_DOWN)
                    KIJrs9 = _common.Round(KIJgk39 * KIJs21VALUE09, 0, enmRoundType.ROUND_DOWN)
                    KIJrs10 = _common.Round(KIJgk310 * KIJs21VALUE10, 0, enmRoundType.ROUND_DOWN)
                    KIJrs11 = _common.Round(KIJgk311 * KIJs21VALUE11, 0, enmRoundType.ROUND_DOWN)
                    KIJrs12 = _common.Round(KIJgk312 * KIJs21VALUE12, 0, enmRoundType.ROUND_DOWN)
                    KIJrs13 = _common.Round(KIJgk313 * KIJs21VALUE13, 0, enmRoundType.ROUND_DOWN)
                    KIJrs14 = _common.Round(KIJgk314 * KIJs21VALUE14, 0, enmRoundType.ROUND_DOWN)
                    KIJrs15 = _common.Round(KIJgk315 * KIJs21VALUE15, 0, enmRoundType.ROUND_DOWN)
                    KIJrs16 = _common.Round(KIJgk316 * KIJs21VALUE16, 0, enmRoundType.ROUND_DOWN)
                    KIJrs17 = _common.Round(KIJgk317 * KIJs21VALUE17, 0, enmRoundType.ROUND_DOWN)
                    KIJrs18 = _common.Round(KIJgk318 * KIJs21VALUE18, 0, enmRoundType.ROUND_DOWN)
                    KIJrs19 = _common.Round(KIJgk319 * KIJs21VALUE19, 0, enmRoundType.ROUND_DOWN)
                    KIJrs20 = _common.Round(KIJgk320 * KIJs21VALUE20, 0, enmRoundType.ROUND_DOWN)

                    ' KIJr21 is taken straight from J0210 with no rounding. Because the same value
                    ' is written back to J0210, the divisor a run uses for J0220 is also the value
                    ' it leaves stored.
                    Dim KIJr21 As Decimal
                    ' J0210 is written back unchanged and is the divisor of J0220. J0220 = KIJsKs
                    ' / KIJr21 through _common.Round with 1, 0, or 0 when KIJr21 is 0. For
                    ' example, KIJsKs 1500 and KIJr21 12 give 125, and 1000 and 3 give 333.333...
                    ' before rounding. The ratio uses J0210 as stored; it is not recomputed here.
                    KIJr21 = CDec(odrTEMP("tb1_J0210"))

                    ' Example: if KIJs1 is 100, KIJs2 is 250 and the other eighteen are 0, KIJsKs
                    ' is 350. That value goes to J0211, and with a J0210 of 7 the ratio sent to
                    ' _common.Round for J0220 is 350 / 7 = 50.
                    Dim KIJsKs As Decimal
                    ' The total uses the KIJs values as stored, without rounding. It is written to
                    ' J0211 and is also the numerator of J0220.
                    KIJsKs = KIJs1 + KIJs2 + KIJs3 + KIJs4 + KIJs5 + KIJs6 + KIJs7 + KIJs8 + KIJs9 + KIJs10 + KIJs11 + KIJs12 + KIJs13 + KIJs14 + KIJs15 + KIJs16 + KIJs17 + KIJs18 + KIJs19 + KIJs20

                    ' These text columns are only carried through. A NULL becomes an empty string,
                    ' and each single quote is doubled so the value fits inside a quoted SQL
                    ' literal. A column that was NULL is therefore written back as '' rather than
                    ' NULL. The same applies to all four groups J0010xx, J0012xx, J0013xx and
                    ' J0015xx.
                    Dim KIJsk_u1 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001001")), "", odrTEMP("tb1_J001001"))).Replace("'", "''")
                    ' The three-operand If evaluates only the branch it selects, so the column
                    ' value reaches CStr only when it is not DBNull. CStr then turns a non-text
                    ' column into its string form under the current culture, and Replace runs on
                    ' that string.
                    Dim KIJsk_u2 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001002")), "", odrTEMP("tb1_J001002"))).Replace("'", "''")
                    Dim KIJsk_u3 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001003")), "", odrTEMP("tb1_J001003"))).Replace("'", "''")
                    Dim KIJsk_u4 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001004")), "", odrTEMP("tb1_J001004"))).Replace("'", "''")
                    Dim KIJsk_u5 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001005")), "", odrTEMP("tb1_J001005"))).Replace("'", "''")
                    Dim KIJsk_u6 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001006")), "", odrTEMP("tb1_J001006"))).Replace("'", "''")
                    Dim KIJsk_u7 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001007")), "", odrTEMP("tb1_J001007"))).Replace("'", "''")
                    Dim KIJsk_u8 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001008")), "", odrTEMP("tb1_J001008"))).Replace("'", "''")
                    Dim KIJsk_u9 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001009")), "", odrTEMP("tb1_J001009"))).Replace("'", "''")
                    Dim KIJsk_u10 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001010")), "", odrTEMP("tb1_J001010"))).Replace("'", "''")
                    Dim KIJsk_u11 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001011")), "", odrTEMP("tb1_J001011"))).Replace("'", "''")
                    Dim KIJsk_u12 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001012")), "", odrTEMP("tb1_J001012"))).Replace("'", "''")
                    Dim KIJsk_u13 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001013")), "", odrTEMP("tb1_J001013"))).Replace("'", "''")
                    Dim KIJsk_u14 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001014")), "", odrTEMP("tb1_J001014"))).Replace("'", "''")
                    Dim KIJsk_u15 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001015")), "", odrTEMP("tb1_J001015"))).Replace("'", "''")
                    Dim KIJsk_u16 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001016")), "", odrTEMP("tb1_J001016"))).Replace("'", "''")
                    Dim KIJsk_u17 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001017")), "", odrTEMP("tb1_J001017"))).Replace("'", "''")
                    Dim KIJsk_u18 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001018")), "", odrTEMP("tb1_J001018"))).Replace("'", "''")
                    Dim KIJsk_u19 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001019")), "", odrTEMP("tb1_J001019"))).Replace("'", "''")
                    Dim KIJsk_u20 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001020")), "", odrTEMP("tb1_J001020"))).Replace("'", "''")
                    ' KIJsk_s1–KIJsk_s20 carry J001201–J001220 through the same NULL-to-empty and
                    ' quote-doubling steps as the group above, slot n to column n.
                    Dim KIJsk_s1 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001201")), "", odrTEMP("tb1_J001201"))).Replace("'", "''")
                    Dim KIJsk_s2 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001202")), "", odrTEMP("tb1_J001202"))).Replace("'", "''")
                    Dim KIJsk_s3 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001203")), "", odrTEMP("tb1_J001203"))).Replace("'", "''")
                    Dim KIJsk_s4 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001204")), "", odrTEMP("tb1_J001204"))).Replace("'", "''")
                    Dim KIJsk_s5 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001205")), "", odrTEMP("tb1_J001205"))).Replace("'", "''")
                    Dim KIJsk_s6 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001206")), "", odrTEMP("tb1_J001206"))).Replace("'", "''")
                    Dim KIJsk_s7 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001207")), "", odrTEMP("tb1_J001207"))).Replace("'", "''")
                    Dim KIJsk_s8 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001208")), "", odrTEMP("tb1_J001208"))).Replace("'", "''")
                    Dim KIJsk_s9 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001209")), "", odrTEMP("tb1_J001209"))).Replace("'", "''")
                    Dim KIJsk_s10 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001210")), "", odrTEMP("tb1_J001210"))).Replace("'", "''")
                    Dim KIJsk_s11 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001211")), "", odrTEMP("tb1_J001211"))).Replace("'", "''")
                    Dim KIJsk_s12 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001212")), "", odrTEMP("tb1_J001212"))).Replace("'", "''")
                    Dim KIJsk_s13 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001213")), "", odrTEMP("tb1_J001213"))).Replace("'", "''")
                    Dim KIJsk_s14 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001214")), "", odrTEMP("tb1_J001214"))).Replace("'", "''")
                    Dim KIJsk_s15 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001215")), "", odrTEMP("tb1_J001215"))).Replace("'", "''")
                    Dim KIJsk_s16 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001216")), "", odrTEMP("tb1_J001216"))).Replace("'", "''")
                    Dim KIJsk_s17 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001217")), "", odrTEMP("tb1_J001217"))).Replace("'", "''")
                    Dim KIJsk_s18 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001218")), "", odrTEMP("tb1_J001218"))).Replace("'", "''")
                    Dim KIJsk_s19 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001219")), "", odrTEMP("tb1_J001219"))).Replace("'", "''")
                    Dim KIJsk_s20 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001220")), "", odrTEMP("tb1_J001220"))).Replace("'", "''")
                    ' KIJsk_k1–KIJsk_k20 carry J001301–J001320 in the same way. The letter after
                    ' KIJsk_ only separates this group's variables from the other two groups.
                    Dim KIJsk_k1 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001301")), "", odrTEMP("tb1_J001301"))).Replace("'", "''")
                    Dim KIJsk_k2 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001302")), "", odrTEMP("tb1_J001302"))).Replace("'", "''")
                    Dim KIJsk_k3 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001303")), "", odrTEMP("tb1_J001303"))).Replace("'", "''")
                    Dim KIJsk_k4 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001304")), "", odrTEMP("tb1_J001304"))).Replace("'", "''")
                    Dim KIJsk_k5 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001305")), "", odrTEMP("tb1_J001305"))).Replace("'", "''")
                    Dim KIJsk_k6 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001306")), "", odrTEMP("tb1_J001306"))).Replace("'", "''")
                    Dim KIJsk_k7 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001307")), "", odrTEMP("tb1_J001307"))).Replace("'", "''")
                    Dim KIJsk_k8 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001308")), "", odrTEMP("tb1_J001308"))).Replace("'", "''")
                    Dim KIJsk_k9 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001309")), "", odrTEMP("tb1_J001309"))).Replace("'", "''")
                    Dim KIJsk_k10 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001310")), "", odrTEMP("tb1_J001310"))).Replace("'", "''")
                    Dim KIJsk_k11 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001311")), "", odrTEMP("tb1_J001311"))).Replace("'", "''")
                    Dim KIJsk_k12 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001312")), "", odrTEMP("tb1_J001312"))).Replace("'", "''")
                    Dim KIJsk_k13 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001313")), "", odrTEMP("tb1_J001313"))).Replace("'", "''")
                    Dim KIJsk_k14 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001314")), "", odrTEMP("tb1_J001314"))).Replace("'", "''")
                    Dim KIJsk_k15 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001315")), "", odrTEMP("tb1_J001315"))).Replace("'", "''")
                    Dim KIJsk_k16 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001316")), "", odrTEMP("tb1_J001316"))).Replace("'", "''")
                    Dim KIJsk_k17 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001317")), "", odrTEMP("tb1_J001317"))).Replace("'", "''")
                    Dim KIJsk_k18 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001318")), "", odrTEMP("tb1_J001318"))).Replace("'", "''")
                    Dim KIJsk_k19 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001319")), "", odrTEMP("tb1_J001319"))).Replace("'", "''")
                    Dim KIJsk_k20 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001320")), "", odrTEMP("tb1_J001320"))).Replace("'", "''")
                    ' KIJsh_u1–KIJsh_u20 carry J001501–J001520. The prefix differs from the three
                    ' KIJsk_ groups, but the handling is the same, so all four text groups behave
                    ' alike.
                    Dim KIJsh_u1 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001501")), "", odrTEMP("tb1_J001501"))).Replace("'", "''")
                    Dim KIJsh_u2 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001502")), "", odrTEMP("tb1_J001502"))).Replace("'", "''")
                    Dim KIJsh_u3 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001503")), "", odrTEMP("tb1_J001503"))).Replace("'", "''")
                    Dim KIJsh_u4 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001504")), "", odrTEMP("tb1_J001504"))).Replace("'", "''")
                    Dim KIJsh_u5 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001505")), "", odrTEMP("tb1_J001505"))).Replace("'", "''")
                    Dim KIJsh_u6 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001506")), "", odrTEMP("tb1_J001506"))).Replace("'", "''")
                    Dim KIJsh_u7 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001507")), "", odrTEMP("tb1_J001507"))).Replace("'", "''")
                    Dim KIJsh_u8 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001508")), "", odrTEMP("tb1_J001508"))).Replace("'", "''")
                    Dim KIJsh_u9 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001509")), "", odrTEMP("tb1_J001509"))).Replace("'", "''")
                    Dim KIJsh_u10 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001510")), "", odrTEMP("tb1_J001510"))).Replace("'", "''")
                    Dim KIJsh_u11 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001511")), "", odrTEMP("tb1_J001511"))).Replace("'", "''")
                    Dim KIJsh_u12 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001512")), "", odrTEMP("tb1_J001512"))).Replace("'", "''")
                    Dim KIJsh_u13 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001513")), "", odrTEMP("tb1_J001513"))).Replace("'", "''")
                    Dim KIJsh_u14 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001514")), "", odrTEMP("tb1_J001514"))).Replace("'", "''")
                    Dim KIJsh_u15 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001515")), "", odrTEMP("tb1_J001515"))).Replace("'", "''")
                    Dim KIJsh_u16 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001516")), "", odrTEMP("tb1_J001516"))).Replace("'", "''")
                    Dim KIJsh_u17 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001517")), "", odrTEMP("tb1_J001517"))).Replace("'", "''")
                    Dim KIJsh_u18 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001518")), "", odrTEMP("tb1_J001518"))).Replace("'", "''")
                    Dim KIJsh_u19 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001519")), "", odrTEMP("tb1_J001519"))).Replace("'", "''")
                    Dim KIJsh_u20 As String = CStr(If(IsDBNull(odrTEMP("tb1_J001520")), "", odrTEMP("tb1_J001520"))).Replace("'", "''")

                    ' SQL2 is reassigned by the first statement below on every pass, not appended
                    ' to. Each row's text therefore starts fresh, and no clause from the previous
                    ' row can leak into the next UPDATE.
                    Dim SQL2 As String
                    ' Each row gets its own UPDATE that rewrites every selected column, not only
                    ' the derived ones. It ends with WHERE PKSEQ = the row's own PKSEQ, so it
                    ' touches only rows carrying that value. Decimal values are joined into the
                    ' text with VB's default conversion, which follows the current culture. The
                    ' SQL stays valid only while that culture writes a period as the decimal
                    ' separator.
                    SQL2 = "UPDATE JISY05 SET "

                    ' NENDO, TCD, HCD, DIV and CHKKEY are written back with the values just read
                    ' from this row, so they do not change. Because the filter columns keep their
                    ' values, an updated row still matches the selection while the reader is open.
                    SQL2 = SQL2 + " NENDO = " & " '" & odrTEMP("tb1_NENDO") & "'"
                    ' TCD, HCD and DIV are joined without quotes, so the text each value converts
                    ' to must read as a number in SQL for the statement to run.
                    SQL2 = SQL2 + ",TCD = " & " " & odrTEMP("tb1_TCD") & ""
                    SQL2 = SQL2 + ",HCD = " & " " & odrTEMP("tb1_HCD") & ""
                    SQL2 = SQL2 + ",DIV = " & " " & odrTEMP("tb1_DIV") & ""
                    ' CHKKEY is the only one of these columns quoted and quote-escaped. A NULL
                    ' CHKKEY becomes an empty string through DBNull.ToString.
                    SQL2 = SQL2 + ",CHKKEY = " & " '" & odrTEMP("tb1_CHKKEY").ToString().Replace("'", "''") & "'"

                    ' Each text value had its quotes doubled when it was read. For example, a
                    ' stored value it's is written as 'it''s', and the database stores it's again.
                    ' Writing a value that was not doubled would end the literal early.
                    SQL2 = SQL2 + ",J001001 = " & " '" & KIJsk_u1 & "'"
                    SQL2 = SQL2 + ",J001002 = " & " '" & KIJsk_u2 & "'"
                    SQL2 = SQL2 + ",J001003 = " & " '" & KIJsk_u3 & "'"
                    SQL2 = SQL2 + ",J001004 = " & " '" & KIJsk_u4 & "'"
                    SQL2 = SQL2 + ",J001005 = " & " '" & KIJsk_u5 & "'"
                    SQL2 = SQL2 + ",J001006 = " & " '" & KIJsk_u6 & "'"
                    SQL2 = SQL2 + ",J001007 = " & " '" & KIJsk_u7 & "'"
                    SQL2 = SQL2 + ",J001008 = " & " '" & KIJsk_u8 & "'"
                    SQL2 = SQL2 + ",J001009 = " & " '" & KIJsk_u9 & "'"
                    SQL2 = SQL2 + ",J001010 = " & " '" & KIJsk_u10 & "'"
                    SQL2 = SQL2 + ",J001011 = " & " '" & KIJsk_u11 & "'"
                    SQL2 = SQL2 + ",J001012 = " & " '" & KIJsk_u12 & "'"
                    SQL2 = SQL2 + ",J001013 = " & " '" & KIJsk_u13 & "'"
                    SQL2 = SQL2 + ",J001014 = " & " '" & KIJsk_u14 & "'"
                    SQL2 = SQL2 + ",J001015 = " & " '" & KIJsk_u15 & "'"
                    SQL2 = SQL2 + ",J001016 = " & " '" & KIJsk_u16 & "'"
                    SQL2 = SQL2 + ",J001017 = " & " '" & KIJsk_u17 & "'"
                    SQL2 = SQL2 + ",J001018 = " & " '" & KIJsk_u18 & "'"
                    SQL2 = SQL2 + ",J001019 = " & " '" & KIJsk_u19 & "'"
                    SQL2 = SQL2 + ",J001020 = " & " '" & KIJsk_u20 & "'"
                    '②
                    SQL2 = SQL2 + ",J001101 = " & " " & KIJs1 & ""
                    ' Writing KIJs1–KIJs20 back as read keeps J001101–J001120 as they were. They
                    ' appear here because every selected column is set in the same single
                    ' statement.
                    SQL2 = SQL2 + ",J001102 = " & " " & KIJs2 & ""
                    SQL2 = SQL2 + ",J001103 = " & " " & KIJs3 & ""
                    SQL2 = SQL2 + ",J001104 = " & " " & KIJs4 & ""
                    SQL2 = SQL2 + ",J001105 = " & " " & KIJs5 & ""
                    SQL2 = SQL2 + ",J001106 = " & " " & KIJs6 & ""
                    SQL2 = SQL2 + ",J001107 = " & " " & KIJs7 & ""
                    SQL2 = SQL2 + ",J001108 = " & " " & KIJs8 & ""
                    SQL2 = SQL2 + ",J001109 = " & " " & KIJs9 & ""
                    SQL2 = SQL2 + ",J001110 = " & " " & KIJs10 & ""
                    SQL2 = SQL2 + ",J001111 = " & " " & KIJs11 & ""
                    SQL2 = SQL2 + ",J001112 = " & " " & KIJs12 & ""
                    SQL2 = SQL2 + ",J001113 = " & " " & KIJs13 & ""
                    SQL2 = SQL2 + ",J001114 = " & " " & KIJs14 & ""
                    SQL2 = SQL2 + ",J001115 = " & " " & KIJs15 & ""
                    SQL2 = SQL2 + ",J001116 = " & " " & KIJs16 & ""
                    SQL2 = SQL2 + ",J001117 = " & " " & KIJs17 & ""
                    SQL2 = SQL2 + ",J001118 = " & " " & KIJs18 & ""
                    SQL2 = SQL2 + ",J001119 = " & " " & KIJs19 & ""
                    SQL2 = SQL2 + ",J001120 = " & " " & KIJs20 & ""

                    ' J001201–J001220 are written as quoted literals from KIJsk_s1–KIJsk_s20,
                    ' whose quotes were already doubled when read.
                    SQL2 = SQL2 + ",J001201 = " & " '" & KIJsk_s1 & "'"
                    SQL2 = SQL2 + ",J001202 = " & " '" & KIJsk_s2 & "'"
                    SQL2 = SQL2 + ",J001203 = " & " '" & KIJsk_s3 & "'"
                    SQL2 = SQL2 + ",J001204 = " & " '" & KIJsk_s4 & "'"
                    SQL2 = SQL2 + ",J001205 = " & " '" & KIJsk_s5 & "'"
                    SQL2 = SQL2 + ",J001206 = " & " '" & KIJsk_s6 & "'"
                    SQL2 = SQL2 + ",J001207 = " & " '" & KIJsk_s7 & "'"
                    SQL2 = SQL2 + ",J001208 = " & " '" & KIJsk_s8 & "'"
                    SQL2 = SQL2 + ",J001209 = " & " '" & KIJsk_s9 & "'"
                    SQL2 = SQL2 + ",J001210 = " & " '" & KIJsk_s10 & "'"
                    SQL2 = SQL2 + ",J001211 = " & " '" & KIJsk_s11 & "'"
                    SQL2 = SQL2 + ",J001212 = " & " '" & KIJsk_s12 & "'"
                    SQL2 = SQL2 + ",J001213 = " & " '" & KIJsk_s13 & "'"
                    SQL2 = SQL2 + ",J001214 = " & " '" & KIJsk_s14 & "'"
                    SQL2 = SQL2 + ",J001215 = " & " '" & KIJsk_s15 & "'"
                    SQL2 = SQL2 + ",J001216 = " & " '" & KIJsk_s16 & "'"
                    SQL2 = SQL2 + ",J001217 = " & " '" & KIJsk_s17 & "'"
                    SQL2 = SQL2 + ",J001218 = " & " '" & KIJsk_s18 & "'"
                    SQL2 = SQL2 + ",J001219 = " & " '" & KIJsk_s19 & "'"
                    SQL2 = SQL2 + ",J001220 = " & " '" & KIJsk_s20 & "'"

                    ' J001301–J001320 are written from KIJsk_k1–KIJsk_k20, quoted in the same way
                    ' as the two text groups before them.
                    SQL2 = SQL2 + ",J001301 = " & " '" & KIJsk_k1 & "'"
                    SQL2 = SQL2 + ",J001302 = " & " '" & KIJsk_k2 & "'"
                    SQL2 = SQL2 + ",J001303 = " & " '" & KIJsk_k3 & "'"
                    SQL2 = SQL2 + ",J001304 = " & " '" & KIJsk_k4 & "'"
                    SQL2 = SQL2 + ",J001305 = " & " '" & KIJsk_k5 & "'"
                    SQL2 = SQL2 + ",J001306 = " & " '" & KIJsk_k6 & "'"
                    SQL2 = SQL2 + ",J001307 = " & " '" & KIJsk_k7 & "'"
                    SQL2 = SQL2 + ",J001308 = " & " '" & KIJsk_k8 & "'"
                    SQL2 = SQL2 + ",J001309 = " & " '" & KIJsk_k9 & "'"
                    SQL2 = SQL2 + ",J001310 = " & " '" & KIJsk_k10 & "'"
                    SQL2 = SQL2 + ",J001311 = " & " '" & KIJsk_k11 & "'"
                    SQL2 = SQL2 + ",J001312 = " & " '" & KIJsk_k12 & "'"
                    SQL2 = SQL2 + ",J001313 = " & " '" & KIJsk_k13 & "'"
                    SQL2 = SQL2 + ",J001314 = " & " '" & KIJsk_k14 & "'"
                    SQL2 = SQL2 + ",J001315 = " & " '" & KIJsk_k15 & "'"
                    SQL2 = SQL2 + ",J001316 = " & " '" & KIJsk_k16 & "'"
                    SQL2 = SQL2 + ",J001317 = " & " '" & KIJsk_k17 & "'"
                    SQL2 = SQL2 + ",J001318 = " & " '" & KIJsk_k18 & "'"
                    SQL2 = SQL2 + ",J001319 = " & " '" & KIJsk_k19 & "'"
                    SQL2 = SQL2 + ",J001320 = " & " '" & KIJsk_k20 & "'"

                    '⑱	被保険者数
                    SQL2 = SQL2 + ",J001401 = " & " " & KIJhk1 & ""
                    ' The counts are written back exactly as read. Of the item groups, only
                    ' J0016xx, J0017xx and J0019xx can change in a run.
                    SQL2 = SQL2 + ",J001402 = " & " " & KIJhk2 & ""
                    SQL2 = SQL2 + ",J001403 = " & " " & KIJhk3 & ""
                    SQL2 = SQL2 + ",J001404 = " & " " & KIJhk4 & ""
                    SQL2 = SQL2 + ",J001405 = " & " " & KIJhk5 & ""
                    SQL2 = SQL2 + ",J001406 = " & " " & KIJhk6 & ""
                    SQL2 = SQL2 + ",J001407 = " & " " & KIJhk7 & ""
                    SQL2 = SQL2 + ",J001408 = " & " " & KIJhk8 & ""
                    SQL2 = SQL2 + ",J001409 = " & " " & KIJhk9 & ""
                    SQL2 = SQL2 + ",J001410 = " & " " & KIJhk10 & ""
                    SQL2 = SQL2 + ",J001411 = " & " " & KIJhk11 & ""
                    SQL2 = SQL2 + ",J001412 = " & " " & KIJhk12 & ""
                    SQL2 = SQL2 + ",J001413 = " & " " & KIJhk13 & ""
                    SQL2 = SQL2 + ",J001414 = " & " " & KIJhk14 & ""
                    SQL2 = SQL2 + ",J001415 = " & " " & KIJhk15 & ""
                    SQL2 = SQL2 + ",J001416 = " & " " & KIJhk16 & ""
                    SQL2 = SQL2 + ",J001417 = " & " " & KIJhk17 & ""
                    SQL2 = SQL2 + ",J001418 = " & " " & KIJhk18 & ""
                    SQL2 = SQL2 + ",J001419 = " & " " & KIJhk19 & ""
                    SQL2 = SQL2 + ",J001420 = " & " " & KIJhk20 & ""

                    ' J001501–J001520 are written from KIJsh_u1–KIJsh_u20. The order of
                    ' assignments in SET does not matter to SQL, but keeping the groups in column
                    ' order makes each slot easy to match with its SELECT alias.
                    SQL2 = SQL2 + ",J001501 = " & " '" & KIJsh_u1 & "'"
                    SQL2 = SQL2 + ",J001502 = " & " '" & KIJsh_u2 & "'"
                    SQL2 = SQL2 + ",J001503 = " & " '" & KIJsh_u3 & "'"
                    SQL2 = SQL2 + ",J001504 = " & " '" & KIJsh_u4 & "'"
                    SQL2 = SQL2 + ",J001505 = " & " '" & KIJsh_u5 & "'"
                    SQL2 = SQL2 + ",J001506 = " & " '" & KIJsh_u6 & "'"
                    SQL2 = SQL2 + ",J001507 = " & " '" & KIJsh_u7 & "'"
                    SQL2 = SQL2 + ",J001508 = " & " '" & KIJsh_u8 & "'"
                    SQL2 = SQL2 + ",J001509 = " & " '" & KIJsh_u9 & "'"
                    SQL2 = SQL2 + ",J001510 = " & " '" & KIJsh_u10 & "'"
                    SQL2 = SQL2 + ",J001511 = " & " '" & KIJsh_u11 & "'"
                    SQL2 = SQL2 + ",J001512 = " & " '" & KIJsh_u12 & "'"
                    SQL2 = SQL2 + ",J001513 = " & " '" & KIJsh_u13 & "'"
                    SQL2 = SQL2 + ",J001514 = " & " '" & KIJsh_u14 & "'"
                    SQL2 = SQL2 + ",J001515 = " & " '" & KIJsh_u15 & "'"
                    SQL2 = SQL2 + ",J001516 = " & " '" & KIJsh_u16 & "'"
                    SQL2 = SQL2 + ",J001517 = " & " '" & KIJsh_u17 & "'"
                    SQL2 = SQL2 + ",J001518 = " & " '" & KIJsh_u18 & "'"
                    SQL2 = SQL2 + ",J001519 = " & " '" & KIJsh_u19 & "'"
                    SQL2 = SQL2 + ",J001520 = " & " '" & KIJsh_u20 & "'"

                    '⑯
                    SQL2 = SQL2 + ",J001601 = " & " " & KIJgk31 & ""
                    ' The rounded unit amounts replace the stored J001601–J001620 values here.
                    ' They are the same Decimals used as factors for J0017xx and J0019xx in this
                    ' statement, so all three groups agree within one row.
                    SQL2 = SQL2 + ",J001602 = " & " " & KIJgk32 & ""
                    SQL2 = SQL2 + ",J001603 = " & " " & KIJgk33 & ""
                    SQL2 = SQL2 + ",J001604 = " & " " & KIJgk34 & ""
                    SQL2 = SQL2 + ",J001605 = " & " " & KIJgk35 & ""
                    SQL2 = SQL2 + ",J001606 = " & " " & KIJgk36 & ""
                    SQL2 = SQL2 + ",J001607 = " & " " & KIJgk37 & ""
                    SQL2 = SQL2 + ",J001608 = " & " " & KIJgk38 & ""
                    SQL2 = SQL2 + ",J001609 = " & " " & KIJgk39 & ""
                    SQL2 = SQL2 + ",J001610 = " & " " & KIJgk310 & ""
                    SQL2 = SQL2 + ",J001611 = " & " " & KIJgk311 & ""
                    SQL2 = SQL2 + ",J001612 = " & " " & KIJgk312 & ""
                    SQL2 = SQL2 + ",J001613 = " & " " & KIJgk313 & ""
                    SQL2 = SQL2 + ",J001614 = " & " " & KIJgk314 & ""
                    SQL2 = SQL2 + ",J001615 = " & " " & KIJgk315 & ""
                    SQL2 = SQL2 + ",J001616 = " & " " & KIJgk316 & ""
                    SQL2 = SQL2 + ",J001617 = " & " " & KIJgk317 & ""
                    SQL2 = SQL2 + ",J001618 = " & " " & KIJgk318 & ""
                    SQL2 = SQL2 + ",J001619 = " & " " & KIJgk319 & ""
                    SQL2 = SQL2 + ",J001620 = " & " " & KIJgk320 & ""

                    ' These are the only stored copies of KIJr1–KIJr20, and J0217 is their total.
                    SQL2 = SQL2 + ",J001701 = " & " " & KIJr1 & ""
                    ' Example: a count of 30 with a rounded unit amount of 1000 puts 2500 in
                    ' J001701. A count of 7 with 100 puts 58.333... passed through _common.Round
                    ' into the same slot.
                    SQL2 = SQL2 + ",J001702 = " & " " & KIJr2 & ""
                    SQL2 = SQL2 + ",J001703 = " & " " & KIJr3 & ""
                    SQL2 = SQL2 + ",J001704 = " & " " & KIJr4 & ""
                    SQL2 = SQL2 + ",J001705 = " & " " & KIJr5 & ""
                    SQL2 = SQL2 + ",J001706 = " & " " & KIJr6 & ""
                    SQL2 = SQL2 + ",J001707 = " & " " & KIJr7 & ""
                    SQL2 = SQL2 + ",J001708 = " & " " & KIJr8 & ""
                    SQL2 = SQL2 + ",J001709 = " & " " & KIJr9 & ""
                    SQL2 = SQL2 + ",J001710 = " & " " & KIJr10 & ""
                    SQL2 = SQL2 + ",J001711 = " & " " & KIJr11 & ""
                    SQL2 = SQL2 + ",J001712 = " & " " & KIJr12 & ""
                    SQL2 = SQL2 + ",J001713 = " & " " & KIJr13 & ""
                    SQL2 = SQL2 + ",J001714 = " & " " & KIJr14 & ""
                    SQL2 = SQL2 + ",J001715 = " & " " & KIJr15 & ""
                    SQL2 = SQL2 + ",J001716 = " & " " & KIJr16 & ""
                    SQL2 = SQL2 + ",J001717 = " & " " & KIJr17 & ""
                    SQL2 = SQL2 + ",J001718 = " & " " & KIJr18 & ""
                    SQL2 = SQL2 + ",J001719 = " & " " & KIJr19 & ""
                    SQL2 = SQL2 + ",J001720 = " & " " & KIJr20 & ""

                    ' J001801–J001820 are written back with the values read, so the second factors
                    ' of J0019xx stay as they were.
                    SQL2 = SQL2 + ",J001801 = " & " " & KIJs21VALUE01 & ""
                    SQL2 = SQL2 + ",J001802 = " & " " & KIJs21VALUE02 & ""
                    SQL2 = SQL2 + ",J001803 = " & " " & KIJs21VALUE03 & ""
                    SQL2 = SQL2 + ",J001804 = " & " " & KIJs21VALUE04 & ""
                    SQL2 = SQL2 + ",J001805 = " & " " & KIJs21VALUE05 & ""
                    SQL2 = SQL2 + ",J001806 = " & " " & KIJs21VALUE06 & ""
                    SQL2 = SQL2 + ",J001807 = " & " " & KIJs21VALUE07 & ""
                    SQL2 = SQL2 + ",J001808 = " & " " & KIJs21VALUE08 & ""
                    SQL2 = SQL2 + ",J001809 = " & " " & KIJs21VALUE09 & ""
                    SQL2 = SQL2 + ",J001810 = " & " " & KIJs21VALUE10 & ""
                    SQL2 = SQL2 + ",J001811 = " & " " & KIJs21VALUE11 & ""
                    SQL2 = SQL2 + ",J001812 = " & " " & KIJs21VALUE12 & ""
                    SQL2 = SQL2 + ",J001813 = " & " " & KIJs21VALUE13 & ""
                    SQL2 = SQL2 + ",J001814 = " & " " & KIJs21VALUE14 & ""
                    SQL2 = SQL2 + ",J001815 = " & " " & KIJs21VALUE15 & ""
                    SQL2 = SQL2 + ",J001816 = " & " " & KIJs21VALUE16 & ""
                    SQL2 = SQL2 + ",J001817 = " & " " & KIJs21VALUE17 & ""
                    SQL2 = SQL2 + ",J001818 = " & " " & KIJs21VALUE18 & ""
                    SQL2 = SQL2 + ",J001819 = " & " " & KIJs21VALUE19 & ""
                    SQL2 = SQL2 + ",J001820 = " & " " & KIJs21VALUE20 & ""

                    ' J0219 is the total of these twenty products.
                    SQL2 = SQL2 + ",J001901 = " & " " & KIJrs1 & ""
                    ' Example: a rounded unit amount of 1000 in J001601 and a J0018 value of 3 in
                    ' J001801 put 3000 in J001901, and that 3000 is one of the twenty terms of
                    ' J0219.
                    SQL2 = SQL2 + ",J001902 = " & " " & KIJrs2 & ""
                    SQL2 = SQL2 + ",J001903 = " & " " & KIJrs3 & ""
                    SQL2 = SQL2 + ",J001904 = " & " " & KIJrs4 & ""
                    SQL2 = SQL2 + ",J001905 = " & " " & KIJrs5 & ""
                    SQL2 = SQL2 + ",J001906 = " & " " & KIJrs6 & ""
                    SQL2 = SQL2 + ",J001907 = " & " " & KIJrs7 & ""
                    SQL2 = SQL2 + ",J001908 = " & " " & KIJrs8 & ""
                    SQL2 = SQL2 + ",J001909 = " & " " & KIJrs9 & ""
                    SQL2 = SQL2 + ",J001910 = " & " " & KIJrs10 & ""
                    SQL2 = SQL2 + ",J001911 = " & " " & KIJrs11 & ""
                    SQL2 = SQL2 + ",J001912 = " & " " & KIJrs12 & ""
                    SQL2 = SQL2 + ",J001913 = " & " " & KIJrs13 & ""
                    SQL2 = SQL2 + ",J001914 = " & " " & KIJrs14 & ""
                    SQL2 = SQL2 + ",J001915 = " & " " & KIJrs15 & ""
                    SQL2 = SQL2 + ",J001916 = " & " " & KIJrs16 & ""
                    SQL2 = SQL2 + ",J001917 = " & " " & KIJrs17 & ""
                    SQL2 = SQL2 + ",J001918 = " & " " & KIJrs18 & ""
                    SQL2 = SQL2 + ",J001919 = " & " " & KIJrs19 & ""
                    SQL2 = SQL2 + ",J001920 = " & " " & KIJrs20 & ""


                    ' J0210 is written back as read from KIJr21; this same value is the divisor
                    ' for J0220 further on.
                    SQL2 = SQL2 + ",J0210 = " & " " & KIJr21 & ""
                    ' J0211 receives KIJsKs, the unrounded sum of the twenty J0011 values, for
                    ' example 350 when only 100 and 250 are non-zero.
                    SQL2 = SQL2 + ",J0211 = " & " " & KIJsKs & ""
                    ' J0217 adds the already rounded monthly figures and rounds the sum again with
                    ' 2, 0, so it totals the values stored in J001701–J001720 rather than the
                    ' exact products. For example, three items of 58.333... total exactly 175 from
                    ' the unrounded values, but here the total is built from their rounded forms
                    ' and can differ.
                    SQL2 = SQL2 + ",J0217 = " & " " & _common.Round(KIJr1 + KIJr2 + KIJr3 + KIJr4 + KIJr5 + KIJr6 + KIJr7 + KIJr8 + KIJr9 + KIJr10 + KIJr11 + KIJr12 + KIJr13 + KIJr14 + KIJr15 + KIJr16 + KIJr17 + KIJr18 + KIJr19 + KIJr20, 2, enmRoundType.ROUND_OFF) & ""
                    ' The sum is worked out before it is joined into the text because + binds
                    ' tighter than & in VB, and with every operand a Decimal the + here is
                    ' arithmetic. Under Option Strict Off, turning any operand into a string would
                    ' make + concatenate instead of add. Unlike J0217, this total is not passed
                    ' through _common.Round again.
                    SQL2 = SQL2 + ",J0219 = " & " " & KIJrs1 + KIJrs2 + KIJrs3 + KIJrs4 + KIJrs5 + KIJrs6 + KIJrs7 + KIJrs8 + KIJrs9 + KIJrs10 + KIJrs11 + KIJrs12 + KIJrs13 + KIJrs14 + KIJrs15 + KIJrs16 + KIJrs17 + KIJrs18 + KIJrs19 + KIJrs20 & ""
                    'KIJr21がゼロの時はゼロ除算を避けて0とする
                    SQL2 = SQL2 + ",J0220 = " & " " & If(KIJr21 = 0, 0, _common.Round(KIJsKs / KIJr21, 1, enmRoundType.ROUND_OFF)) & ""

                    '2018/10
                    SQL2 = SQL2 + " where PKSEQ = " & odrTEMP("tb1_PKSEQ") & ";"

                    '実行
                    Call _database.ExecuteSql(SQL2)

                End While
            End If
            ' This is reached only after every selected row has had its UPDATE executed.
            J04更 = True

        Catch ex As Exception
            ' The rethrow prefixes the message with the function name and keeps the original
            ' exception as InnerException.
            Throw New Exception("J04更 " & ex.Message, ex)
        Finally
            ' odrTEMP is still Nothing when ExecuteSql2 throws, hence the check. Otherwise the
            ' reader is disposed whether the loop finished or threw.
            If odrTEMP IsNot Nothing Then
                ' Dispose releases the reader. On success it runs after J04更 has been set to True.
                ' On failure it runs while the exception thrown from the Catch is leaving the
                ' function, so the reader is released on both paths.
                odrTEMP.Dispose()
            End If
        End Try


    End Function


End Class

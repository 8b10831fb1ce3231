' Recalculates the derived columns of each JISY092 row selected for the current fiscal year,
' prefecture and insurer scope, and writes them back one row at a time. The single function
' streams the rows through an ODBC data reader. For each row it takes related figures from
' JISY08F12C and a rate from 基礎率 through Refer2. It then computes net counts, capped amounts,
' section totals and grand totals in local variables and sends one UPDATE keyed by that row's
' PKSEQ. Where a 入力フラグ column is 0 the paired values are recomputed; otherwise the stored values
' are kept and written back as they are. The members FiscalYear, PrefectureNumber, InsurerNumber,
' _database and _common supply the selection keys, the database access and the rounding.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports System

Partial Public Class ClsKousinJ

    '-----------------------
    '  update J07013   
    '-----------------------
    Public Function J07013更(ByVal gikbn1 As Integer) As Boolean
        ' Declared outside the Try so the Finally block can dispose the reader whether the query,
        ' a conversion or an UPDATE fails; it stays Nothing until ExecuteSql2 returns.
        Dim rrJISY092 As OdbcDataReader = Nothing
        ' The function returns normally only through the True assignment after the loop, and every
        ' failure leaves through the Catch block as an exception, so this False is never what a
        ' caller receives.
        J07013更 = False
        Dim strSQL As String = ""

        ' Every column is aliased with a tb1_ prefix, and the loop reads the reader only through
        ' these aliases, so renaming an alias here needs the same change in every rrJISY092(...)
        ' lookup below.
        strSQL = "select "
        strSQL += " tb1.PKSEQ as tb1_PKSEQ"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.CHKKEY as tb1_CHKKEY"
        strSQL += ",tb1.J0001 as tb1_J0001"
        strSQL += ",tb1.J0011 as tb1_J0011"
        strSQL += ",tb1.J0012 as tb1_J0012"
        strSQL += ",tb1.J0013 as tb1_J0013"
        strSQL += ",tb1.J0014 as tb1_J0014"
        strSQL += ",tb1.J0015 as tb1_J0015"
        strSQL += ",tb1.J0016 as tb1_J0016"
        strSQL += ",tb1.J0017 as tb1_J0017"
        strSQL += ",tb1.J0018 as tb1_J0018"
        strSQL += ",tb1.J0019 as tb1_J0019"
        strSQL += ",tb1.J0021 as tb1_J0021"
        strSQL += ",tb1.J0022 as tb1_J0022"
        strSQL += ",tb1.J0023 as tb1_J0023"
        strSQL += ",tb1.J0024 as tb1_J0024"
        strSQL += ",tb1.J0025 as tb1_J0025"
        strSQL += ",tb1.J0026 as tb1_J0026"
        strSQL += ",tb1.J0027 as tb1_J0027"
        strSQL += ",tb1.J0028 as tb1_J0028"
        strSQL += ",tb1.J0029 as tb1_J0029"
        strSQL += ",tb1.J0031 as tb1_J0031"
        strSQL += ",tb1.J0032 as tb1_J0032"
        strSQL += ",tb1.J0033 as tb1_J0033"
        strSQL += ",tb1.J0034 as tb1_J0034"
        strSQL += ",tb1.J0035 as tb1_J0035"
        strSQL += ",tb1.J0036 as tb1_J0036"
        strSQL += ",tb1.J0037 as tb1_J0037"
        strSQL += ",tb1.J0038 as tb1_J0038"
        strSQL += ",tb1.J0039 as tb1_J0039"
        strSQL += ",tb1.J0041 as tb1_J0041"
        strSQL += ",tb1.J0042 as tb1_J0042"
        strSQL += ",tb1.J0043 as tb1_J0043"
        strSQL += ",tb1.J0044 as tb1_J0044"
        strSQL += ",tb1.J0045 as tb1_J0045"
        strSQL += ",tb1.J0046 as tb1_J0046"
        strSQL += ",tb1.J0047 as tb1_J0047"
        strSQL += ",tb1.J0048 as tb1_J0048"
        strSQL += ",tb1.J0049 as tb1_J0049"
        strSQL += ",tb1.J0051 as tb1_J0051"
        strSQL += ",tb1.J0052 as tb1_J0052"
        strSQL += ",tb1.J0053 as tb1_J0053"
        strSQL += ",tb1.J0054 as tb1_J0054"
        strSQL += ",tb1.J0055 as tb1_J0055"
        strSQL += ",tb1.J0056 as tb1_J0056"
        strSQL += ",tb1.J0057 as tb1_J0057"
        strSQL += ",tb1.J0058 as tb1_J0058"
        strSQL += ",tb1.J0059 as tb1_J0059"
        strSQL += ",tb1.J0061 as tb1_J0061"
        strSQL += ",tb1.J0062 as tb1_J0062"
        strSQL += ",tb1.J0071 as tb1_J0071"
        strSQL += ",tb1.J0072 as tb1_J0072"
        strSQL += ",tb1.J0073 as tb1_J0073"
        strSQL += ",tb1.J0075 as tb1_J0075"
        strSQL += ",tb1.J0076 as tb1_J0076"
        strSQL += ",tb1.J0078 as tb1_J0078"
        strSQL += ",tb1.J0079 as tb1_J0079"
        strSQL += ",tb1.J0081 as tb1_J0081"
        strSQL += ",tb1.J0082 as tb1_J0082"
        strSQL += ",tb1.J0083 as tb1_J0083"
        strSQL += ",tb1.J0085 as tb1_J0085"
        strSQL += ",tb1.J0086 as tb1_J0086"
        strSQL += ",tb1.J0088 as tb1_J0088"
        strSQL += ",tb1.J0089 as tb1_J0089"
        strSQL += ",tb1.J0091 as tb1_J0091"
        strSQL += ",tb1.J0092 as tb1_J0092"
        strSQL += ",tb1.J0093 as tb1_J0093"
        strSQL += ",tb1.J0095 as tb1_J0095"
        strSQL += ",tb1.J0096 as tb1_J0096"
        strSQL += ",tb1.J0098 as tb1_J0098"
        strSQL += ",tb1.J0099 as tb1_J0099"
        strSQL += ",tb1.J0101 as tb1_J0101"
        strSQL += ",tb1.J0102 as tb1_J0102"
        strSQL += ",tb1.J0103 as tb1_J0103"
        strSQL += ",tb1.J0105 as tb1_J0105"
        strSQL += ",tb1.J0106 as tb1_J0106"
        strSQL += ",tb1.J0108 as tb1_J0108"
        strSQL += ",tb1.J0109 as tb1_J0109"
        strSQL += ",tb1.J0111 as tb1_J0111"
        strSQL += ",tb1.J0112 as tb1_J0112"
        strSQL += ",tb1.J0113 as tb1_J0113"
        strSQL += ",tb1.J0115 as tb1_J0115"
        strSQL += ",tb1.J0116 as tb1_J0116"
        strSQL += ",tb1.J0118 as tb1_J0118"
        strSQL += ",tb1.J0119 as tb1_J0119"
        strSQL += ",tb1.J0121 as tb1_J0121"
        strSQL += ",tb1.J0122 as tb1_J0122"
        strSQL += ",tb1.J0131 as tb1_J0131"
        strSQL += ",tb1.J0132 as tb1_J0132"
        strSQL += ",tb1.J0133 as tb1_J0133"
        strSQL += ",tb1.J0134 as tb1_J0134"
        strSQL += ",tb1.J0135 as tb1_J0135"
        strSQL += ",tb1.J0136 as tb1_J0136"
        strSQL += ",tb1.J0137 as tb1_J0137"
        strSQL += ",tb1.J0138 as tb1_J0138"
        strSQL += ",tb1.J0139 as tb1_J0139"
        strSQL += ",tb1.J0141 as tb1_J0141"
        strSQL += ",tb1.J0142 as tb1_J0142"
        strSQL += ",tb1.J0143 as tb1_J0143"
        strSQL += ",tb1.J0144 as tb1_J0144"
        strSQL += ",tb1.J0145 as tb1_J0145"
        strSQL += ",tb1.J0146 as tb1_J0146"
        strSQL += ",tb1.J0147 as tb1_J0147"
        strSQL += ",tb1.J0148 as tb1_J0148"
        strSQL += ",tb1.J0149 as tb1_J0149"
        strSQL += ",tb1.J0151 as tb1_J0151"
        strSQL += ",tb1.J0152 as tb1_J0152"
        strSQL += ",tb1.J0161 as tb1_J0161"
        strSQL += ",tb1.J0162 as tb1_J0162"
        strSQL += ",tb1.J0163 as tb1_J0163"
        strSQL += ",tb1.J0165 as tb1_J0165"
        strSQL += ",tb1.J0166 as tb1_J0166"
        strSQL += ",tb1.J0167 as tb1_J0167"
        strSQL += ",tb1.J0168 as tb1_J0168"
        strSQL += ",tb1.J0169 as tb1_J0169"
        strSQL += ",tb1.J0171 as tb1_J0171"
        strSQL += ",tb1.J0172 as tb1_J0172"
        strSQL += ",tb1.J0173 as tb1_J0173"
        strSQL += ",tb1.J0175 as tb1_J0175"
        strSQL += ",tb1.J0176 as tb1_J0176"
        strSQL += ",tb1.J0177 as tb1_J0177"
        strSQL += ",tb1.J0178 as tb1_J0178"
        strSQL += ",tb1.J0179 as tb1_J0179"
        strSQL += ",tb1.J0181 as tb1_J0181"
        strSQL += ",tb1.J0182 as tb1_J0182"
        strSQL += ",tb1.J0191 as tb1_J0191"
        strSQL += ",tb1.J0192 as tb1_J0192"
        strSQL += ",tb1.J0193 as tb1_J0193"
        ' The ten input flags each govern one pair of derived columns: 01 governs J0018/J0019, 02
        ' governs J0038/J0039, 03 governs J0058/J0059, 04 governs J0078/J0079, 05 governs
        ' J0098/J0099, 06 governs J0118/J0119, 07 governs J0138/J0139, 08 governs J0148/J0149, 09
        ' governs J0168/J0169, and 10 governs J0178/J0179.
        strSQL += ",tb1.入力フラグ01 as tb1_入力フラグ01"
        strSQL += ",tb1.入力フラグ02 as tb1_入力フラグ02"
        strSQL += ",tb1.入力フラグ03 as tb1_入力フラグ03"
        strSQL += ",tb1.入力フラグ04 as tb1_入力フラグ04"
        strSQL += ",tb1.入力フラグ05 as tb1_入力フラグ05"
        strSQL += ",tb1.入力フラグ06 as tb1_入力フラグ06"
        strSQL += ",tb1.入力フラグ07 as tb1_入力フラグ07"
        strSQL += ",tb1.入力フラグ08 as tb1_入力フラグ08"
        strSQL += ",tb1.入力フラグ09 as tb1_入力フラグ09"
        strSQL += ",tb1.入力フラグ10 as tb1_入力フラグ10"

        strSQL += " from JISY092 as tb1"
        ' NENDO is compared with FiscalYear as a quoted literal and TCD with PrefectureNumber as
        ' an unquoted number, and both values are concatenated into the SQL text rather than
        ' passed as parameters.
        strSQL += "  where tb1.NENDO =  '" & FiscalYear & "' "
        strSQL += " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        ' gikbn1 selects the insurer scope inside the SQL itself. With 0, only the row for
        ' InsurerNumber matches. With 1, every insurer whose 保険者マスタ row for the same TCD and HCD
        ' has SEL = 1 matches. Any other value makes both branches false, so no rows are read and
        ' the function returns True without updating anything.
        strSQL += " and  ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and   " & gikbn1.ToString & " = 0"
        ' The scalar subquery is correlated on the outer row's TCD and HCD. The closing HCD range
        ' sits outside both branches, so HCD values outside 1 to 299 (001 is a numeric literal)
        ' are never selected, even when InsurerNumber names one of them.
        strSQL += ") or ( (select SEL from 保険者マスタ where " & " TCD = tb1.TCD " & " and " & " HCD = tb1.HCD) " & " = 1 " & " and   " & gikbn1.ToString & "= 1))" & " and " & " tb1.HCD between 001 and 299 "

        Try

            ' ExecuteSql2 returns the reader that the loop streams through, and each UPDATE below
            ' runs through _database.ExecuteSql while this reader is still open.
            rrJISY092 = _database.ExecuteSql2(strSQL)

            ' With no matching rows the loop is skipped and the function still reports success.
            If rrJISY092.HasRows = True Then

                ' Each iteration computes every value for one row and sends that row's UPDATE
                ' before the next Read, so no calculated value carries over from one row to the
                ' next.
                While rrJISY092.Read = True

                    'データがある場合
                    Dim wNendo As Date = rrJISY092("tb1_NENDO")                         '--  年度           
                    ' With Option Strict Off each column value is converted to Decimal implicitly.
                    ' A NULL (DBNull) in any column read this way raises an InvalidCastException,
                    ' which the Catch block wraps, and processing stops at that row.
                    Dim wJ0011 As Decimal = rrJISY092("tb1_J0011")                      '--  年度集計　計　件　数        
                    Dim wJ0012 As Decimal = rrJISY092("tb1_J0012")                      '--  年度集計　計　金　額        
                    Dim wJ0015 As Decimal = rrJISY092("tb1_J0015")                      '--  年度集計　計　過　年　度　件　数    
                    Dim wJ0016 As Decimal = rrJISY092("tb1_J0016")                      '--  年度集計　計　過　年　度　金　額    
                    Dim wJ0017 As Decimal = rrJISY092("tb1_J0017")                      '--  年度集計　計　再　審　査　金　額    
                    ' Each Refer2 call reads one column of JISY08F12C for the same NENDO, TCD and
                    ' HCD as the current row, with the key built as a WHERE fragment from the
                    ' reader values. The J1508/J1509 pair here and the 2508, 3508 and 4508 pairs
                    ' below are kept in variables because they feed both the section totals and
                    ' the J0028/J0029, J0048/J0049, J0088/J0089 and J0108/J0109 columns.
                    Dim wJ1508 As Decimal = Refer2("JISY08F12C", "J1508", "NENDO = '" & _
                         rrJISY092("tb1_NENDO") & "'" & " And " & _
                         "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                         "HCD" & " = " & rrJISY092("tb1_HCD"), "")                       '--  損益計算書　①　入院外　過年度
                    Dim wJ1509 As Decimal = Refer2("JISY08F12C", "J1509", "NENDO = '" & _
                         rrJISY092("tb1_NENDO") & "'" & " And " & _
                         "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                         "HCD" & " = " & rrJISY092("tb1_HCD"), "")                       '--  損益計算書　①　入院外　当年度
                    Dim wJ0031 As Decimal = rrJISY092("tb1_J0031")                      '--  年度集計　国　　　　　　　　件　数        
                    Dim wJ0032 As Decimal = rrJISY092("tb1_J0032")                      '--  年度集計　国　　　　　　　　金　額        
                    Dim wJ0034 As Decimal = rrJISY092("tb1_J0034")                      '--  年度集計　国　過　年　度　件　数    
                    Dim wJ0035 As Decimal = rrJISY092("tb1_J0035")                      '--  年度集計　国　過　年　度　金　額    
                    Dim wJ0036 As Decimal = rrJISY092("tb1_J0036")                      '--  年度集計　国　　　　再　審　査         
                    Dim wJ0037 As Decimal = rrJISY092("tb1_J0037")                      '--  年度集計　国　再　　　　　　　審　査    
                    Dim wJ2508 As Decimal = Refer2("JISY08F12C", "J2508", "NENDO = '" & _
                         rrJISY092("tb1_NENDO") & "'" & " And " & _
                         "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                         "HCD" & " = " & rrJISY092("tb1_HCD"), "")                       '--  損益計算書　②　入院外　過年度
                    Dim wJ2509 As Decimal = Refer2("JISY08F12C", "J2509", "NENDO = '" & _
                         rrJISY092("tb1_NENDO") & "'" & " And " & _
                         "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                         "HCD" & " = " & rrJISY092("tb1_HCD"), "")                       '--  損益計算書　②　入院外　当年度
                    Dim wJ0051 As Decimal = rrJISY092("tb1_J0051")                      '--  年度集計　保　　　　　　　　件　数        
                    Dim wJ0052 As Decimal = rrJISY092("tb1_J0052")                      '--  年度集計　保　　　　　　　　金　額        
                    Dim wJ0054 As Decimal = rrJISY092("tb1_J0054")                      '--  年度集計　保　過　年　度　件　数    
                    Dim wJ0055 As Decimal = rrJISY092("tb1_J0055")                      '--  年度集計　保　過　年　度　金　額    
                    Dim wJ0056 As Decimal = rrJISY092("tb1_J0056")                      '--  年度集計　保　　　　　再　審　査        
                    Dim wJ0057 As Decimal = rrJISY092("tb1_J0057")                      '--  年度集計　保　再　　　　　　　審　査    
                    Dim wJ0071 As Decimal = rrJISY092("tb1_J0071")                      '--  年度集計　計　　　　　　　　件　数        
                    Dim wJ0072 As Decimal = rrJISY092("tb1_J0072")                      '--  年度集計　計　　　　　　　　金　額        
                    Dim wJ0075 As Decimal = rrJISY092("tb1_J0075")                      '--  年度集計　計　過　年　度　件　数    
                    Dim wJ0076 As Decimal = rrJISY092("tb1_J0076")                      '--  年度集計　計　過　年　度　金　額    
                    Dim wJ3508 As Decimal = Refer2("JISY08F12C", "J3508", "NENDO = '" & _
                         rrJISY092("tb1_NENDO") & "'" & " And " & _
                         "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                         "HCD" & " = " & rrJISY092("tb1_HCD"), "")                       '--  損益計算書　③　結核外　過年度
                    Dim wJ3509 As Decimal = Refer2("JISY08F12C", "J3509", "NENDO = '" & _
                         rrJISY092("tb1_NENDO") & "'" & " And " & _
                         "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                         "HCD" & " = " & rrJISY092("tb1_HCD"), "")                       '--  損益計算書　③　結核外　当年度
                    Dim wJ0091 As Decimal = rrJISY092("tb1_J0091")                      '--  年度集計　計　　　　　　　　件　数        
                    Dim wJ0092 As Decimal = rrJISY092("tb1_J0092")                      '--  年度集計　計　　　　　　　　金　額        
                    Dim wJ0095 As Decimal = rrJISY092("tb1_J0095")                      '--  年度集計　計　過　年　度　件　数    
                    Dim wJ0096 As Decimal = rrJISY092("tb1_J0096")                      '--  年度集計　計　過　年　度　金　額    
                    Dim wJ4508 As Decimal = Refer2("JISY08F12C", "J4508", "NENDO = '" & _
                         rrJISY092("tb1_NENDO") & "'" & " And " & _
                         "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                         "HCD" & " = " & rrJISY092("tb1_HCD"), "")                       '--  損益計算書　④　医　　　　　　　科　過年度
                    Dim wJ4509 As Decimal = Refer2("JISY08F12C", "J4509", "NENDO = '" & _
                         rrJISY092("tb1_NENDO") & "'" & " And " & _
                         "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                         "HCD" & " = " & rrJISY092("tb1_HCD"), "")                       '--  損益計算書　④　医　　　　　　　科　当年度
                    Dim wJ0111 As Decimal = rrJISY092("tb1_J0111")                      '--  年度集計　患　　　　　　　　件　数        
                    Dim wJ0112 As Decimal = rrJISY092("tb1_J0112")                      '--  年度集計　患　　　　　　　　金　額        
                    Dim wJ0115 As Decimal = rrJISY092("tb1_J0115")                      '--  年度集計　患　過　年　度　件　数    
                    Dim wJ0116 As Decimal = rrJISY092("tb1_J0116")                      '--  年度集計　患　過　年　度　金　額    
                    Dim wJ0131 As Decimal = rrJISY092("tb1_J0131")                      '--  年度集計　業　　　　　　　　件　数        
                    Dim wJ0132 As Decimal = rrJISY092("tb1_J0132")                      '--  年度集計　業　　　　　　　　金　額        
                    Dim wJ0134 As Decimal = rrJISY092("tb1_J0134")                      '--  年度集計　業　過　年　度　件　数    
                    Dim wJ0135 As Decimal = rrJISY092("tb1_J0135")                      '--  年度集計　業　過　年　度　金　額    
                    Dim wJ0136 As Decimal = rrJISY092("tb1_J0136")                      '--  年度集計　業　　　　　再　審　査        
                    Dim wJ0141 As Decimal = rrJISY092("tb1_J0141")                      '--  年度集計　職　　　　　　　　件　数        
                    Dim wJ0142 As Decimal = rrJISY092("tb1_J0142")                      '--  年度集計　職　　　　　　　　金　額        
                    Dim wJ0145 As Decimal = rrJISY092("tb1_J0145")                      '--  年度集計　職　過　年　度　件　数    
                    Dim wJ0146 As Decimal = rrJISY092("tb1_J0146")                      '--  年度集計　職　過　年　度　金　額    
                    Dim wJ0147 As Decimal = rrJISY092("tb1_J0147")                      '--  年度集計　職　　　　　再　審　査        
                    Dim wJ0161 As Decimal = rrJISY092("tb1_J0161")                      '--  年度集計　計　　　　　　　　件　数        
                    Dim wJ0162 As Decimal = rrJISY092("tb1_J0162")                      '--  年度集計　計　　　　　　　　金　額        
                    Dim wJ0165 As Decimal = rrJISY092("tb1_J0165")                      '--  年度集計　計　過　年　度　件　数    
                    Dim wJ0166 As Decimal = rrJISY092("tb1_J0166")                      '--  年度集計　計　過　年　度　金　額    
                    Dim wJ0171 As Decimal = rrJISY092("tb1_J0171")                      '--  年度集計　計　　　　　　　　件　数        
                    Dim wJ0172 As Decimal = rrJISY092("tb1_J0172")                      '--  年度集計　計　　　　　　　　金　額        
                    Dim wJ0175 As Decimal = rrJISY092("tb1_J0175")                      '--  年度集計　計　過　年　度　件　数    
                    Dim wJ0176 As Decimal = rrJISY092("tb1_J0176")                      '--  年度集計　計　過　年　度　金　額    
                    Dim wJ0177 As Decimal = rrJISY092("tb1_J0177")                      '--  年度集計　計　再　審　査　金　額    
                    ' The rate comes from the 基礎率 row whose 年度 matches this row's NENDO and whose
                    ' 区分コード is 09. wNendo is a Date, so its text in the WHERE clause comes from
                    ' VB's implicit Date-to-String conversion. The rate is written to J0001 and is
                    ' used in the J0139 and J0169 formulas.
                    Dim w率 As Decimal = Refer2("基礎率", "率", "年度 = " & _
                                                "'" & wNendo & "'" & " And " & _
                                                "区分コード = 09", "")                  '--  率    

                    ' When 入力フラグ01 is 0, the net count J0018 is recomputed as the total J0011 less
                    ' the past-year count J0015; otherwise the stored J0018 is kept. Whichever
                    ' value is chosen is the one that flows into the totals, and the same rule
                    ' repeats for every flag below.
                    Dim wJ0018 As Decimal = If(rrJISY092("tb1_入力フラグ01") = 0, _
                                     wJ0011 - wJ0015, _
                                     rrJISY092("tb1_J0018"))
                    ' The recomputed J0019 adds the re-examination amount J0017 to the amount
                    ' J0012, so J0012 = 50,000 and J0017 = 1,200 give 51,200.
                    Dim wJ0019 As Decimal = If(rrJISY092("tb1_入力フラグ01") = 0, _
                                     wJ0012 + wJ0017, _
                                     rrJISY092("tb1_J0019"))
                    Dim wJ0038 As Decimal = If(rrJISY092("tb1_入力フラグ02") = 0, _
                                     wJ0031 - wJ0035, _
                                     rrJISY092("tb1_J0038"))
                    ' The capped amount takes 70 percent of the net value J0038, rounded down to a
                    ' whole number, then subtracts J0034 and adds J0037. For example, J0038 =
                    ' 1,234 gives 1,234 × 7 / 10 = 863.8, rounded down to 863; with J0034 = 20 and
                    ' J0037 = 5 the result is 863 − 20 + 5 = 848.
                    Dim wJ0039 As Decimal = If(rrJISY092("tb1_入力フラグ02") = 0, _
                                     _common.Round(wJ0038 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - wJ0034 + wJ0037, _
                                     rrJISY092("tb1_J0039"))
                    Dim wJ0058 As Decimal = If(rrJISY092("tb1_入力フラグ03") = 0, _
                                     wJ0051 - wJ0055, _
                                     rrJISY092("tb1_J0058"))
                    ' The 入力フラグ03 group uses the same 70 percent round-down on J0058, then
                    ' subtracts J0054 and adds J0057.
                    Dim wJ0059 As Decimal = If(rrJISY092("tb1_入力フラグ03") = 0, _
                                     _common.Round(wJ0058 * 7 / 10, 0, enmRoundType.ROUND_DOWN) - wJ0054 + wJ0057, _
                                     rrJISY092("tb1_J0059"))
                    '総計　被　保　険　者　数　計
                    Dim wJ0061 As Decimal = wJ0018 + wJ1508 + wJ0038 + wJ2508 + wJ0058
                    '総計　総　費　用　制　限　計
                    Dim wJ0062 As Decimal = wJ0019 + wJ1509 + wJ0039 + wJ2509 + wJ0059
                    ' Flags 04 to 06 use the same count rule, here J0071 − J0075. Their amount
                    ' columns J0079, J0099 and J0119 copy J0072, J0092 and J0112 with no rounding
                    ' or adjustment. These values, together with the J3508/J4508 and J3509/J4509
                    ' lookups, form wJ0121 and wJ0122.
                    Dim wJ0078 As Decimal = If(rrJISY092("tb1_入力フラグ04") = 0, _
                                     wJ0071 - wJ0075, _
                                     rrJISY092("tb1_J0078"))
                    Dim wJ0079 As Decimal = If(rrJISY092("tb1_入力フラグ04") = 0, _
                                     wJ0072, _
                                     rrJISY092("tb1_J0079"))
                    Dim wJ0098 As Decimal = If(rrJISY092("tb1_入力フラグ05") = 0, _
                                     wJ0091 - wJ0095, _
                                     rrJISY092("tb1_J0098"))
                    Dim wJ0099 As Decimal = If(rrJISY092("tb1_入力フラグ05") = 0, _
                                     wJ0092, _
                                     rrJISY092("tb1_J0099"))
                    ' The 入力フラグ06 pair comes from the J0111 group: J0118 is J0111 − J0115, and
                    ' J0119 copies J0112 unchanged.
                    Dim wJ0118 As Decimal = If(rrJISY092("tb1_入力フラグ06") = 0, _
                                     wJ0111 - wJ0115, _
                                     rrJISY092("tb1_J0118"))
                    Dim wJ0119 As Decimal = If(rrJISY092("tb1_入力フラグ06") = 0, _
                                     wJ0112, _
                                     rrJISY092("tb1_J0119"))
                    '総計　被　保　険　者　数　計
                    Dim wJ0121 As Decimal = wJ0078 + wJ3508 + wJ0098 + wJ4508 + wJ0118
                    '総計　総　費　用　制　限　計
                    Dim wJ0122 As Decimal = wJ0079 + wJ3509 + wJ0099 + wJ4509 + wJ0119
                    ' The 入力フラグ07 net value J0138 is J0131 − J0135 and is kept from the row when
                    ' the flag is non-zero.
                    Dim wJ0138 As Decimal = If(rrJISY092("tb1_入力フラグ07") = 0, _
                                         wJ0131 - wJ0135, _
                                         rrJISY092("tb1_J0138"))
                    ' The two parts are rounded down separately before they are combined. With
                    ' J0138 = 1,005 and a rate of 0.15, the 70 percent part is 703.5, giving 703,
                    ' and the rate part is 150.75, giving 150. Both parts are computed even when
                    ' the flag keeps the stored J0139.
                    Dim wJ0139_1 As Decimal = _common.Round(wJ0138 * 7 / 10, 0, enmRoundType.ROUND_DOWN)
                    Dim wJ0139_2 As Decimal = _common.Round(wJ0138 * w率, 0, enmRoundType.ROUND_DOWN)
                    ' The recomputed J0139 is the 70 percent part minus J0134 plus the rate part;
                    ' with J0134 = 3 in the example above, that is 703 − 3 + 150 = 850.
                    Dim wJ0139 As Decimal = If(rrJISY092("tb1_入力フラグ07") = 0, _
                                         wJ0139_1 - wJ0134 + wJ0139_2, _
                                         rrJISY092("tb1_J0139"))
                    Dim wJ0148 As Decimal = If(rrJISY092("tb1_入力フラグ08") = 0, _
                                         wJ0141 - wJ0145, _
                                         rrJISY092("tb1_J0148"))
                    ' J0149 adds the re-examination figure J0147 to J0142, the same shape as
                    ' J0019.
                    Dim wJ0149 As Decimal = If(rrJISY092("tb1_入力フラグ08") = 0, _
                                         wJ0142 + wJ0147, _
                                         rrJISY092("tb1_J0149"))

                    '総計　被　保　険　者　数　計
                    Dim wJ0151 As Decimal = wJ0138 + wJ0148
                    '総計　総　費　用　制　限　計
                    Dim wJ0152 As Decimal = wJ0139 + wJ0149
                    Dim wJ0168 As Decimal = If(rrJISY092("tb1_入力フラグ09") = 0, _
                                         wJ0161 - wJ0165, _
                                         rrJISY092("tb1_J0168"))
                    ' Unlike J0139, the 70 percent factor and the rate are added before a single
                    ' round-down, so the results can differ by one: J0168 = 1,005 with a rate of
                    ' 0.15 gives 1,005 × 0.85 = 854.25, which rounds down to 854 rather than 853.
                    ' Because 7 / 10 is Double division in VB, the combined factor and the product
                    ' are Double rather than Decimal.
                    Dim wJ0169 As Decimal = If(rrJISY092("tb1_入力フラグ09") = 0, _
                                         _common.Round((wJ0168 * (7 / 10 + w率)), 0, enmRoundType.ROUND_DOWN), _
                                         rrJISY092("tb1_J0169"))

                    ' The 入力フラグ10 pair uses J0178 = J0171 − J0175 and J0179 = J0172 + J0177.
                    Dim wJ0178 As Decimal = If(rrJISY092("tb1_入力フラグ10") = 0, _
                                         wJ0171 - wJ0175, _
                                         rrJISY092("tb1_J0178"))
                    Dim wJ0179 As Decimal = If(rrJISY092("tb1_入力フラグ10") = 0, _
                                         wJ0172 + wJ0177, _
                                         rrJISY092("tb1_J0179"))
                    '総計　被　保　険　者　数　計
                    Dim wJ0181 As Decimal = wJ0168 + wJ0178
                    '総計　総　費　用　制　限　計
                    Dim wJ0182 As Decimal = wJ0169 + wJ0179
                    '総　計　総　　　　　　計　件　数
                    Dim wJ0191 As Decimal = wJ0061 + wJ0121 + wJ0151 + wJ0181
                    '総　計　総　　　　　　計　金　額
                    Dim wJ0192 As Decimal = wJ0062 + wJ0122 + wJ0152 + wJ0182
                    '------------------------------------------------------------------------

                    strSQL = "UPDATE JISY092 SET "
                    ' Each SET value is appended as text. In VB the arithmetic operators bind
                    ' tighter than &, so expressions such as the J0013 line below are evaluated as
                    ' numbers first: J0011 = 10, J0012 = 3, J0015 = 2 and J0016 = 1 give J0013 =
                    ' 4.
                    strSQL += " J0001 =  " & w率
                    strSQL += ",J0013 =  " & wJ0011 - wJ0012 - wJ0015 - wJ0016
                    strSQL += ",J0018 =  " & wJ0018
                    strSQL += ",J0019 =  " & wJ0019
                    ' The JISY08F12C values for J0021 to J0027 go straight into the SQL text
                    ' without a Decimal conversion, each through its own Refer2 query on the same
                    ' row key. Section 1 maps J1501, J1502, J1503, J1311, J1504, J1505 and J1506
                    ' to J0021 through J0027 in that order.
                    strSQL += ",J0021 =  " & Refer2("JISY08F12C", "J1501", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    '--  損益計算書　①　入院外　過年度
                    strSQL += ",J0022 =  " & Refer2("JISY08F12C", "J1502", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    '--  損益計算書　①　入院外　当年度
                    strSQL += ",J0023 =  " & Refer2("JISY08F12C", "J1503", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    '--  損益計算書　①　入院外　小　　　　　計        - 当年度
                    strSQL += ",J0024 =  " & Refer2("JISY08F12C", "J1311", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    '--  損益計算書　①　入院外　　　　減　　　　　額        - 当年度
                    strSQL += ",J0025 =  " & Refer2("JISY08F12C", "J1504", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    '--  損益計算書　①　入院外　　　　再　審　査         - 当年度
                    strSQL += ",J0026 =  " & Refer2("JISY08F12C", "J1505", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    strSQL += ",J0027 =  " & Refer2("JISY08F12C", "J1506", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    '--  損益計算書　①　入院外　計　　　　　　　　- 当年度
                    strSQL += ",J0028 =  " & wJ1508
                    '--  損益計算書　①　入院外　過年度
                    strSQL += ",J0029 =  " & wJ1509
                    '--  損益計算書　①　入院外　当年度
                    strSQL += ",J0033 =  " & wJ0031 - wJ0032 - wJ0035 - wJ0036
                    ' J0038 and J0039 are written with whichever value the 入力フラグ02 rule chose, so
                    ' a row with a non-zero flag has its stored values rewritten unchanged; the
                    ' other flag pairs below behave the same way.
                    strSQL += ",J0038 =  " & wJ0038
                    strSQL += ",J0039 =  " & wJ0039
                    ' Section 2 mirrors section 1, with J2501 to J2506 and J2311 of JISY08F12C
                    ' feeding J0041 to J0047.
                    strSQL += ",J0041 =  " & Refer2("JISY08F12C", "J2501", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    '--  損益計算書　②　入院外　過年度 年度
                    strSQL += ",J0042 =  " & Refer2("JISY08F12C", "J2502", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    strSQL += ",J0043 =  " & Refer2("JISY08F12C", "J2503", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    '--  損益計算書　②　入院外　小　　　　　計        - 当年度
                    strSQL += ",J0044 =  " & Refer2("JISY08F12C", "J2311", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    '--  損益計算書　②　入院外　　　　減　　　　　額        - 当年度
                    strSQL += ",J0045 =  " & Refer2("JISY08F12C", "J2504", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    '--  損益計算書　②　入院外　　　　再　審　査         - 当年度
                    strSQL += ",J0046 =  " & Refer2("JISY08F12C", "J2505", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    strSQL += ",J0047 =  " & Refer2("JISY08F12C", "J2506", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    '--  損益計算書　②　入院外　計　　　　　　　　- 当年度
                    strSQL += ",J0048 =  " & wJ2508
                    '--  損益計算書　②　入院外　過年度
                    strSQL += ",J0049 =  " & wJ2509
                    '--  損益計算書　②　入院外　当年度
                    strSQL += ",J0053 =  " & wJ0051 - wJ0052 - wJ0055 - wJ0056
                    strSQL += ",J0058 =  " & wJ0058
                    ' The J0061 and J0062 lines that follow repeat the wJ0061 and wJ0062 sums
                    ' instead of using those variables, while J0191 and J0192 use the variables. A
                    ' change to either formula has to be made in both places for the stored totals
                    ' to agree.
                    strSQL += ",J0059 =  " & wJ0059
                    '総計　被　保　険　者　数　計　　　　　　　　　　　　 過年度
                    strSQL += ",J0061 =  " & wJ0018 + wJ1508 + wJ0038 + wJ2508 + wJ0058
                    '総計　被　保　険　者　数　計　　　　　　　　　　　　 当年度
                    strSQL += ",J0062 =  " & wJ0019 + wJ1509 + wJ0039 + wJ2509 + wJ0059
                    ' J0073 subtracts the amount and both past-year columns from the count, the
                    ' same shape used for J0013, J0033, J0053, J0093, J0113, J0133, J0143, J0163
                    ' and J0173.
                    strSQL += ",J0073 =  " & wJ0071 - wJ0072 - wJ0075 - wJ0076
                    strSQL += ",J0078 =  " & wJ0078
                    strSQL += ",J0079 =  " & wJ0079
                    ' Section 3 takes J3501 to J3505 from JISY08F12C for J0081, J0082, J0083,
                    ' J0085 and J0086, each through a separate Refer2 query.
                    strSQL += ",J0081 =  " & Refer2("JISY08F12C", "J3501", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    '--  損益計算書　③　結核外　過年度 年度
                    strSQL += ",J0082 =  " & Refer2("JISY08F12C", "J3502", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    strSQL += ",J0083 =  " & Refer2("JISY08F12C", "J3503", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    '--  損益計算書　③　結核外　小　　　　　計        - 当年度
                    strSQL += ",J0085 =  " & Refer2("JISY08F12C", "J3504", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    '--  損益計算書　③　結核外　　　　減　　　　　額        - 当年度
                    strSQL += ",J0086 =  " & Refer2("JISY08F12C", "J3505", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    ' wJ3508 and wJ3509 are the same values that feed wJ0121 and wJ0122, so these
                    ' columns and the section total stay consistent.
                    strSQL += ",J0088 =  " & wJ3508
                    '--  損益計算書　③　結核外　過年度
                    strSQL += ",J0089 =  " & wJ3509
                    '--  損益計算書　③　結核外　当年度
                    strSQL += ",J0093 =  " & wJ0091 - wJ0092 - wJ0095 - wJ0096
                    strSQL += ",J0098 =  " & wJ0098
                    strSQL += ",J0099 =  " & wJ0099
                    ' Section 4 takes J4501 to J4505 for J0101, J0102, J0103, J0105 and J0106, and
                    ' its stored pair J0108/J0109 reuses wJ4508 and wJ4509.
                    strSQL += ",J0101 =  " & Refer2("JISY08F12C", "J4501", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    '--  損益計算書　④　医　　　　　　　科 過年度
                    strSQL += ",J0102 =  " & Refer2("JISY08F12C", "J4502", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    strSQL += ",J0103 =  " & Refer2("JISY08F12C", "J4503", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    strSQL += ",J0105 =  " & Refer2("JISY08F12C", "J4504", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    '--  損益計算書　④　医　　　　　　　科 過年度
                    strSQL += ",J0106 =  " & Refer2("JISY08F12C", "J4505", "NENDO = '" & _
                                 rrJISY092("tb1_NENDO") & "'" & " And " & _
                                 "TCD" & " = " & rrJISY092("tb1_TCD") & " And " & _
                                 "HCD" & " = " & rrJISY092("tb1_HCD"), "")
                    strSQL += ",J0108 =  " & wJ4508
                    '--  損益計算書　④　医　　　　　　　科 過年度
                    strSQL += ",J0109 =  " & wJ4509
                    '--  損益計算書　④　医　　　　　　　科 当年度
                    strSQL += ",J0113 =  " & wJ0111 - wJ0112 - wJ0115 - wJ0116
                    strSQL += ",J0118 =  " & wJ0118
                    ' The J0121 and J0122 lines below likewise repeat the wJ0121 and wJ0122 sums,
                    ' so they must change together with those variables.
                    strSQL += ",J0119 =  " & wJ0119
                    '総計　被　保　険　者　数　計　　　　　　　　　過年度
                    strSQL += ",J0121 =  " & wJ0078 + wJ3508 + wJ0098 + wJ4508 + wJ0118
                    '総計　被　保　険　者　数　計　　　　　　　　　当年度
                    strSQL += ",J0122 =  " & wJ0079 + wJ3509 + wJ0099 + wJ4509 + wJ0119
                    strSQL += ",J0133 =  " & wJ0131 - wJ0132 - wJ0135 - wJ0136
                    strSQL += ",J0138 =  " & wJ0138
                    strSQL += ",J0139 =  " & wJ0139
                    strSQL += ",J0143 =  " & wJ0141 - wJ0142 - wJ0145 - wJ0146
                    strSQL += ",J0148 =  " & wJ0148
                    ' J0151 and J0152 are the two-group totals for the 07 and 08 pairs and match
                    ' wJ0151 and wJ0152.
                    strSQL += ",J0149 =  " & wJ0149
                    '総計　被　保　険　者　数　計　　　　　　　　　過年度
                    strSQL += ",J0151 =  " & wJ0138 + wJ0148
                    '総計　被　保　険　者　数　計　　　　　　　　　当年度
                    strSQL += ",J0152 =  " & wJ0139 + wJ0149
                    strSQL += ",J0163 =  " & wJ0161 - wJ0162 - wJ0165 - wJ0166
                    strSQL += ",J0168 =  " & wJ0168
                    strSQL += ",J0169 =  " & wJ0169
                    '--  総計　任　意　給　付　費　計　　　　　　　　過年度
                    strSQL += ",J0173 =  " & wJ0171 - wJ0172 - wJ0175 - wJ0176
                    '--  総計　任　意　給　付　費　計　　　　　　　　当年度
                    strSQL += ",J0178 =  " & wJ0178
                    ' J0181 and J0182 combine the 09 and 10 pairs, and J0191 and J0192 sum the
                    ' four section totals. J0193 is J0192 / J0191 rounded to 8 decimal places with
                    ' ROUND_OFF, and it is set to 0 when J0191 is 0 to avoid a Decimal division by
                    ' zero; for example, 1,000,000 / 3 gives 333333.33333333.
                    strSQL += ",J0179 =  " & wJ0179
                    '総計　被　保　険　者　数　計　　　　　　　　　過年度
                    strSQL += ",J0181 =  " & wJ0168 + wJ0178
                    '総計　被　保　険　者　数　計　　　　　　　　　当年度
                    strSQL += ",J0182 =  " & wJ0169 + wJ0179
                    '総　計　総　　　　　　計　件　数
                    strSQL += ",J0191 =  " & wJ0061 + wJ0121 + wJ0151 + wJ0181
                    '総　計　総　　　　　　計　金　額
                    strSQL += ",J0192 =  " & wJ0062 + wJ0122 + wJ0152 + wJ0182
                    '--  総　計　総　　費　用　額　制　限　後
                    strSQL += ",J0193 =  " & If(wJ0191 = 0, 0, _common.Round(wJ0192 / wJ0191, 8, enmRoundType.ROUND_OFF))
                    ' The UPDATE targets only the row just read, identified by the PKSEQ taken
                    ' from the reader.
                    strSQL += " where PKSEQ = " & rrJISY092("tb1_PKSEQ") & ";"

                    ' Each row's UPDATE runs as soon as it is built; if a later row fails, this
                    ' method does nothing to undo the UPDATEs already run for earlier rows.
                    _database.ExecuteSql(strSQL)

                End While

            End If

            ' This line is reached only after every selected row has been updated, or straight
            ' away when no rows matched.
            J07013更 = True                 'OK !

        Catch ex As Exception
            ' The exception is rethrown with the method name prepended to the message and the
            ' original kept as InnerException. The Finally block still runs before the exception
            ' leaves the method.
            Throw New Exception("J07013更 " & ex.Message, ex)

        Finally
            ' The reader is disposed on success and failure alike; the Nothing check covers a
            ' failure in ExecuteSql2 before any reader was assigned.
            If rrJISY092 IsNot Nothing Then
                rrJISY092.Dispose()
            End If
        End Try

    End Function


End Class

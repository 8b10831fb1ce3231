' Recomputes summary totals in JISY07031 rows for the class's FiscalYear and PrefectureNumber,
' either for one insurer or for every insurer whose 保険者マスタ row has SEL = 1. One SELECT streams the
' candidate rows through an ODBC reader. For each row the method fetches J2021 and J2031 from
' JISY07011 and JISY07021 through Refer2, sums several seven-column groups, and issues one UPDATE
' keyed on PKSEQ. Most columns in that UPDATE are written back with the values just read, while
' J2021, J2031 and seven of the J22xx columns get new values. Errors are wrapped with the method
' name and rethrown, and the reader is disposed in Finally.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ

#Region "J06032更51(基幹集計進捗状況更新(全体)①) ← J0603更新51"
    ''' <summary>
    ''' gikbn1 picks the scope. 0 limits the update to the row or rows whose HCD equals
    ''' InsurerNumber. 1 takes every insurer whose master row has SEL = 1. Any other value satisfies
    ''' neither branch of the WHERE, so nothing is updated and True is still returned.
    ''' </summary>
    Public Function J06032更51(gikbn1 As Integer) As Boolean

        ' Held outside the Try so that Finally can dispose it. It stays Nothing if ExecuteSql2
        ' throws before returning a reader.
        Dim dr As OdbcDataReader = Nothing
        ' Only set to True after every row has been processed. The Catch always rethrows, so a
        ' normal return always yields True.
        Dim ret As Boolean = False

        'SQL文の設定
        Dim sql As String

        ' Each selected column is aliased with a tb1_ prefix. The loop below must read fields by
        ' those aliased names, so a column added here needs the same prefix there.
        sql = "select "
        sql = sql & " tb1." & "PKSEQ" & " as tb1_" & "PKSEQ"
        sql = sql & ",tb1." & "NENDO" & " as tb1_" & "NENDO"
        sql = sql & ",tb1." & "TUKI" & " as tb1_" & "TUKI"
        sql = sql & ",tb1." & "TCD" & " as tb1_" & "TCD"
        sql = sql & ",tb1." & "HCD" & " as tb1_" & "HCD"
        sql = sql & ",tb1." & "DIV" & " as tb1_" & "DIV"
        sql = sql & ",tb1." & "CHKKEY" & " as tb1_" & "CHKKEY"
        sql = sql & ",tb1." & "J0011" & " as tb1_" & "J0011"
        sql = sql & ",tb1." & "J0012" & " as tb1_" & "J0012"
        sql = sql & ",tb1." & "J0015" & " as tb1_" & "J0015"
        sql = sql & ",tb1." & "J0019" & " as tb1_" & "J0019"
        sql = sql & ",tb1." & "J0020" & " as tb1_" & "J0020"
        sql = sql & ",tb1." & "J0021" & " as tb1_" & "J0021"
        sql = sql & ",tb1." & "J0024" & " as tb1_" & "J0024"
        sql = sql & ",tb1." & "J1212" & " as tb1_" & "J1212"
        sql = sql & ",tb1." & "J1217" & " as tb1_" & "J1217"
        sql = sql & ",tb1." & "J1218" & " as tb1_" & "J1218"
        sql = sql & ",tb1." & "J2021" & " as tb1_" & "J2021"
        sql = sql & ",tb1." & "J2031" & " as tb1_" & "J2031"
        sql = sql & ",tb1." & "J200101" & " as tb1_" & "J200101"
        sql = sql & ",tb1." & "J200102" & " as tb1_" & "J200102"
        sql = sql & ",tb1." & "J200103" & " as tb1_" & "J200103"
        sql = sql & ",tb1." & "J200104" & " as tb1_" & "J200104"
        sql = sql & ",tb1." & "J200105" & " as tb1_" & "J200105"
        sql = sql & ",tb1." & "J200106" & " as tb1_" & "J200106"
        sql = sql & ",tb1." & "J200107" & " as tb1_" & "J200107"
        sql = sql & ",tb1." & "J200201" & " as tb1_" & "J200201"
        sql = sql & ",tb1." & "J200202" & " as tb1_" & "J200202"
        sql = sql & ",tb1." & "J200203" & " as tb1_" & "J200203"
        sql = sql & ",tb1." & "J200204" & " as tb1_" & "J200204"
        sql = sql & ",tb1." & "J200205" & " as tb1_" & "J200205"
        sql = sql & ",tb1." & "J200206" & " as tb1_" & "J200206"
        sql = sql & ",tb1." & "J200207" & " as tb1_" & "J200207"
        sql = sql & ",tb1." & "J200301" & " as tb1_" & "J200301"
        sql = sql & ",tb1." & "J200302" & " as tb1_" & "J200302"
        sql = sql & ",tb1." & "J200303" & " as tb1_" & "J200303"
        sql = sql & ",tb1." & "J200304" & " as tb1_" & "J200304"
        sql = sql & ",tb1." & "J200305" & " as tb1_" & "J200305"
        sql = sql & ",tb1." & "J200306" & " as tb1_" & "J200306"
        sql = sql & ",tb1." & "J200307" & " as tb1_" & "J200307"
        sql = sql & ",tb1." & "J200401" & " as tb1_" & "J200401"
        sql = sql & ",tb1." & "J200402" & " as tb1_" & "J200402"
        sql = sql & ",tb1." & "J200403" & " as tb1_" & "J200403"
        sql = sql & ",tb1." & "J200404" & " as tb1_" & "J200404"
        sql = sql & ",tb1." & "J200405" & " as tb1_" & "J200405"
        sql = sql & ",tb1." & "J200406" & " as tb1_" & "J200406"
        sql = sql & ",tb1." & "J200407" & " as tb1_" & "J200407"
        sql = sql & ",tb1." & "J204001" & " as tb1_" & "J204001"
        sql = sql & ",tb1." & "J204002" & " as tb1_" & "J204002"
        sql = sql & ",tb1." & "J204003" & " as tb1_" & "J204003"
        sql = sql & ",tb1." & "J204004" & " as tb1_" & "J204004"
        sql = sql & ",tb1." & "J204005" & " as tb1_" & "J204005"
        sql = sql & ",tb1." & "J204006" & " as tb1_" & "J204006"
        sql = sql & ",tb1." & "J204007" & " as tb1_" & "J204007"
        sql = sql & ",tb1." & "J204101" & " as tb1_" & "J204101"
        sql = sql & ",tb1." & "J204102" & " as tb1_" & "J204102"
        sql = sql & ",tb1." & "J204103" & " as tb1_" & "J204103"
        sql = sql & ",tb1." & "J204104" & " as tb1_" & "J204104"
        sql = sql & ",tb1." & "J204105" & " as tb1_" & "J204105"
        sql = sql & ",tb1." & "J204106" & " as tb1_" & "J204106"
        sql = sql & ",tb1." & "J204107" & " as tb1_" & "J204107"
        sql = sql & ",tb1." & "J204201" & " as tb1_" & "J204201"
        sql = sql & ",tb1." & "J204202" & " as tb1_" & "J204202"
        sql = sql & ",tb1." & "J204203" & " as tb1_" & "J204203"
        sql = sql & ",tb1." & "J204204" & " as tb1_" & "J204204"
        sql = sql & ",tb1." & "J204205" & " as tb1_" & "J204205"
        sql = sql & ",tb1." & "J204206" & " as tb1_" & "J204206"
        sql = sql & ",tb1." & "J204207" & " as tb1_" & "J204207"
        sql = sql & ",tb1." & "J204701" & " as tb1_" & "J204701"
        sql = sql & ",tb1." & "J204702" & " as tb1_" & "J204702"
        sql = sql & ",tb1." & "J204703" & " as tb1_" & "J204703"
        sql = sql & ",tb1." & "J204704" & " as tb1_" & "J204704"
        sql = sql & ",tb1." & "J204705" & " as tb1_" & "J204705"
        sql = sql & ",tb1." & "J204706" & " as tb1_" & "J204706"
        sql = sql & ",tb1." & "J204707" & " as tb1_" & "J204707"
        sql = sql & ",tb1." & "J204801" & " as tb1_" & "J204801"
        sql = sql & ",tb1." & "J204802" & " as tb1_" & "J204802"
        sql = sql & ",tb1." & "J204803" & " as tb1_" & "J204803"
        sql = sql & ",tb1." & "J204804" & " as tb1_" & "J204804"
        sql = sql & ",tb1." & "J204805" & " as tb1_" & "J204805"
        sql = sql & ",tb1." & "J204806" & " as tb1_" & "J204806"
        sql = sql & ",tb1." & "J204807" & " as tb1_" & "J204807"
        sql = sql & ",tb1." & "J204401" & " as tb1_" & "J204401"
        sql = sql & ",tb1." & "J204402" & " as tb1_" & "J204402"
        sql = sql & ",tb1." & "J204403" & " as tb1_" & "J204403"
        sql = sql & ",tb1." & "J204404" & " as tb1_" & "J204404"
        sql = sql & ",tb1." & "J204405" & " as tb1_" & "J204405"
        sql = sql & ",tb1." & "J204406" & " as tb1_" & "J204406"
        sql = sql & ",tb1." & "J204407" & " as tb1_" & "J204407"
        sql = sql & ",tb1." & "J204501" & " as tb1_" & "J204501"
        sql = sql & ",tb1." & "J204502" & " as tb1_" & "J204502"
        sql = sql & ",tb1." & "J204503" & " as tb1_" & "J204503"
        sql = sql & ",tb1." & "J204504" & " as tb1_" & "J204504"
        sql = sql & ",tb1." & "J204505" & " as tb1_" & "J204505"
        sql = sql & ",tb1." & "J204506" & " as tb1_" & "J204506"
        sql = sql & ",tb1." & "J204507" & " as tb1_" & "J204507"
        sql = sql & ",tb1." & "J2201" & " as tb1_" & "J2201"
        sql = sql & ",tb1." & "J2202" & " as tb1_" & "J2202"
        sql = sql & ",tb1." & "J2207" & " as tb1_" & "J2207"
        sql = sql & ",tb1." & "J2208" & " as tb1_" & "J2208"
        sql = sql & ",tb1." & "J2205" & " as tb1_" & "J2205"
        sql = sql & ",tb1." & "J2211" & " as tb1_" & "J2211"
        sql = sql & ",tb1." & "J2212" & " as tb1_" & "J2212"
        sql = sql & ",tb1." & "J2217" & " as tb1_" & "J2217"
        sql = sql & ",tb1." & "J2218" & " as tb1_" & "J2218"
        sql = sql & ",tb1." & "J2215" & " as tb1_" & "J2215"
        ' JISY07031 is both the source of this SELECT and the target of the per-row UPDATE.
        sql = sql & " from " & "JISY07031" & " as tb1"
        ' NENDO is compared as a quoted string, while TCD, HCD and DIV are compared as numbers.
        ' When the SEL subquery finds no master row it yields NULL, NULL = 1 is not true, and that
        ' row is skipped. The HCD range 300–887 (inclusive) and DIV = 01 apply in both modes, so
        ' with gikbn1 = 0 an InsurerNumber outside that range matches no rows.
        sql = sql & "  where tb1.NENDO =  '" & FiscalYear & "' " & " and " & " tb1.TCD =  " & PrefectureNumber.ToString & " " & " and " & " ((tb1.HCD =  " & InsurerNumber.ToString & " " & " and " & "  " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where " & " TCD" & " = tb1." & "TCD" & " " & " and " & " HCD" & " = tb1." & "HCD" & ")" & " = 1 " & " and " & "  " & gikbn1.ToString & "" & "= 1)) " & " and " & " tb1.HCD between 300 and 887 " & " and " & " tb1.DIV = 01 "

        ' Everything that touches the database sits in this Try so that any failure, from the
        ' SELECT or from any row's UPDATE, gets the same wrapping. Rows already updated before a
        ' failure are not rolled back by this code.
        Try
            'SQL発行
            dr = _database.ExecuteSql2(sql)

            ' These accumulators are declared once and then overwritten for every row, so no value
            ' carries over from one row to the next.
            Dim 年度 As Date
            Dim c01 As Decimal
            Dim c02 As Decimal
            Dim c03 As Decimal
            Dim c04 As Decimal
            Dim c05 As Decimal
            Dim c06 As Decimal
            Dim c07 As Decimal
            Dim c08 As Decimal
            Dim c09 As Decimal
            Dim c10 As Decimal
            Dim c11 As Decimal
            Dim c12 As Decimal
            Dim c13 As Decimal
            Dim c14 As Decimal
            Dim c15 As Decimal
            Dim c16 As Decimal
            Dim c17 As Decimal
            Dim c18 As Decimal
            Dim c19 As Decimal
            Dim c20 As Decimal
            Dim d01 As Decimal
            Dim d02 As Decimal
            Dim d03 As Decimal
            Dim d04 As Decimal
            Dim d05 As Decimal
            Dim d06 As Decimal

            ' With an empty result the loop is skipped, no UPDATE runs, and the method still
            ' returns True.
            If dr.HasRows = True Then
                ' Runs until Read returns False, handling exactly one source row per pass.
                Do Until dr.Read <> True

                    年度 = dr("tb1_" & "NENDO")
                    ' New J2021 for this row is the J2021 from JISY07011 plus the J2021 from
                    ' JISY07021. Both lookups use the same NENDO, TCD and HCD as the current row
                    ' with DIV = 01. The last Refer2 argument is an empty string in both calls.
                    Dim tmpJ2021 As Decimal = Refer2("JISY07011", "J2021", _
                                          "NENDO" & " = '" & dr("tb1_" & "NENDO") & "'" & " And " & _
                                       "TCD" & " = " & dr("tb1_" & "TCD") & " And " & _
                                       "HCD" & " = " & dr("tb1_" & "HCD") & " And " & _
                                       "DIV" & " = " & "01", "") + _
                                              Refer2("JISY07021", "J2021", _
                                          "NENDO" & " = '" & dr("tb1_" & "NENDO") & "'" & " And " & _
                                       "TCD" & " = " & dr("tb1_" & "TCD") & " And " & _
                                       "HCD" & " = " & dr("tb1_" & "HCD") & " And " & _
                                       "DIV" & " = " & "01", "")
                    ' J2031 is built the same way from the same two tables and the same key. Both
                    ' values feed J2211 and J2215 below as well as being written to their own
                    ' columns.
                    Dim tmpJ2031 As Decimal = Refer2("JISY07011", "J2031", _
                                          "NENDO" & " = '" & dr("tb1_" & "NENDO") & "'" & " And " & _
                                       "TCD" & " = " & dr("tb1_" & "TCD") & " And " & _
                                       "HCD" & " = " & dr("tb1_" & "HCD") & " And " & _
                                       "DIV" & " = " & "01", "") + _
                                              Refer2("JISY07021", "J2031", _
                                          "NENDO" & " = '" & dr("tb1_" & "NENDO") & "'" & " And " & _
                                       "TCD" & " = " & dr("tb1_" & "TCD") & " And " & _
                                       "HCD" & " = " & dr("tb1_" & "HCD") & " And " & _
                                       "DIV" & " = " & "01", "")

                    ' J204101–J204107 are summed into c01 and are not written back themselves. A
                    ' database NULL in any column of this or the following groups cannot be
                    ' converted to Decimal and raises an exception, which the Catch wraps.
                    Dim ｒ008001 As Decimal = dr("tb1_" & "J204101")
                    Dim ｒ008002 As Decimal = dr("tb1_" & "J204102")
                    Dim ｒ008003 As Decimal = dr("tb1_" & "J204103")
                    Dim ｒ008004 As Decimal = dr("tb1_" & "J204104")
                    Dim ｒ008005 As Decimal = dr("tb1_" & "J204105")
                    Dim ｒ008006 As Decimal = dr("tb1_" & "J204106")
                    Dim ｒ008007 As Decimal = dr("tb1_" & "J204107")
                    ' J204201–J204207 are written back unchanged to their own columns and also
                    ' summed into d01 for J2202.
                    Dim f008001 As Decimal = dr("tb1_" & "J204201")
                    Dim f008002 As Decimal = dr("tb1_" & "J204202")
                    Dim f008003 As Decimal = dr("tb1_" & "J204203")
                    Dim f008004 As Decimal = dr("tb1_" & "J204204")
                    Dim f008005 As Decimal = dr("tb1_" & "J204205")
                    Dim f008006 As Decimal = dr("tb1_" & "J204206")
                    Dim f008007 As Decimal = dr("tb1_" & "J204207")
                    ' J204701–J204707 are written back unchanged and also summed into d02 for
                    ' J2207.
                    Dim ｒ009001 As Decimal = dr("tb1_" & "J204701")
                    Dim ｒ009002 As Decimal = dr("tb1_" & "J204702")
                    Dim ｒ009003 As Decimal = dr("tb1_" & "J204703")
                    Dim ｒ009004 As Decimal = dr("tb1_" & "J204704")
                    Dim ｒ009005 As Decimal = dr("tb1_" & "J204705")
                    Dim ｒ009006 As Decimal = dr("tb1_" & "J204706")
                    Dim ｒ009007 As Decimal = dr("tb1_" & "J204707")
                    ' J204801–J204807 are written back unchanged and also summed into d03 for
                    ' J2208.
                    Dim f009001 As Decimal = dr("tb1_" & "J204801")
                    Dim f009002 As Decimal = dr("tb1_" & "J204802")
                    Dim f009003 As Decimal = dr("tb1_" & "J204803")
                    Dim f009004 As Decimal = dr("tb1_" & "J204804")
                    Dim f009005 As Decimal = dr("tb1_" & "J204805")
                    Dim f009006 As Decimal = dr("tb1_" & "J204806")
                    Dim f009007 As Decimal = dr("tb1_" & "J204807")
                    ' J204501–J204507 are only summed into c02, which feeds both J2205 and J2215.
                    Dim ﾄ009001 As Decimal = dr("tb1_" & "J204501")
                    Dim ﾄ009002 As Decimal = dr("tb1_" & "J204502")
                    Dim ﾄ009003 As Decimal = dr("tb1_" & "J204503")
                    Dim ﾄ009004 As Decimal = dr("tb1_" & "J204504")
                    Dim ﾄ009005 As Decimal = dr("tb1_" & "J204505")
                    Dim ﾄ009006 As Decimal = dr("tb1_" & "J204506")
                    Dim ﾄ009007 As Decimal = dr("tb1_" & "J204507")

                    ' For example, if J204101–J204107 are 1, 2, 0, 0, 0, 0, 3, then c01 = 6.
                    c01 = ｒ008001 + ｒ008002 + ｒ008003 + ｒ008004 + ｒ008005 + ｒ008006 + ｒ008007
                    c02 = ﾄ009001 + ﾄ009002 + ﾄ009003 + ﾄ009004 + ﾄ009005 + ﾄ009006 + ﾄ009007

                    ' One UPDATE is built per row by reusing the sql variable. The outer SELECT
                    ' text is no longer needed once the reader is open.
                    sql = "UPDATE JISY07031" & " SET "
                    ' The key and identifying columns are set to the values just read, so they
                    ' stay as they were.
                    sql = sql & " NENDO" & " =  '" & dr("tb1_" & "NENDO") & "'"
                    sql = sql & "," & "TCD" & " =  " & dr("tb1_" & "TCD")
                    sql = sql & "," & "HCD" & " =  " & dr("tb1_" & "HCD")
                    sql = sql & "," & "DIV" & " =  " & dr("tb1_" & "DIV")
                    ' CHKKEY is the only text value taken from the row that has single quotes
                    ' doubled before it is embedded, so a quote inside it cannot end the literal
                    ' early.
                    sql = sql & "," & "CHKKEY" & " =  '" & dr("tb1_" & "CHKKEY").ToString.Replace("'", "''") & "'"
                    ' These J0xxx and J12xx values are copied back exactly as read. J0012 and
                    ' J0021 are selected above but are not part of this SET list.
                    sql = sql & "," & "J0011" & " =  " & dr("tb1_" & "J0011")
                    sql = sql & "," & "J0015" & " =  " & dr("tb1_" & "J0015")
                    sql = sql & "," & "J0019" & " =  " & dr("tb1_" & "J0019")
                    sql = sql & "," & "J0020" & " =  " & dr("tb1_" & "J0020")
                    sql = sql & "," & "J0024" & " =  " & dr("tb1_" & "J0024")
                    sql = sql & "," & "J1212" & " =  " & dr("tb1_" & "J1212")
                    sql = sql & "," & "J1217" & " =  " & dr("tb1_" & "J1217")
                    sql = sql & "," & "J1218" & " =  " & dr("tb1_" & "J1218")
                    ' Here the stored J2021 and J2031 are replaced by the totals drawn from
                    ' JISY07011 and JISY07021.
                    sql = sql & "," & "J2021" & " =  " & tmpJ2021
                    sql = sql & "," & "J2031" & " =  " & tmpJ2031
                    sql = sql & "," & "J204201" & " =  " & f008001
                    sql = sql & "," & "J204202" & " =  " & f008002
                    sql = sql & "," & "J204203" & " =  " & f008003
                    sql = sql & "," & "J204204" & " =  " & f008004
                    sql = sql & "," & "J204205" & " =  " & f008005
                    sql = sql & "," & "J204206" & " =  " & f008006
                    sql = sql & "," & "J204207" & " =  " & f008007
                    sql = sql & "," & "J204701" & " =  " & ｒ009001
                    sql = sql & "," & "J204702" & " =  " & ｒ009002
                    sql = sql & "," & "J204703" & " =  " & ｒ009003
                    sql = sql & "," & "J204704" & " =  " & ｒ009004
                    sql = sql & "," & "J204705" & " =  " & ｒ009005
                    sql = sql & "," & "J204706" & " =  " & ｒ009006
                    sql = sql & "," & "J204707" & " =  " & ｒ009007
                    sql = sql & "," & "J204801" & " =  " & f009001
                    sql = sql & "," & "J204802" & " =  " & f009002
                    sql = sql & "," & "J204803" & " =  " & f009003
                    sql = sql & "," & "J204804" & " =  " & f009004
                    sql = sql & "," & "J204805" & " =  " & f009005
                    sql = sql & "," & "J204806" & " =  " & f009006
                    sql = sql & "," & "J204807" & " =  " & f009007
                    ' J2201 receives the sum of the J2041 group.
                    sql = sql & "," & "J2201" & " =  " & c01
                    ' d01 to d03 are computed in between the SET clauses, immediately before the
                    ' column each one fills.
                    d01 = f008001 + f008002 + f008003 + f008004 + f008005 + f008006 + f008007
                    sql = sql & "," & "J2202" & " =  " & d01
                    d02 = ｒ009001 + ｒ009002 + ｒ009003 + ｒ009004 + ｒ009005 + ｒ009006 + ｒ009007
                    sql = sql & "," & "J2207" & " =  " & d02
                    d03 = f009001 + f009002 + f009003 + f009004 + f009005 + f009006 + f009007
                    sql = sql & "," & "J2208" & " =  " & d03
                    ' J2205 is the same sum as c02, the J2045 group.
                    d04 = c02
                    sql = sql & "," & "J2205" & " =  " & d04
                    ' For example, with tmpJ2021 = 10 + 5 = 15, tmpJ2031 = 4 + 0 = 4 and c01 = 6,
                    ' J2211 becomes 25.
                    d05 = tmpJ2021 + tmpJ2031 + c01
                    sql = sql & "," & "J2211" & " =  " & d05
                    ' J2212, J2217 and J2218 keep the values they had when the row was read.
                    sql = sql & "," & "J2212" & " =  " & dr("tb1_" & "J2212")
                    sql = sql & "," & "J2217" & " =  " & dr("tb1_" & "J2217")
                    sql = sql & "," & "J2218" & " =  " & dr("tb1_" & "J2218")
                    ' J2215 mirrors J2211 but uses c02 instead of c01. Continuing the example, if
                    ' the J2045 group sums to 2, J2215 becomes 15 + 4 + 2 = 21.
                    sql = sql & "," & "J2215" & " =  " & (tmpJ2021 + tmpJ2031 + c02)
                    ' PKSEQ from the current reader row limits the UPDATE to the very row being
                    ' processed.
                    sql = sql & " where PKSEQ = " & dr("tb1_" & "PKSEQ") & ";"
                    ' Runs while the reader from ExecuteSql2 is still open, one statement per
                    ' source row.
                    _database.ExecuteSql(sql)

                Loop
            End If

            ' Reached only after the loop ends without an exception, including when there were no
            ' rows at all.
            ret = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so callers see which update failed.
            Throw New Exception("J06032更51 " & ex.Message, ex)
        Finally
            ' Disposes the reader on both success and failure. The Nothing check covers the case
            ' where ExecuteSql2 threw before a reader existed.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' False is never returned in practice, because every failure leaves through the rethrow
        ' above.
        Return ret

    End Function
#End Region

End Class

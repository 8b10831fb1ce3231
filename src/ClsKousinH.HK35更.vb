' Rebuilds selected columns of HENK032 rows for one fiscal year and prefecture, using values held
' in HENY012 and HENK03. HK35更 reads the matching HENK032 rows through an ODBC reader, then builds
' and runs one UPDATE per row, keyed by PKSEQ. Most numeric columns are read from the row and
' written back unchanged. Three groups of four columns take three values from HENY012 plus a
' fourth that is the difference of the first two, and H0151 to H0154 are copied from HENK03. The
' query uses the class members FiscalYear, PrefectureNumber, InsurerNumber and _database.
Imports System.Data.Odbc

Partial Public Class ClsKousinH
    '全体
    '/v2.2 20220901
    '/v2.2 20220901

    ''' <summary>
    ''' DB処理（HK35更）   
    ''' </summary>
    Public Function HK35更(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before an exception.
        Dim dr As OdbcDataReader = Nothing
        ' Becomes True only after every selected row has been updated; any failure is rethrown
        ' rather than returned, so a call that returns yields True.
        Dim ret As Boolean = False

        ' Holds the SELECT text first and is then overwritten with each row's UPDATE text inside
        ' the loop.
        Dim strsql As String

        strsql = "select "

        ' Every column is aliased with a tb1_ prefix, and the loop reads the reader by these alias
        ' names, so a column renamed here must also be renamed in the dr(...) lookups.
        strsql = strsql & " tb1.PKSEQ as tb1_PKSEQ" & ",tb1.NENDO as tb1_NENDO" & ",tb1.TUKI as tb1_TUKI" & ",tb1.TCD as tb1_TCD" & ",tb1.HCD as tb1_HCD" & ",tb1.DIV as tb1_DIV" & ",tb1.CHKKEY as tb1_CHKKEY" _
               & ",tb1.H0002 as tb1_H0002" & ",tb1.H0003 as tb1_H0003" & ",tb1.H0004 as tb1_H0004" _
               & ",tb1.H0011 as tb1_H0011" & ",tb1.H0012 as tb1_H0012" & ",tb1.H0013 as tb1_H0013" & ",tb1.H0014 as tb1_H0014" _
               & ",tb1.H0021 as tb1_H0021" & ",tb1.H0022 as tb1_H0022" & ",tb1.H0023 as tb1_H0023" & ",tb1.H0024 as tb1_H0024" _
               & ",tb1.H0031 as tb1_H0031" & ",tb1.H0032 as tb1_H0032" & ",tb1.H0033 as tb1_H0033" & ",tb1.H0034 as tb1_H0034" _
               & ",tb1.H0041 as tb1_H0041" & ",tb1.H0042 as tb1_H0042" & ",tb1.H0043 as tb1_H0043" & ",tb1.H0044 as tb1_H0044" _
               & ",tb1.H0081 as tb1_H0081" & ",tb1.H0082 as tb1_H0082" & ",tb1.H0083 as tb1_H0083" & ",tb1.H0084 as tb1_H0084" _
               & ",tb1.H0091 as tb1_H0091" & ",tb1.H0092 as tb1_H0092" & ",tb1.H0093 as tb1_H0093" & ",tb1.H0094 as tb1_H0094" _
               & ",tb1.H0101 as tb1_H0101" & ",tb1.H0102 as tb1_H0102" & ",tb1.H0103 as tb1_H0103" & ",tb1.H0104 as tb1_H0104" _
               & ",tb1.H0111 as tb1_H0111" & ",tb1.H0112 as tb1_H0112" & ",tb1.H0113 as tb1_H0113" & ",tb1.H0114 as tb1_H0114" _
               & ",tb1.H0121 as tb1_H0121" & ",tb1.H0122 as tb1_H0122" & ",tb1.H0123 as tb1_H0123" & ",tb1.H0124 as tb1_H0124" _
               & ",tb1.H0131 as tb1_H0131" & ",tb1.H0132 as tb1_H0132" & ",tb1.H0133 as tb1_H0133" & ",tb1.H0134 as tb1_H0134" _
               & ",tb1.H0151 as tb1_H0151" & ",tb1.H0152 as tb1_H0152" & ",tb1.H0153 as tb1_H0153" & ",tb1.H0154 as tb1_H0154" _
            & " from HENK032 as tb1"

        '/v2.2 20220901
        strsql = strsql & "  where tb1.NENDO =  " & "'" & FiscalYear & "'" & "  and  tb1.TCD =  " & PrefectureNumber.ToString() & "  and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & " = 1 " & " and   " & gikbn1.ToString & "= 1))" & "  and  tb1.HCD between 300 and 887 "
        '/v2.2 20220901

        Try
            ' The filter built just above depends on gikbn1. With 0, only rows whose HCD equals
            ' InsurerNumber match. With 1, only rows whose insurer in 保険者マスタ has SEL = 1 match.
            ' Any other value makes both branches false, so no rows are read and the method still
            ' returns True. HCD must also lie between 300 and 887.
            dr = _database.ExecuteSql2(strsql)

            ' With no matching rows the loop is skipped and nothing is updated, but the call still
            ' counts as success.
            If dr.HasRows Then

                ' Each row's UPDATE is built from values read through dr while the reader is still
                ' open on the SELECT.
                While dr.Read = True

                    ' A null text column becomes an empty string before it reaches SqlText, so the
                    ' quoted literal in the UPDATE is never built from DBNull.
                    Dim upH0002 As String = If(IsDBNull(dr("tb1_H0002")) = True, "", dr("tb1_H0002")),
                        upH0003 As String = If(IsDBNull(dr("tb1_H0003")) = True, "", dr("tb1_H0003"))

                    ' HENY012 columns H0081 and H0082 for the same NENDO, TCD and HCD become H0031
                    ' and H0032. They are kept in variables because H0034 is computed from both,
                    ' while H0033 (from H0083) is fetched inline in the UPDATE. These variables
                    ' have no declared type, so they take whatever type Refer2 returns.
                    Dim upH0031 = Refer2("HENY012", "H0081", "NENDO = '" & dr("tb1_NENDO") & "'" &
                            " And " & "TCD" & " = " & dr("tb1_TCD") &
                            " And " & "HCD" & " = " & dr("tb1_HCD"),
                            ""),
                        upH0032 = Refer2("HENY012", "H0082", "NENDO = '" & dr("tb1_NENDO") & "'" &
                            " And " & "TCD" & " = " & dr("tb1_TCD") &
                            " And " & "HCD" & " = " & dr("tb1_HCD"),
                            "")
                    ' Same pattern for the second group: HENY012 H0121 and H0122 become H0091 and
                    ' H0092, which H0094 is later derived from.
                    Dim upH0091 = Refer2("HENY012", "H0121", "NENDO = '" & dr("tb1_NENDO") & "'" &
                            " And " & "TCD" & " = " & dr("tb1_TCD") &
                            " And " & "HCD" & " = " & dr("tb1_HCD"),
                            ""),
                        upH0092 = Refer2("HENY012", "H0122", "NENDO = '" & dr("tb1_NENDO") & "'" &
                            " And " & "TCD" & " = " & dr("tb1_TCD") &
                            " And " & "HCD" & " = " & dr("tb1_HCD"),
                            "")
                    ' Same pattern for the third group: HENY012 H0141 and H0142 become H0121 and
                    ' H0122, the inputs for H0124.
                    Dim upH0121 = Refer2("HENY012", "H0141", "NENDO = '" & dr("tb1_NENDO") & "'" &
                            " And " & "TCD" & " = " & dr("tb1_TCD") &
                            " And " & "HCD" & " = " & dr("tb1_HCD"),
                            ""),
                            upH0122 = Refer2("HENY012", "H0142", "NENDO = '" & dr("tb1_NENDO") & "'" &
                            " And " & "TCD" & " = " & dr("tb1_TCD") &
                            " And " & "HCD" & " = " & dr("tb1_HCD"),
                            "")
                    ' These columns are converted implicitly to Decimal. A DBNull in any of them
                    ' cannot convert and throws, and the Catch below reports that as a failure of
                    ' the whole call.
                    Dim upH0011 As Decimal = dr("tb1_H0011"),
                        upH0012 As Decimal = dr("tb1_H0012"),
                        upH0013 As Decimal = dr("tb1_H0013"),
                        upH0014 As Decimal = dr("tb1_H0014"),
                        upH0021 As Decimal = dr("tb1_H0021"),
                        upH0022 As Decimal = dr("tb1_H0022"),
                        upH0023 As Decimal = dr("tb1_H0023"),
                        upH0024 As Decimal = dr("tb1_H0024"),
                        upH0041 As Decimal = dr("tb1_H0041"),
                        upH0042 As Decimal = dr("tb1_H0042"),
                        upH0043 As Decimal = dr("tb1_H0043"),
                        upH0044 As Decimal = dr("tb1_H0044"),
                        upH0081 As Decimal = dr("tb1_H0081"),
                        upH0082 As Decimal = dr("tb1_H0082"),
                        upH0083 As Decimal = dr("tb1_H0083"),
                        upH0084 As Decimal = dr("tb1_H0084"),
                        upH0101 As Decimal = dr("tb1_H0101"),
                        upH0102 As Decimal = dr("tb1_H0102"),
                        upH0103 As Decimal = dr("tb1_H0103"),
                        upH0104 As Decimal = dr("tb1_H0104"),
                        upH0111 As Decimal = dr("tb1_H0111"),
                        upH0112 As Decimal = dr("tb1_H0112"),
                        upH0113 As Decimal = dr("tb1_H0113"),
                        upH0114 As Decimal = dr("tb1_H0114"),
                        upH0131 As Decimal = dr("tb1_H0131"),
                        upH0132 As Decimal = dr("tb1_H0132"),
                        upH0133 As Decimal = dr("tb1_H0133"),
                        upH0134 As Decimal = dr("tb1_H0134")

                    ' A fresh UPDATE is started for each row, replacing the previous statement
                    ' text.
                    strsql = "UPDATE HENK032 SET "
                    ' Text columns are wrapped in single quotes after SqlText, and numeric ones
                    ' are inserted with CStr. Each derived fourth column is the difference of the
                    ' first two in its group. For example, if HENY012 holds H0081 = 500 and H0082
                    ' = 120, then H0031 = 500, H0032 = 120 and H0034 = 380. H0151 to H0154 come
                    ' from HENK03 through Refer instead of Refer2.
                    strsql = strsql & " H0002 =  " & "'" & SqlText(upH0002) & "'" _
                                 & ",H0003 =  " & "'" & SqlText(upH0003) & "'" _
                                 & ",H0011 =  " & CStr(upH0011) _
                                 & ",H0012 =  " & CStr(upH0012) _
                                 & ",H0013 =  " & CStr(upH0013) _
                                 & ",H0014 =  " & CStr(upH0014) _
                                 & ",H0021 =  " & CStr(upH0021) _
                                 & ",H0022 =  " & CStr(upH0022) _
                                 & ",H0023 =  " & CStr(upH0023) _
                                 & ",H0024 =  " & CStr(upH0024) _
                                 & ",H0031 =  " & CStr(upH0031) _
                                 & ",H0032 =  " & CStr(upH0032) _
                                 & ",H0033 =  " & CStr(Refer2("HENY012", "H0083", "NENDO = '" & dr("tb1_NENDO") & "'" _
                                                                               & " And " & "TCD" & " = " & dr("tb1_TCD") _
                                                                               & " And " & "HCD" & " = " & dr("tb1_HCD"), "")) _
                                 & ",H0034 =  " & CStr(upH0031 - upH0032) _
                                 & ",H0041 =  " & CStr(upH0041) _
                                 & ",H0042 =  " & CStr(upH0042) _
                                 & ",H0043 =  " & CStr(upH0043) _
                                 & ",H0044 =  " & CStr(upH0044) _
                                 & ",H0081 =  " & CStr(upH0081) _
                                 & ",H0082 =  " & CStr(upH0082) _
                                 & ",H0083 =  " & CStr(upH0083) _
                                 & ",H0084 =  " & CStr(upH0084) _
                                 & ",H0091 =  " & CStr(upH0091) _
                                 & ",H0092 =  " & CStr(upH0092) _
                                 & ",H0093 =  " & CStr(Refer2("HENY012", "H0123", "NENDO = '" & dr("tb1_NENDO") & "'" _
                                                                 & " And " & "TCD" & " = " & dr("tb1_TCD") _
                                                                 & " And " & "HCD" & " = " & dr("tb1_HCD"), "")) _
                                 & ",H0094 =  " & CStr(upH0091 - upH0092) _
                                 & ",H0101 =  " & CStr(upH0101) _
                                 & ",H0102 =  " & CStr(upH0102) _
                                 & ",H0103 =  " & CStr(upH0103) _
                                 & ",H0104 =  " & CStr(upH0104) _
                                 & ",H0111 =  " & CStr(upH0111) _
                                 & ",H0112 =  " & CStr(upH0112) _
                                 & ",H0113 =  " & CStr(upH0113) _
                                 & ",H0114 =  " & CStr(upH0114) _
                                 & ",H0121 =  " & CStr(upH0121) _
                                 & ",H0122 =  " & CStr(upH0122) _
                                 & ",H0123 =  " & CStr(Refer2("HENY012", "H0143", "NENDO = '" & dr("tb1_NENDO") & "'" _
                                                                 & " And " & "TCD" & " = " & dr("tb1_TCD") _
                                                                 & " And " & "HCD" & " = " & dr("tb1_HCD"), "")) _
                                 & ",H0124 =  " & CStr(upH0121 - upH0122) _
                                 & ",H0131 =  " & CStr(upH0131) _
                                 & ",H0132 =  " & CStr(upH0132) _
                                 & ",H0133 =  " & CStr(upH0133) _
                                 & ",H0134 =  " & CStr(upH0134) _
                                 & ",H0151 =  " & "'" & SqlText(Refer("HENK03", "H0151", "NENDO = '" & dr("tb1_NENDO") & "'" _
                                                       & " And " & "TCD" & " = " & dr("tb1_TCD") _
                                                       & " And " & "HCD" & " = " & dr("tb1_HCD"), "")) & "'" _
                                 & ",H0152 =  " & "'" & SqlText(Refer("HENK03", "H0152", "NENDO = '" & dr("tb1_NENDO") & "'" _
                                                        & " And " & "TCD" & " = " & dr("tb1_TCD") _
                                                        & " And " & "HCD" & " = " & dr("tb1_HCD"), "")) & "'" _
                                 & ",H0153 =  " & "'" & SqlText(Refer("HENK03", "H0153", "NENDO = '" & dr("tb1_NENDO") & "'" _
                                                       & " And " & "TCD" & " = " & dr("tb1_TCD") _
                                                       & " And " & "HCD" & " = " & dr("tb1_HCD"), "")) & "'" _
                                 & ",H0154 =  " & "'" & SqlText(Refer("HENK03", "H0154", "NENDO = '" & dr("tb1_NENDO") & "'" _
                                                       & " And " & "TCD" & " = " & dr("tb1_TCD") _
                                                       & " And " & "HCD" & " = " & dr("tb1_HCD"), "")) & "'"
                    ' The UPDATE targets the row by the PKSEQ value read in this iteration, so
                    ' each selected row receives its own statement.
                    strsql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                    ' Each statement runs before the next row is read, so if a later row throws,
                    ' updates already run for earlier rows are not undone by this method.
                    _database.ExecuteSql(strsql)

                End While

            End If

            ' Reached only when the loop finishes without an exception.
            ret = True

        Catch ex As Exception
            ' Prefixes the message with the method name and keeps the original exception as the
            ' inner exception, so the caller sees both the step and the cause.
            Throw New Exception("HK35更 " & ex.Message, ex)
        Finally
            ' Disposes the reader whether the loop finished or threw. It is skipped when
            ' ExecuteSql2 failed before assigning dr.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' Only reached on success, so the value returned is True.
        Return ret
    End Function
End Class

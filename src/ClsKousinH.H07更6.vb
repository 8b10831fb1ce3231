' Recomputes the H1221, H2221, H3221 and H4221 columns of HENY08003 for one fiscal year and
' prefecture. Rows are chosen using the class's FiscalYear, PrefectureNumber and InsurerNumber
' together with the gikbn1 switch. While the reader is still open, each row gets its own UPDATE,
' with values taken from Refer2 over HENY091, HENY0912, HENY0913 and HENY0914 for the same NENDO,
' TCD and HCD. Any failure is rethrown with the method name in front.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.Odbc
Imports System.Math

Partial Public Class ClsKousinH

    Function H07更6(ByVal gikbn1 As Integer) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim result As Boolean = False

        Dim SQLcmn As String

        SQLcmn = "select "
        SQLcmn += " tb1.PKSEQ as tb1_PKSEQ"
        SQLcmn += ",tb1.NENDO as tb1_NENDO"
        SQLcmn += ",tb1.TUKI as tb1_TUKI"
        SQLcmn += ",tb1.TCD as tb1_TCD"
        SQLcmn += ",tb1.HCD as tb1_HCD"
        SQLcmn += ",tb1.DIV as tb1_DIV"
        SQLcmn += ",tb1.CHKKEY as tb1_CHKKEY"
        SQLcmn += ",tb1.H1221 as tb1_H1221"
        SQLcmn += ",tb1.H2221 as tb1_H2221"
        SQLcmn += ",tb1.H3221 as tb1_H3221"
        SQLcmn += ",tb1.H4221 as tb1_H4221"

        SQLcmn += " from HENY08003 as tb1"

        ' With gikbn1 = 0 only rows whose HCD equals InsurerNumber match; with 1, every HCD whose
        ' 保険者マスタ row has SEL = 1 matches; any other value matches nothing. Both cases are limited
        ' to HCD 1 to 299.
        SQLcmn += "  where tb1.NENDO =  '" & FiscalYear & "' "
        SQLcmn += " and  tb1.TCD =  " & PrefectureNumber.ToString & " "
        SQLcmn += " and  ((tb1.HCD =  " & InsurerNumber.ToString & " "
        SQLcmn += " and   " & gikbn1.ToString & " = 0) or ( (select SEL from 保険者マスタ where  TCD = tb1.TCD " _
            & " and  HCD = tb1.HCD)  = 1 " _
            & " and   " & gikbn1.ToString & "= 1)) " _
            & " and  tb1.HCD between 001 and 299 "
        Try
            rs = _database.ExecuteSql2(SQLcmn)

            ' With no rows, nothing is updated and the method still returns True.
            If rs.HasRows Then
                Dim SQLcmn2 As String
                While rs.Read()

                    SQLcmn2 = "UPDATE HENY08003 SET "
                    ' Refer2's result for H0063+H0123, keyed by the current row's NENDO, TCD and
                    ' HCD, is pasted unquoted into the SET text.
                    SQLcmn2 &= " H1221 =  " & Refer2("HENY091", "H0063+H0123" _
                        , "NENDO = '" & rs("tb1_NENDO") & "'" _
                        & " And " & "TCD" & " = " & rs("tb1_TCD") _
                        & " And " & "HCD" & " = " & rs("tb1_HCD") _
                        , "")
                    SQLcmn2 &= ",H2221 =  " & Refer2("HENY0912", "H0063+H0123" _
                        , "NENDO = '" & rs("tb1_NENDO") & "'" _
                        & " And " & "TCD" & " = " & rs("tb1_TCD") _
                        & " And " & "HCD" & " = " & rs("tb1_HCD") _
                        , "")
                    SQLcmn2 &= ",H3221 =  " & Refer2("HENY0913", "H0063+H0123" _
                        , "NENDO = '" & rs("tb1_NENDO") & "'" _
                        & " And " & "TCD" & " = " & rs("tb1_TCD") _
                        & " And " & "HCD" & " = " & rs("tb1_HCD") _
                        , "")
                    SQLcmn2 &= ",H4221 =  " & Refer2("HENY0914", "H0063+H0123" _
                        , "NENDO = '" & rs("tb1_NENDO") & "'" _
                        & " And " & "TCD" & " = " & rs("tb1_TCD") _
                        & " And " & "HCD" & " = " & rs("tb1_HCD") _
                        , "")

                    ' PKSEQ limits each UPDATE to the row just read.
                    SQLcmn2 += " where PKSEQ = " & rs("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(SQLcmn2)
                End While
            End If


            ' This is reached only when nothing threw, so any normal return is True.
            result = True
        Catch ex As Exception
            ' The original exception is kept as the inner exception.
            Throw New Exception("H07更6 " & ex.Message, ex)
        Finally
            ' Disposing in Finally releases the reader on both success and failure.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

        Return result
    End Function

End Class

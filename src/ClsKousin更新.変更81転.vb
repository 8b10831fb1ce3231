' Recalculates selected figures on the HENY091 rows for one fiscal year, prefecture number and
' insurer number held on the class. Matching rows are read first. For each row an UPDATE is built
' whose values come from Refer2 lookups against 算出表A and from summed columns of 附表分解F, with a
' fixed set of columns forced to zero. Every lookup reuses the NENDO, TCD and HCD read from the
' row itself, so each source figure is tied to the same year and codes as the row it fills. The
' reader stays open while each UPDATE runs through _database.ExecuteSql, and the Finally block
' disposes it whether or not an error occurs.
Imports System
Imports System.Web
Imports System.Linq
Imports System.Drawing.Imaging
Imports System.Web.Script.Serialization
Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Partial Public Class ClsKousin更新


    ''' <summary>
    ''' Returns True whenever it returns normally, including when no rows match; every failure
    ''' reaches the caller as an exception instead of a False result.
    ''' </summary>
    Public Function 変更81転() As Boolean
        ' Declared outside the Try so the Finally block can dispose it. If ExecuteSql2 throws
        ' before assignment, it is still Nothing and the dispose is skipped.
        Dim dr As Odbc.OdbcDataReader = Nothing
        ' Set to True only after the whole loop has completed.
        Dim bolRet As Boolean = False

        Dim strSQL As String = ""

        ' Of all the columns selected here, only the PKSEQ, NENDO, TCD and HCD aliases are read
        ' back in the loop. The current values of the H columns are fetched but never used to
        ' compute anything.
        strSQL = "select "
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.H0001 as tb1_H0001"
        strSQL &= ",tb1.H0011 as tb1_H0011"
        strSQL &= ",tb1.H0012 as tb1_H0012"
        strSQL &= ",tb1.H0013 as tb1_H0013"
        strSQL &= ",tb1.H0014 as tb1_H0014"
        strSQL &= ",tb1.H0015 as tb1_H0015"
        strSQL &= ",tb1.H0016 as tb1_H0016"
        strSQL &= ",tb1.H0017 as tb1_H0017"
        strSQL &= ",tb1.H0018 as tb1_H0018"
        strSQL &= ",tb1.H0019 as tb1_H0019"
        strSQL &= ",tb1.H0021 as tb1_H0021"
        strSQL &= ",tb1.H0022 as tb1_H0022"
        strSQL &= ",tb1.H0023 as tb1_H0023"
        strSQL &= ",tb1.H0024 as tb1_H0024"
        strSQL &= ",tb1.H0025 as tb1_H0025"
        strSQL &= ",tb1.H0026 as tb1_H0026"
        strSQL &= ",tb1.H0027 as tb1_H0027"
        strSQL &= ",tb1.H0028 as tb1_H0028"
        strSQL &= ",tb1.H0029 as tb1_H0029"
        strSQL &= ",tb1.H0031 as tb1_H0031"
        strSQL &= ",tb1.H0032 as tb1_H0032"
        strSQL &= ",tb1.H0033 as tb1_H0033"
        strSQL &= ",tb1.H0034 as tb1_H0034"
        strSQL &= ",tb1.H0035 as tb1_H0035"
        strSQL &= ",tb1.H0036 as tb1_H0036"
        strSQL &= ",tb1.H0037 as tb1_H0037"
        strSQL &= ",tb1.H0038 as tb1_H0038"
        strSQL &= ",tb1.H0039 as tb1_H0039"
        strSQL &= ",tb1.H0041 as tb1_H0041"
        strSQL &= ",tb1.H0042 as tb1_H0042"
        strSQL &= ",tb1.H0043 as tb1_H0043"
        strSQL &= ",tb1.H0044 as tb1_H0044"
        strSQL &= ",tb1.H0045 as tb1_H0045"
        strSQL &= ",tb1.H0046 as tb1_H0046"
        strSQL &= ",tb1.H0047 as tb1_H0047"
        strSQL &= ",tb1.H0048 as tb1_H0048"
        strSQL &= ",tb1.H0049 as tb1_H0049"
        strSQL &= ",tb1.H0051 as tb1_H0051"
        strSQL &= ",tb1.H0052 as tb1_H0052"
        strSQL &= ",tb1.H0053 as tb1_H0053"
        strSQL &= ",tb1.H0054 as tb1_H0054"
        strSQL &= ",tb1.H0055 as tb1_H0055"
        strSQL &= ",tb1.H0056 as tb1_H0056"
        strSQL &= ",tb1.H0057 as tb1_H0057"
        strSQL &= ",tb1.H0058 as tb1_H0058"
        strSQL &= ",tb1.H0059 as tb1_H0059"
        strSQL &= ",tb1.H0061 as tb1_H0061"
        strSQL &= ",tb1.H0062 as tb1_H0062"
        strSQL &= ",tb1.H0071 as tb1_H0071"
        strSQL &= ",tb1.H0072 as tb1_H0072"
        strSQL &= ",tb1.H0073 as tb1_H0073"
        strSQL &= ",tb1.H0074 as tb1_H0074"
        strSQL &= ",tb1.H0075 as tb1_H0075"
        strSQL &= ",tb1.H0077 as tb1_H0077"
        strSQL &= ",tb1.H0078 as tb1_H0078"
        strSQL &= ",tb1.H0081 as tb1_H0081"
        strSQL &= ",tb1.H0082 as tb1_H0082"
        strSQL &= ",tb1.H0083 as tb1_H0083"
        strSQL &= ",tb1.H0084 as tb1_H0084"
        strSQL &= ",tb1.H0085 as tb1_H0085"
        strSQL &= ",tb1.H0087 as tb1_H0087"
        strSQL &= ",tb1.H0088 as tb1_H0088"
        strSQL &= ",tb1.H0091 as tb1_H0091"
        strSQL &= ",tb1.H0092 as tb1_H0092"
        strSQL &= ",tb1.H0093 as tb1_H0093"
        strSQL &= ",tb1.H0094 as tb1_H0094"
        strSQL &= ",tb1.H0095 as tb1_H0095"
        strSQL &= ",tb1.H0097 as tb1_H0097"
        strSQL &= ",tb1.H0098 as tb1_H0098"
        strSQL &= ",tb1.H0101 as tb1_H0101"
        strSQL &= ",tb1.H0102 as tb1_H0102"
        strSQL &= ",tb1.H0103 as tb1_H0103"
        strSQL &= ",tb1.H0104 as tb1_H0104"
        strSQL &= ",tb1.H0105 as tb1_H0105"
        strSQL &= ",tb1.H0107 as tb1_H0107"
        strSQL &= ",tb1.H0108 as tb1_H0108"
        strSQL &= ",tb1.H0111 as tb1_H0111"
        strSQL &= ",tb1.H0112 as tb1_H0112"
        strSQL &= ",tb1.H0113 as tb1_H0113"
        strSQL &= ",tb1.H0114 as tb1_H0114"
        strSQL &= ",tb1.H0115 as tb1_H0115"
        strSQL &= ",tb1.H0117 as tb1_H0117"
        strSQL &= ",tb1.H0118 as tb1_H0118"
        strSQL &= ",tb1.H0121 as tb1_H0121"
        strSQL &= ",tb1.H0122 as tb1_H0122"
        strSQL &= ",tb1.H0131 as tb1_H0131"
        strSQL &= ",tb1.H0132 as tb1_H0132"
        strSQL &= ",tb1.H0133 as tb1_H0133"
        strSQL &= ",tb1.H0134 as tb1_H0134"
        strSQL &= ",tb1.H0135 as tb1_H0135"
        strSQL &= ",tb1.H0136 as tb1_H0136"
        strSQL &= ",tb1.H0137 as tb1_H0137"
        strSQL &= ",tb1.H0138 as tb1_H0138"
        strSQL &= ",tb1.H0139 as tb1_H0139"
        strSQL &= ",tb1.H0141 as tb1_H0141"
        strSQL &= ",tb1.H0142 as tb1_H0142"
        strSQL &= ",tb1.H0143 as tb1_H0143"
        strSQL &= ",tb1.H0144 as tb1_H0144"
        strSQL &= ",tb1.H0145 as tb1_H0145"
        strSQL &= ",tb1.H0146 as tb1_H0146"
        strSQL &= ",tb1.H0147 as tb1_H0147"
        strSQL &= ",tb1.H0148 as tb1_H0148"
        strSQL &= ",tb1.H0149 as tb1_H0149"
        strSQL &= ",tb1.H0151 as tb1_H0151"
        strSQL &= ",tb1.H0152 as tb1_H0152"
        strSQL &= ",tb1.H0161 as tb1_H0161"
        strSQL &= ",tb1.H0162 as tb1_H0162"
        strSQL &= ",tb1.H0163 as tb1_H0163"
        strSQL &= ",tb1.H0164 as tb1_H0164"
        strSQL &= ",tb1.H0165 as tb1_H0165"
        strSQL &= ",tb1.H0166 as tb1_H0166"
        strSQL &= ",tb1.H0167 as tb1_H0167"
        strSQL &= ",tb1.H0168 as tb1_H0168"
        strSQL &= ",tb1.H0171 as tb1_H0171"
        strSQL &= ",tb1.H0172 as tb1_H0172"
        strSQL &= ",tb1.H0173 as tb1_H0173"
        strSQL &= ",tb1.H0174 as tb1_H0174"
        strSQL &= ",tb1.H0175 as tb1_H0175"
        strSQL &= ",tb1.H0176 as tb1_H0176"
        strSQL &= ",tb1.H0177 as tb1_H0177"
        strSQL &= ",tb1.H0178 as tb1_H0178"
        strSQL &= ",tb1.H0181 as tb1_H0181"
        strSQL &= ",tb1.H0182 as tb1_H0182"
        strSQL &= ",tb1.H0191 as tb1_H0191"
        strSQL &= ",tb1.H0192 as tb1_H0192"
        strSQL &= ",tb1.H0193 as tb1_H0193"
        strSQL &= " from HENY091 as tb1"
        ' FiscalYear is converted to text and any single quote in it is doubled before it is
        ' wrapped in quotes. PrefectureNumber and InsurerNumber are appended unquoted, so they are
        ' compared as numbers.
        strSQL &= " where tb1.NENDO =  " & "'" & Replace(CStr(FiscalYear), "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        Try
            dr = _database.ExecuteSql2(strSQL, -1)
            ' With no matching rows the loop is skipped and the method still reports success
            ' without changing anything.
            If dr.HasRows = True Then
                While dr.Read
                    ' strSQL is reused here because the select text has already been sent. Each
                    ' pass rebuilds it from scratch as one UPDATE for the current row.
                    strSQL = "UPDATE HENY091 SET "

                    ' Each 算出表A lookup reads a single column (T11, T12 and so on) from the record
                    ' whose NENDO, TCD and HCD match this row and whose DIV is 01. The text Refer2
                    ' returns is placed directly after the equals sign as the new value.
                    strSQL &= " H0011 =  " & Refer2("算出表A", "T11", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01", "")
                    strSQL &= ",H0012 =  " & Refer2("算出表A", "T12", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01", "")
                    ' Within each group, the columns numbered 4 and 9 (H0014, H0019, H0034, H0039
                    ' and so on) are overwritten with a literal 0 rather than looked up.
                    strSQL &= ",H0014 =  " & 0
                    strSQL &= ",H0015 =  " & Refer2("算出表A", "T14", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01", "")
                    strSQL &= ",H0016 =  " & Refer2("算出表A", "T15", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01", "")
                    strSQL &= ",H0019 =  " & 0
                    ' The 附表分解F lookups pass an aggregate such as sum(F0001) as the column, so
                    ' they total every matching record instead of reading one. Records with 給付割合
                    ' equal to 0 are excluded from the total. This group uses 療食区分 = 1 and
                    ' 該当１号２号区分 = 2 and fills H0031 to H0036.
                    strSQL &= ",H0031 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    strSQL &= ",H0032 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    strSQL &= ",H0034 =  " & 0
                    strSQL &= ",H0035 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    strSQL &= ",H0036 =  " & Refer2("附表分解F", "sum(F0006)", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    strSQL &= ",H0039 =  " & 0
                    ' These are the same sums as the H003x group but with 該当１号２号区分 = 4. For
                    ' example, the F0001 total for category 2 goes to H0031, and the F0001 total
                    ' for category 4 goes here to H0051.
                    strSQL &= ",H0051 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    strSQL &= ",H0052 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    strSQL &= ",H0054 =  " & 0
                    strSQL &= ",H0055 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    strSQL &= ",H0056 =  " & Refer2("附表分解F", "sum(F0006)", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    strSQL &= ",H0059 =  " & 0
                    ' The H007x block reads T211, T212 and T214 from 算出表A. H0073, H0077 and H0078
                    ' are selected but are not in this SET list, so they keep whatever value the
                    ' row already holds; the same applies to every other selected column not
                    ' assigned here.
                    strSQL &= ",H0071 =  " & Refer2("算出表A", "T211", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01", "")
                    strSQL &= ",H0072 =  " & Refer2("算出表A", "T212", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01", "")
                    strSQL &= ",H0074 =  " & 0
                    strSQL &= ",H0075 =  " & Refer2("算出表A", "T214", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01", "")
                    ' The 療食区分 = 2 groups mirror the 療食区分 = 1 groups: H009x uses category 2 and
                    ' H011x uses category 4. They set only the F0001, F0002 and F0005 sums, so no
                    ' F0006 total is written for these groups.
                    strSQL &= ",H0091 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    strSQL &= ",H0092 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    strSQL &= ",H0094 =  " & 0
                    strSQL &= ",H0095 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    strSQL &= ",H0111 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    strSQL &= ",H0112 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    strSQL &= ",H0114 =  " & 0
                    strSQL &= ",H0115 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    ' H0141 to H0146 come from 算出表A columns T411, T412, T414 and T415, with H0144
                    ' and H0149 zeroed. They use the same DIV = 01 filter as the other 算出表A
                    ' lookups.
                    strSQL &= ",H0141 =  " & Refer2("算出表A", "T411", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01", "")
                    strSQL &= ",H0142 =  " & Refer2("算出表A", "T412", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01", "")
                    strSQL &= ",H0144 =  " & 0
                    strSQL &= ",H0145 =  " & Refer2("算出表A", "T414", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01", "")
                    strSQL &= ",H0146 =  " & Refer2("算出表A", "T415", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01", "")
                    strSQL &= ",H0149 =  " & 0
                    ' H0171 to H0176 follow the same pattern from T511, T512, T514 and T515, with
                    ' H0174 zeroed. This is the last group of assignments before the WHERE clause.
                    strSQL &= ",H0171 =  " & Refer2("算出表A", "T511", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01", "")
                    strSQL &= ",H0172 =  " & Refer2("算出表A", "T512", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01", "")
                    strSQL &= ",H0174 =  " & 0
                    strSQL &= ",H0175 =  " & Refer2("算出表A", "T514", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01", "")
                    strSQL &= ",H0176 =  " & Refer2("算出表A", "T515", "NENDO = '" & dr.Item("tb1_NENDO") & "' And TCD = " & dr.Item("tb1_TCD") & " And HCD = " & dr.Item("tb1_HCD") & " And DIV = 01", "")

                    ' The UPDATE targets only the row whose PKSEQ was just read, so the values
                    ' computed for one row's year and codes are written back to that row.
                    strSQL += " where PKSEQ = " & dr.Item("tb1_PKSEQ") & ";"

                    ' Each UPDATE is sent as soon as it is built, while the reader is still open
                    ' on the select. The loop therefore relies on _database accepting a statement
                    ' while that reader is active.
                    _database.ExecuteSql(strSQL, -1)
                End While
            End If

            bolRet = True
        Catch ex As Exception
            ' Any error from the select, a lookup or an update is rethrown with the method name
            ' prefixed to its message. The original exception is kept as InnerException, so the
            ' caller can still see which step failed.
            Throw New Exception("変更81転 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, releasing the reader after the last UPDATE or
            ' after the exception.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' Execution reaches this point only when no exception occurred, so the value returned here
        ' is always True.
        Return bolRet
    End Function


End Class

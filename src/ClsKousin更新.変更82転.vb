Imports System.Math
Imports System.Data.Odbc
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Partial Public Class ClsKousin更新

    ''' <summary>
    ''' Refills each HENY0912 row of FiscalYear, PrefectureNumber and InsurerNumber with figures
    ''' from 算出表A and sums from 附表分解F, all for DIV 02, and zeros one column per block. Returns True
    ''' or throws with the method name prefixed, so False never reaches the caller.
    ''' </summary>
    Public Function 変更82転() As Boolean
        Dim rdr1 As OdbcDataReader = Nothing
        Dim RtnSts As Boolean = False
        Dim sqlstr As String

        '変更82転
        '保険者番号
        sqlstr = "select "
        sqlstr += " tb1.PKSEQ as tb1_PKSEQ"
        sqlstr += ",tb1.NENDO as tb1_NENDO"
        sqlstr += ",tb1.TCD as tb1_TCD"
        sqlstr += ",tb1.HCD as tb1_HCD"
        sqlstr += ",tb1.H0001 as tb1_H0001"
        sqlstr += ",tb1.H0011 as tb1_H0011"
        sqlstr += ",tb1.H0012 as tb1_H0012"
        sqlstr += ",tb1.H0013 as tb1_H0013"
        sqlstr += ",tb1.H0014 as tb1_H0014"
        sqlstr += ",tb1.H0015 as tb1_H0015"
        sqlstr += ",tb1.H0016 as tb1_H0016"
        sqlstr += ",tb1.H0017 as tb1_H0017"
        sqlstr += ",tb1.H0018 as tb1_H0018"
        sqlstr += ",tb1.H0021 as tb1_H0021"
        sqlstr += ",tb1.H0022 as tb1_H0022"
        sqlstr += ",tb1.H0023 as tb1_H0023"
        sqlstr += ",tb1.H0024 as tb1_H0024"
        sqlstr += ",tb1.H0025 as tb1_H0025"
        sqlstr += ",tb1.H0026 as tb1_H0026"
        sqlstr += ",tb1.H0027 as tb1_H0027"
        sqlstr += ",tb1.H0028 as tb1_H0028"
        sqlstr += ",tb1.H0031 as tb1_H0031"
        sqlstr += ",tb1.H0032 as tb1_H0032"
        sqlstr += ",tb1.H0033 as tb1_H0033"
        sqlstr += ",tb1.H0034 as tb1_H0034"
        sqlstr += ",tb1.H0035 as tb1_H0035"
        sqlstr += ",tb1.H0036 as tb1_H0036"
        sqlstr += ",tb1.H0037 as tb1_H0037"
        sqlstr += ",tb1.H0038 as tb1_H0038"
        sqlstr += ",tb1.H0041 as tb1_H0041"
        sqlstr += ",tb1.H0042 as tb1_H0042"
        sqlstr += ",tb1.H0043 as tb1_H0043"
        sqlstr += ",tb1.H0044 as tb1_H0044"
        sqlstr += ",tb1.H0045 as tb1_H0045"
        sqlstr += ",tb1.H0046 as tb1_H0046"
        sqlstr += ",tb1.H0047 as tb1_H0047"
        sqlstr += ",tb1.H0048 as tb1_H0048"
        sqlstr += ",tb1.H0051 as tb1_H0051"
        sqlstr += ",tb1.H0052 as tb1_H0052"
        sqlstr += ",tb1.H0053 as tb1_H0053"
        sqlstr += ",tb1.H0054 as tb1_H0054"
        sqlstr += ",tb1.H0055 as tb1_H0055"
        sqlstr += ",tb1.H0056 as tb1_H0056"
        sqlstr += ",tb1.H0057 as tb1_H0057"
        sqlstr += ",tb1.H0058 as tb1_H0058"
        sqlstr += ",tb1.H0061 as tb1_H0061"
        sqlstr += ",tb1.H0062 as tb1_H0062"
        sqlstr += ",tb1.H0071 as tb1_H0071"
        sqlstr += ",tb1.H0072 as tb1_H0072"
        sqlstr += ",tb1.H0073 as tb1_H0073"
        sqlstr += ",tb1.H0074 as tb1_H0074"
        sqlstr += ",tb1.H0075 as tb1_H0075"
        sqlstr += ",tb1.H0077 as tb1_H0077"
        sqlstr += ",tb1.H0078 as tb1_H0078"
        sqlstr += ",tb1.H0081 as tb1_H0081"
        sqlstr += ",tb1.H0082 as tb1_H0082"
        sqlstr += ",tb1.H0083 as tb1_H0083"
        sqlstr += ",tb1.H0084 as tb1_H0084"
        sqlstr += ",tb1.H0085 as tb1_H0085"
        sqlstr += ",tb1.H0087 as tb1_H0087"
        sqlstr += ",tb1.H0088 as tb1_H0088"
        sqlstr += ",tb1.H0091 as tb1_H0091"
        sqlstr += ",tb1.H0092 as tb1_H0092"
        sqlstr += ",tb1.H0093 as tb1_H0093"
        sqlstr += ",tb1.H0094 as tb1_H0094"
        sqlstr += ",tb1.H0095 as tb1_H0095"
        sqlstr += ",tb1.H0097 as tb1_H0097"
        sqlstr += ",tb1.H0098 as tb1_H0098"
        sqlstr += ",tb1.H0101 as tb1_H0101"
        sqlstr += ",tb1.H0102 as tb1_H0102"
        sqlstr += ",tb1.H0103 as tb1_H0103"
        sqlstr += ",tb1.H0104 as tb1_H0104"
        sqlstr += ",tb1.H0105 as tb1_H0105"
        sqlstr += ",tb1.H0107 as tb1_H0107"
        sqlstr += ",tb1.H0108 as tb1_H0108"
        sqlstr += ",tb1.H0111 as tb1_H0111"
        sqlstr += ",tb1.H0112 as tb1_H0112"
        sqlstr += ",tb1.H0113 as tb1_H0113"
        sqlstr += ",tb1.H0114 as tb1_H0114"
        sqlstr += ",tb1.H0115 as tb1_H0115"
        sqlstr += ",tb1.H0117 as tb1_H0117"
        sqlstr += ",tb1.H0118 as tb1_H0118"
        sqlstr += ",tb1.H0121 as tb1_H0121"
        sqlstr += ",tb1.H0122 as tb1_H0122"
        sqlstr += ",tb1.H0131 as tb1_H0131"
        sqlstr += ",tb1.H0132 as tb1_H0132"
        sqlstr += ",tb1.H0133 as tb1_H0133"
        sqlstr += ",tb1.H0134 as tb1_H0134"
        sqlstr += ",tb1.H0135 as tb1_H0135"
        sqlstr += ",tb1.H0136 as tb1_H0136"
        sqlstr += ",tb1.H0137 as tb1_H0137"
        sqlstr += ",tb1.H0138 as tb1_H0138"
        sqlstr += ",tb1.H0141 as tb1_H0141"
        sqlstr += ",tb1.H0142 as tb1_H0142"
        sqlstr += ",tb1.H0143 as tb1_H0143"
        sqlstr += ",tb1.H0144 as tb1_H0144"
        sqlstr += ",tb1.H0145 as tb1_H0145"
        sqlstr += ",tb1.H0146 as tb1_H0146"
        sqlstr += ",tb1.H0147 as tb1_H0147"
        sqlstr += ",tb1.H0148 as tb1_H0148"
        sqlstr += ",tb1.H0151 as tb1_H0151"
        sqlstr += ",tb1.H0152 as tb1_H0152"
        sqlstr += ",tb1.H0161 as tb1_H0161"
        sqlstr += ",tb1.H0162 as tb1_H0162"
        sqlstr += ",tb1.H0163 as tb1_H0163"
        sqlstr += ",tb1.H0164 as tb1_H0164"
        sqlstr += ",tb1.H0165 as tb1_H0165"
        sqlstr += ",tb1.H0166 as tb1_H0166"
        sqlstr += ",tb1.H0167 as tb1_H0167"
        sqlstr += ",tb1.H0168 as tb1_H0168"
        sqlstr += ",tb1.H0171 as tb1_H0171"
        sqlstr += ",tb1.H0172 as tb1_H0172"
        sqlstr += ",tb1.H0173 as tb1_H0173"
        sqlstr += ",tb1.H0174 as tb1_H0174"
        sqlstr += ",tb1.H0175 as tb1_H0175"
        sqlstr += ",tb1.H0176 as tb1_H0176"
        sqlstr += ",tb1.H0177 as tb1_H0177"
        sqlstr += ",tb1.H0178 as tb1_H0178"
        sqlstr += ",tb1.H0181 as tb1_H0181"
        sqlstr += ",tb1.H0182 as tb1_H0182"
        sqlstr += ",tb1.H0191 as tb1_H0191"
        sqlstr += ",tb1.H0192 as tb1_H0192"
        sqlstr += ",tb1.H0193 as tb1_H0193"
        sqlstr += " from HENY0912 as tb1"
        ' NENDO is compared as quoted text built from the FiscalYear Date, while TCD and HCD are
        ' compared as numbers.
        sqlstr += " where tb1.NENDO = '" & FiscalYear & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        Try
            ' No parameters are passed; every value is already written into the statement text.
            rdr1 = _database.ExecuteSql2(sqlstr, -1)
            ' With no matching row nothing is updated and the method still returns True.
            If rdr1.HasRows Then
                While rdr1.Read
                    ' sqlstr is reused: once the reader is open the select text is no longer
                    ' needed, so each row overwrites it with its own UPDATE.
                    sqlstr = "UPDATE HENY0912 SET "
                    ' Each 算出表A lookup uses the row's own NENDO, TCD and HCD with DIV 02. The
                    ' target and source numbers do not line up one to one: H0011←T11 and
                    ' H0012←T12, but H0015←T14 and H0016←T15.
                    sqlstr += " H0011 =  " & Refer2("算出表A", "T11", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02", "")
                    sqlstr += ",H0012 =  " & Refer2("算出表A", "T12", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02", "")
                    ' The fourth column of every block is set to 0 here and below: H0014, H0034,
                    ' H0054, H0074, H0094, H0114, H0144 and H0174. Columns left out of the SET
                    ' list, such as H0013, keep their stored values.
                    sqlstr += ",H0014 =  " & "0" '該当なし
                    sqlstr += ",H0015 =  " & Refer2("算出表A", "T14", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02", "")
                    sqlstr += ",H0016 =  " & Refer2("算出表A", "T15", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02", "")
                    ' This block sums breakdown rows with 療食区分 1, 該当１号２号区分 2 and nonzero 給付割合,
                    ' passing the aggregate as the column argument: H0031←sum(F0001),
                    ' H0032←sum(F0002), H0035←sum(F0005), H0036←sum(F0006).
                    sqlstr += ",H0031 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    sqlstr += ",H0032 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    sqlstr += ",H0034 =  " & "0" '該当なし日数
                    sqlstr += ",H0035 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    sqlstr += ",H0036 =  " & Refer2("附表分解F", "sum(F0006)", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02 And 療食区分 = 1 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    ' Same four sums as the H0031 block, but over rows with 該当１号２号区分 4, written to
                    ' H0051, H0052, H0055 and H0056.
                    sqlstr += ",H0051 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    sqlstr += ",H0052 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    sqlstr += ",H0054 =  " & "0" '該当なし日数
                    sqlstr += ",H0055 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    sqlstr += ",H0056 =  " & Refer2("附表分解F", "sum(F0006)", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02 And 療食区分 = 1 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    ' This 算出表A block fills only three columns: H0071←T211, H0072←T212,
                    ' H0075←T214, with H0074 zeroed; no fourth value is looked up.
                    sqlstr += ",H0071 =  " & Refer2("算出表A", "T211", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02", "")
                    sqlstr += ",H0072 =  " & Refer2("算出表A", "T212", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02", "")
                    sqlstr += ",H0074 =  " & "0" '該当なし日数
                    sqlstr += ",H0075 =  " & Refer2("算出表A", "T214", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02", "")
                    ' 療食区分 2 and 該当１号２号区分 2, with three sums instead of four: H0091←F0001,
                    ' H0092←F0002, H0095←F0005.
                    sqlstr += ",H0091 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    sqlstr += ",H0092 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    sqlstr += ",H0094 =  " & "0" '該当なし日数
                    sqlstr += ",H0095 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02 And 療食区分 = 2 And 該当１号２号区分 = 2 And 給付割合<>0", "")
                    ' Same three sums as the H0091 block, but for 該当１号２号区分 4, written to H0111,
                    ' H0112 and H0115.
                    sqlstr += ",H0111 =  " & Refer2("附表分解F", "sum(F0001)", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    sqlstr += ",H0112 =  " & Refer2("附表分解F", "sum(F0002)", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    sqlstr += ",H0114 =  " & "0" '該当なし日数
                    sqlstr += ",H0115 =  " & Refer2("附表分解F", "sum(F0005)", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02 And 療食区分 = 2 And 該当１号２号区分 = 4 And 給付割合<>0", "")
                    ' Four 算出表A values again: H0141←T411, H0142←T412, H0145←T414, H0146←T415, with
                    ' H0144 zeroed.
                    sqlstr += ",H0141 =  " & Refer2("算出表A", "T411", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02", "")
                    sqlstr += ",H0142 =  " & Refer2("算出表A", "T412", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02", "")
                    sqlstr += ",H0144 =  " & "0" '該当なし日数
                    sqlstr += ",H0145 =  " & Refer2("算出表A", "T414", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02", "")
                    sqlstr += ",H0146 =  " & Refer2("算出表A", "T415", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02", "")
                    ' Same pattern with T511, T512, T514 and T515 into H0171, H0172, H0175 and
                    ' H0176.
                    sqlstr += ",H0171 =  " & Refer2("算出表A", "T511", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02", "")
                    sqlstr += ",H0172 =  " & Refer2("算出表A", "T512", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02", "")
                    sqlstr += ",H0174 =  " & "0" '該当なし日数
                    sqlstr += ",H0175 =  " & Refer2("算出表A", "T514", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02", "")
                    sqlstr += ",H0176 =  " & Refer2("算出表A", "T515", "NENDO = '" & rdr1.Item("tb1_NENDO") & "' And TCD = " & rdr1.Item("tb1_TCD") & " And HCD = " & rdr1.Item("tb1_HCD") & " And DIV = 02", "")
                    ' The lookup results are concatenated without quotes, so each goes into the
                    ' SQL as a numeric literal. The row is picked by its own PKSEQ.
                    sqlstr += " where PKSEQ = " & rdr1.Item("tb1_PKSEQ") & ";"
                    ' Per row this runs 29 Refer2 lookups and then one UPDATE that sets 37 columns
                    ' (29 looked up, 8 zeroed), all while rdr1 is still open.
                    _database.ExecuteSql(sqlstr, -1)
                End While
            End If
            ' Set only after every row has been updated; an error in any lookup or update jumps to
            ' Catch first.
            RtnSts = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original error stays as the inner
            ' exception.
            Throw New Exception("変更82転 " & ex.Message, ex)
        Finally
            ' Disposed on success and on failure alike.
            If rdr1 IsNot Nothing Then rdr1.Dispose()
        End Try

        ' Because every failure throws, the only value that reaches the caller is True.
        Return RtnSts
    End Function

End Class

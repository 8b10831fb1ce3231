' Refreshes each HENY0914 row matching the current FiscalYear, PrefectureNumber and InsurerNumber
' with figures pulled from 算出表A and 附表分解F, filtered by the row's own NENDO, TCD and HCD and by DIV
' = 04. A reader walks the selected rows, and for each one a single UPDATE is built as text and
' run through _database.ExecuteSql, keyed on the row's PKSEQ. Every lookup goes through Refer2,
' and its result is pasted into the SET list as a literal. Failures are rethrown with the method
' name prefixed, and the reader is disposed on every exit path. Option Strict Off is what lets the
' Object values returned by the reader's indexer be joined with strings by & throughout.
Option Strict Off
Imports System.Data.Odbc

Partial Public Class ClsKousin更新

    '---------------------------------------------------------------------
    '　機能：HENY0914（集計表３_y）更新
    '　引数：(In)    なし
    '　戻値：           True = 正常終了（異常時は例外）
    '---------------------------------------------------------------------
    Public Function 変更84転() As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader, for example when it throws before assigning one.
        Dim OdbcDataReader1 As OdbcDataReader = Nothing
        Dim flag As Boolean = False

        Dim SQLcmd As String = "select "

        ' Each column gets a tb1_ alias, and the loop reads values back under those names.
        ' tb1_PKSEQ keys the UPDATE, while tb1_NENDO, tb1_TCD and tb1_HCD go into every lookup
        ' filter. Renaming an alias here means renaming it in the loop too.
        SQLcmd &= " tb1.PKSEQ as tb1_PKSEQ"
        SQLcmd &= ",tb1.NENDO as tb1_NENDO"
        SQLcmd &= ",tb1.TCD as tb1_TCD"
        SQLcmd &= ",tb1.HCD as tb1_HCD"
        SQLcmd &= ",tb1.H0001 as tb1_H0001"
        SQLcmd &= ",tb1.H0011 as tb1_H0011"
        SQLcmd &= ",tb1.H0012 as tb1_H0012"
        SQLcmd &= ",tb1.H0013 as tb1_H0013"
        SQLcmd &= ",tb1.H0014 as tb1_H0014"
        SQLcmd &= ",tb1.H0015 as tb1_H0015"
        SQLcmd &= ",tb1.H0016 as tb1_H0016"
        SQLcmd &= ",tb1.H0017 as tb1_H0017"
        SQLcmd &= ",tb1.H0018 as tb1_H0018"
        SQLcmd &= ",tb1.H0021 as tb1_H0021"
        SQLcmd &= ",tb1.H0022 as tb1_H0022"
        SQLcmd &= ",tb1.H0023 as tb1_H0023"
        SQLcmd &= ",tb1.H0024 as tb1_H0024"
        SQLcmd &= ",tb1.H0025 as tb1_H0025"
        SQLcmd &= ",tb1.H0026 as tb1_H0026"
        SQLcmd &= ",tb1.H0027 as tb1_H0027"
        SQLcmd &= ",tb1.H0028 as tb1_H0028"
        SQLcmd &= ",tb1.H0031 as tb1_H0031"
        SQLcmd &= ",tb1.H0032 as tb1_H0032"
        SQLcmd &= ",tb1.H0033 as tb1_H0033"
        SQLcmd &= ",tb1.H0034 as tb1_H0034"
        SQLcmd &= ",tb1.H0035 as tb1_H0035"
        SQLcmd &= ",tb1.H0036 as tb1_H0036"
        SQLcmd &= ",tb1.H0037 as tb1_H0037"
        SQLcmd &= ",tb1.H0038 as tb1_H0038"
        SQLcmd &= ",tb1.H0041 as tb1_H0041"
        SQLcmd &= ",tb1.H0042 as tb1_H0042"
        SQLcmd &= ",tb1.H0043 as tb1_H0043"
        SQLcmd &= ",tb1.H0044 as tb1_H0044"
        SQLcmd &= ",tb1.H0045 as tb1_H0045"
        SQLcmd &= ",tb1.H0046 as tb1_H0046"
        SQLcmd &= ",tb1.H0047 as tb1_H0047"
        SQLcmd &= ",tb1.H0048 as tb1_H0048"
        SQLcmd &= ",tb1.H0051 as tb1_H0051"
        SQLcmd &= ",tb1.H0052 as tb1_H0052"
        SQLcmd &= ",tb1.H0053 as tb1_H0053"
        SQLcmd &= ",tb1.H0054 as tb1_H0054"
        SQLcmd &= ",tb1.H0055 as tb1_H0055"
        SQLcmd &= ",tb1.H0056 as tb1_H0056"
        SQLcmd &= ",tb1.H0057 as tb1_H0057"
        SQLcmd &= ",tb1.H0058 as tb1_H0058"
        SQLcmd &= ",tb1.H0061 as tb1_H0061"
        SQLcmd &= ",tb1.H0062 as tb1_H0062"
        SQLcmd &= ",tb1.H0071 as tb1_H0071"
        SQLcmd &= ",tb1.H0072 as tb1_H0072"
        SQLcmd &= ",tb1.H0073 as tb1_H0073"
        SQLcmd &= ",tb1.H0074 as tb1_H0074"
        SQLcmd &= ",tb1.H0075 as tb1_H0075"
        SQLcmd &= ",tb1.H0077 as tb1_H0077"
        SQLcmd &= ",tb1.H0078 as tb1_H0078"
        SQLcmd &= ",tb1.H0081 as tb1_H0081"
        SQLcmd &= ",tb1.H0082 as tb1_H0082"
        SQLcmd &= ",tb1.H0083 as tb1_H0083"
        SQLcmd &= ",tb1.H0084 as tb1_H0084"
        SQLcmd &= ",tb1.H0085 as tb1_H0085"
        SQLcmd &= ",tb1.H0087 as tb1_H0087"
        SQLcmd &= ",tb1.H0088 as tb1_H0088"
        SQLcmd &= ",tb1.H0091 as tb1_H0091"
        SQLcmd &= ",tb1.H0092 as tb1_H0092"
        SQLcmd &= ",tb1.H0093 as tb1_H0093"
        SQLcmd &= ",tb1.H0094 as tb1_H0094"
        SQLcmd &= ",tb1.H0095 as tb1_H0095"
        SQLcmd &= ",tb1.H0097 as tb1_H0097"
        SQLcmd &= ",tb1.H0098 as tb1_H0098"
        SQLcmd &= ",tb1.H0101 as tb1_H0101"
        SQLcmd &= ",tb1.H0102 as tb1_H0102"
        SQLcmd &= ",tb1.H0103 as tb1_H0103"
        SQLcmd &= ",tb1.H0104 as tb1_H0104"
        SQLcmd &= ",tb1.H0105 as tb1_H0105"
        SQLcmd &= ",tb1.H0107 as tb1_H0107"
        SQLcmd &= ",tb1.H0108 as tb1_H0108"
        SQLcmd &= ",tb1.H0111 as tb1_H0111"
        SQLcmd &= ",tb1.H0112 as tb1_H0112"
        SQLcmd &= ",tb1.H0113 as tb1_H0113"
        SQLcmd &= ",tb1.H0114 as tb1_H0114"
        SQLcmd &= ",tb1.H0115 as tb1_H0115"
        SQLcmd &= ",tb1.H0117 as tb1_H0117"
        SQLcmd &= ",tb1.H0118 as tb1_H0118"
        SQLcmd &= ",tb1.H0121 as tb1_H0121"
        SQLcmd &= ",tb1.H0122 as tb1_H0122"
        SQLcmd &= ",tb1.H0131 as tb1_H0131"
        SQLcmd &= ",tb1.H0132 as tb1_H0132"
        SQLcmd &= ",tb1.H0133 as tb1_H0133"
        SQLcmd &= ",tb1.H0134 as tb1_H0134"
        SQLcmd &= ",tb1.H0135 as tb1_H0135"
        SQLcmd &= ",tb1.H0136 as tb1_H0136"
        SQLcmd &= ",tb1.H0137 as tb1_H0137"
        SQLcmd &= ",tb1.H0138 as tb1_H0138"
        SQLcmd &= ",tb1.H0141 as tb1_H0141"
        SQLcmd &= ",tb1.H0142 as tb1_H0142"
        SQLcmd &= ",tb1.H0143 as tb1_H0143"
        SQLcmd &= ",tb1.H0144 as tb1_H0144"
        SQLcmd &= ",tb1.H0145 as tb1_H0145"
        SQLcmd &= ",tb1.H0146 as tb1_H0146"
        SQLcmd &= ",tb1.H0147 as tb1_H0147"
        SQLcmd &= ",tb1.H0148 as tb1_H0148"
        SQLcmd &= ",tb1.H0151 as tb1_H0151"
        SQLcmd &= ",tb1.H0152 as tb1_H0152"
        SQLcmd &= ",tb1.H0161 as tb1_H0161"
        SQLcmd &= ",tb1.H0162 as tb1_H0162"
        SQLcmd &= ",tb1.H0163 as tb1_H0163"
        SQLcmd &= ",tb1.H0164 as tb1_H0164"
        SQLcmd &= ",tb1.H0165 as tb1_H0165"
        SQLcmd &= ",tb1.H0166 as tb1_H0166"
        SQLcmd &= ",tb1.H0167 as tb1_H0167"
        SQLcmd &= ",tb1.H0168 as tb1_H0168"
        SQLcmd &= ",tb1.H0171 as tb1_H0171"
        SQLcmd &= ",tb1.H0172 as tb1_H0172"
        SQLcmd &= ",tb1.H0173 as tb1_H0173"
        SQLcmd &= ",tb1.H0174 as tb1_H0174"
        SQLcmd &= ",tb1.H0175 as tb1_H0175"
        SQLcmd &= ",tb1.H0176 as tb1_H0176"
        SQLcmd &= ",tb1.H0177 as tb1_H0177"
        SQLcmd &= ",tb1.H0178 as tb1_H0178"
        SQLcmd &= ",tb1.H0181 as tb1_H0181"
        SQLcmd &= ",tb1.H0182 as tb1_H0182"
        SQLcmd &= ",tb1.H0191 as tb1_H0191"
        SQLcmd &= ",tb1.H0192 as tb1_H0192"
        SQLcmd &= ",tb1.H0193 as tb1_H0193"
        SQLcmd &= " from HENY0914 as tb1"
        ' NENDO is compared as a quoted string with any apostrophe doubled, so a year text of AB'C
        ' becomes 'AB''C'. TCD and HCD are compared as bare numbers from ToString, so the query
        ' matches only rows of this year, prefecture and insurer.
        SQLcmd &= " where tb1.NENDO = '" & Replace(CStr(FiscalYear), "'", "''") & "' and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString & ";"

        Try
            ' Rows come back as a forward-only reader that stays open while the UPDATEs below are
            ' issued.
            OdbcDataReader1 = _database.ExecuteSql2(SQLcmd, -1)

            ' When nothing matches, no UPDATE is sent and the method still returns True.
            If OdbcDataReader1.HasRows Then
                ' Each selected row gets its own UPDATE, so the number of statements sent equals
                ' the number of matching rows.
                While OdbcDataReader1.Read

                    ' SQLcmd is reused for the UPDATE text. The select text is no longer needed
                    ' once the reader is open.
                    SQLcmd = "UPDATE HENY0914 SET "
                    ' Refer2 receives a table, a column or aggregate expression, a filter and an
                    ' empty string, and its result is converted with CStr. The filter rebuilds the
                    ' row's NENDO in quotes and TCD/HCD unquoted, so each value comes from the
                    ' same year, prefecture and insurer as the row being updated.
                    SQLcmd &= " H0011 =  " & CStr(Refer2("算出表A", "T11", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04", ""))
                    SQLcmd &= ",H0012 =  " & CStr(Refer2("算出表A", "T12", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04", ""))
                    ' The fourth column of each block is always written as 0. The following source
                    ' columns are therefore shifted by one: T14 lands in H0015 and T15 in H0016,
                    ' not in H0014 and H0015.
                    SQLcmd &= ",H0014 =  " & 0
                    SQLcmd &= ",H0015 =  " & CStr(Refer2("算出表A", "T14", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04", ""))
                    SQLcmd &= ",H0016 =  " & CStr(Refer2("算出表A", "T15", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04", ""))
                    ' The 附表分解F sums fill four blocks from two switches. 療食区分 1 with 該当１号２号区分 1 or
                    ' 2 fills H003x, and with 3 or 4 fills H005x. 療食区分 2 fills H009x and H011x the
                    ' same way. Rows with 給付割合 = 0 are left out of every sum.
                    SQLcmd &= ",H0031 =  " & CStr(Refer2("附表分解F", "sum(F0001)", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04 And 療食区分 = 1 And 該当１号２号区分 in(1,2) And 給付割合<>0", ""))
                    SQLcmd &= ",H0032 =  " & CStr(Refer2("附表分解F", "sum(F0002)", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04 And 療食区分 = 1 And 該当１号２号区分 in(1,2) And 給付割合<>0", ""))
                    ' As in the 算出表A blocks, F0005 goes to H0035 and F0006 to H0036, with H0034
                    ' zeroed between them.
                    SQLcmd &= ",H0034 =  " & 0
                    SQLcmd &= ",H0035 =  " & CStr(Refer2("附表分解F", "sum(F0005)", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04 And 療食区分 = 1 And 該当１号２号区分 in(1,2) And 給付割合<>0", ""))
                    SQLcmd &= ",H0036 =  " & CStr(Refer2("附表分解F", "sum(F0006)", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04 And 療食区分 = 1 And 該当１号２号区分 in(1,2) And 給付割合<>0", ""))
                    ' Same four sums as the H003x block. The only change is the 該当１号２号区分 range, 3
                    ' or 4 instead of 1 or 2.
                    SQLcmd &= ",H0051 =  " & CStr(Refer2("附表分解F", "sum(F0001)", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04 And 療食区分 = 1 And 該当１号２号区分 in(3,4) And 給付割合<>0", ""))
                    SQLcmd &= ",H0052 =  " & CStr(Refer2("附表分解F", "sum(F0002)", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04 And 療食区分 = 1 And 該当１号２号区分 in(3,4) And 給付割合<>0", ""))
                    SQLcmd &= ",H0054 =  " & 0
                    SQLcmd &= ",H0055 =  " & CStr(Refer2("附表分解F", "sum(F0005)", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04 And 療食区分 = 1 And 該当１号２号区分 in(3,4) And 給付割合<>0", ""))
                    SQLcmd &= ",H0056 =  " & CStr(Refer2("附表分解F", "sum(F0006)", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04 And 療食区分 = 1 And 該当１号２号区分 in(3,4) And 給付割合<>0", ""))
                    ' This 算出表A block carries T211, T212 and T214 into H0071, H0072 and H0075,
                    ' with H0074 zeroed. It has no fifth source column, so H0076 is not written by
                    ' this statement.
                    SQLcmd &= ",H0071 =  " & CStr(Refer2("算出表A", "T211", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04", ""))
                    SQLcmd &= ",H0072 =  " & CStr(Refer2("算出表A", "T212", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04", ""))
                    SQLcmd &= ",H0074 =  " & 0
                    SQLcmd &= ",H0075 =  " & CStr(Refer2("算出表A", "T214", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04", ""))
                    ' For 療食区分 2 only F0001, F0002 and F0005 are summed. H0096 and, below, H0116
                    ' keep whatever value the row already had.
                    SQLcmd &= ",H0091 =  " & CStr(Refer2("附表分解F", "sum(F0001)", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04 And 療食区分 = 2 And 該当１号２号区分 in(1,2) And 給付割合<>0", ""))
                    SQLcmd &= ",H0092 =  " & CStr(Refer2("附表分解F", "sum(F0002)", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04 And 療食区分 = 2 And 該当１号２号区分 in(1,2) And 給付割合<>0", ""))
                    SQLcmd &= ",H0094 =  " & 0
                    SQLcmd &= ",H0095 =  " & CStr(Refer2("附表分解F", "sum(F0005)", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04 And 療食区分 = 2 And 該当１号２号区分 in(1,2) And 給付割合<>0", ""))
                    SQLcmd &= ",H0111 =  " & CStr(Refer2("附表分解F", "sum(F0001)", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04 And 療食区分 = 2 And 該当１号２号区分 in(3,4) And 給付割合<>0", ""))
                    SQLcmd &= ",H0112 =  " & CStr(Refer2("附表分解F", "sum(F0002)", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04 And 療食区分 = 2 And 該当１号２号区分 in(3,4) And 給付割合<>0", ""))
                    SQLcmd &= ",H0114 =  " & 0
                    SQLcmd &= ",H0115 =  " & CStr(Refer2("附表分解F", "sum(F0005)", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04 And 療食区分 = 2 And 該当１号２号区分 in(3,4) And 給付割合<>0", ""))
                    ' The T4xx and T5xx blocks follow the H001x layout: T?11 and T?12 go straight
                    ' across, the fourth column is zeroed, and T?14 and T?15 move up one column.
                    SQLcmd &= ",H0141 =  " & CStr(Refer2("算出表A", "T411", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04", ""))
                    SQLcmd &= ",H0142 =  " & CStr(Refer2("算出表A", "T412", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04", ""))
                    SQLcmd &= ",H0144 =  " & 0
                    SQLcmd &= ",H0145 =  " & CStr(Refer2("算出表A", "T414", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04", ""))
                    SQLcmd &= ",H0146 =  " & CStr(Refer2("算出表A", "T415", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04", ""))
                    SQLcmd &= ",H0171 =  " & CStr(Refer2("算出表A", "T511", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04", ""))
                    SQLcmd &= ",H0172 =  " & CStr(Refer2("算出表A", "T512", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04", ""))
                    SQLcmd &= ",H0174 =  " & 0
                    SQLcmd &= ",H0175 =  " & CStr(Refer2("算出表A", "T514", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04", ""))
                    SQLcmd &= ",H0176 =  " & CStr(Refer2("算出表A", "T515", "NENDO = '" & OdbcDataReader1("tb1_NENDO") & "' And TCD = " & OdbcDataReader1("tb1_TCD") & " And HCD = " & OdbcDataReader1("tb1_HCD") & " And DIV = 04", ""))
                    ' The WHERE uses the PKSEQ value read from this row, so each statement changes
                    ' only the one row it was built from.
                    SQLcmd += " where PKSEQ = " & OdbcDataReader1("tb1_PKSEQ") & ";"

                    ' Each UPDATE runs immediately while the reader is still positioned on its
                    ' row. If a later row fails, the updates already issued for earlier rows are
                    ' not undone by this method.
                    _database.ExecuteSql(SQLcmd, -1)
                End While
            End If

            ' The only normal exit, reached after all matching rows have been processed. Any
            ' failure leaves through the Catch instead, so the caller never sees False.
            Return True
        Catch ex As Exception
            ' Prefixing the method name shows which update step failed. The original exception is
            ' kept as InnerException.
            Throw New Exception("変更84転 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure alike, releasing the reader only when one was
            ' obtained.
            If OdbcDataReader1 IsNot Nothing Then OdbcDataReader1.Dispose()
        End Try

    End Function

End Class

' Marks and purges rows of HENY08031A, and copies one numbered set of columns from HENY08011 and
' HENY08021 into HENY08WK2, all scoped to the FiscalYear and PrefectureNumber members. H0703Z更24
' sets SEL on each chosen HENY08031A row from a row count in HENY08WK, and H0703Z更25 then deletes
' the SEL = 1 rows, so the marking has to run first. H0703更10A and H0703更10B read the gIDX-th
' column set and insert one HENY08WK2 row per source row, with DIV 01 or 02 recording the source
' table. Each method wraps a failure in an exception prefixed with its own name, and otherwise
' returns True.
Option Strict Off
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Math
Partial Public Class ClsKousinH
    ''' <summary>
    ''' Sets SEL to 1 on each selected HENY08031A row whose NENDO/TCD/HCD has fewer than 10 rows in
    ''' HENY08WK, and to 0 otherwise. gikbn1 chooses the scope: 0 means the current InsurerNumber
    ''' only, and 1 means every insurer whose 保険者マスタ SEL is 1.
    ''' </summary>
    Public Function H0703Z更24(ByVal gikbn1 As Integer) As Boolean
        Dim da As OdbcDataReader = Nothing
        Dim rtn As Boolean = False

        Dim sql As String = "select "

        sql += " tb1.PKSEQ as tb1_PKSEQ"
        sql += ",tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.SEL as tb1_SEL"

        sql += " from HENY08031A as tb1"
        ' gikbn1 is pasted in as a literal, so the database evaluates "0 = 0" or "1 = 1". With
        ' gikbn1 = 0 only the InsurerNumber branch can match; with 1 only the master-SEL branch
        ' can. Any other value matches no rows and the method still returns True. HCD is further
        ' limited to 300 through 887.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "'" & _
             "  and  tb1.TCD =  " & PrefectureNumber.ToString & _
             "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or " & _
             "( (select SEL from 保険者マスタ where  TCD = tb1.TCD " & _
             " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1))" & _
              "  and  tb1.HCD between 300 and 887 "
        Try
            da = _database.ExecuteSql2(sql)
            If da.HasRows = True Then
                Do Until da.Read <> True
                    ' Counts the HENY08WK rows that share this row's NENDO, TCD and HCD. The count
                    ' is made separately for every row read.
                    Dim v As Decimal = Refer2("HENY08WK", "count(NENDO) as cnt", _
                                              "NENDO = '" & da.Item("tb1_NENDO") & "'" & _
                                              " And " & "TCD" & " = " & da.Item("tb1_TCD") & _
                                              " And " & "HCD" & " = " & da.Item("tb1_HCD"), "")
                    Dim Up As String = "UPDATE HENY08031A SET "
                    ' Threshold is strict: a count of 9 gives SEL 1, a count of 10 gives SEL 0.
                    ' Each row is rewritten either way, so a SEL left over from an earlier run is
                    ' replaced.
                    Up += " SEL =  " & If(v < 10, 1, 0)
                    ' PKSEQ keys the update, so only the row just read is changed.
                    Up += " where PKSEQ = " & da.Item("tb1_PKSEQ") & ";"
                    _database.ExecuteSql(Up)
                Loop
            End If
            rtn = True
        Catch ex As Exception
            ' Keeps the original exception as InnerException and prefixes the method name, so
            ' callers can tell which step failed.
            Throw New Exception("H0703Z更24 " & ex.Message, ex)
        Finally
            ' Disposes the reader whether the loop finished or threw.
            If da IsNot Nothing Then da.Dispose()
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' Removes every SEL = 1 row of HENY08031A for the fiscal year and prefecture. It does not
    ''' filter on HCD or gikbn1, so rows marked under any scope are deleted. Run it after H0703Z更24
    ''' has set SEL.
    ''' </summary>
    Public Function H0703Z更25() As Boolean
        Dim rtn As Boolean = False
        Dim sql As String = "  Delete From HENY08031A as tb1 "
        sql += " where tb1.NENDO ='" & FiscalYear & "' and tb1.TCD = " & PrefectureNumber & " and tb1.SEL = 1"
        Try
            _database.ExecuteSql(sql)
            rtn = True
        Catch ex As Exception
            Throw New Exception("H0703Z更25 " & ex.Message, ex)
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' Copies the gIDX-th column set of each matching HENY08011 row into a new HENY08WK2 row with
    ''' DIV 01. The scope rules for gikbn1 are the same as in H0703Z更24.
    ''' </summary>
    Public Function H0703更10A(ByVal gikbn1 As Integer, ByVal gIDX As Integer) As Boolean
        Dim da As OdbcDataReader = Nothing
        Dim rtn As Boolean = False

        Dim sql As String = "select "

        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        ' gIDX is zero-padded to two digits to name the column, for example gIDX = 3 reads HGYO103
        ' and H100103, and gIDX = 12 reads HGYO112. Every alias drops the suffix so the insert
        ' code is the same for any index.
        sql += ",tb1.HGYO1" & gIDX.ToString("d2") & " as tb1_HGYO1"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.H1001" & gIDX.ToString("d2") & " as tb1_H1001"
        sql += ",tb1.H1002" & gIDX.ToString("d2") & " as tb1_H1002"
        sql += ",tb1.H1003" & gIDX.ToString("d2") & " as tb1_H1003"
        sql += ",tb1.H1004" & gIDX.ToString("d2") & " as tb1_H1004"
        sql += ",tb1.H1040" & gIDX.ToString("d2") & " as tb1_H1040"
        sql += ",tb1.H1041" & gIDX.ToString("d2") & " as tb1_H1041"
        sql += ",tb1.H1043" & gIDX.ToString("d2") & " as tb1_H1043"
        sql += ",tb1.H1047" & gIDX.ToString("d2") & " as tb1_H1047"

        sql += " from HENY08011 as tb1"
        ' Besides the insurer scope, a row is copied only when its H1001 column for this index is
        ' not an empty string. The "00" format gives the same suffix as "d2" above.
        sql += "  where tb1.NENDO =  '" & FiscalYear & "'" & _
             "  and  tb1.TCD =  " & PrefectureNumber.ToString & _
             "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or " & _
             "( (select SEL from 保険者マスタ where  TCD = tb1.TCD " & _
             " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & " = 1))" & _
              "  and  tb1.H1001" & gIDX.ToString("00") & " <> ''" & _
              " And tb1.HCD between 300 And 887 "
        Try
            da = _database.ExecuteSql2(sql)
            If da.HasRows = True Then
                Do Until da.Read <> True
                    ' Source and target columns pair up by position: H1001–H1004 go to
                    ' H0001–H0004, and H1040, H1041, H1043 and H1047 go to H0040, H0042, H0044 and
                    ' H0048.
                    Dim ins As String = "insert into HENY08WK2("
                    ins += "  NENDO"
                    ins += " ,TUKI"
                    ins += " ,TCD"
                    ins += " ,HCD"
                    ins += " ,DIV"
                    ins += " ,GYO"
                    ins += " ,CHKKEY"
                    ins += " ,H0001"
                    ins += " ,H0002"
                    ins += " ,H0003"
                    ins += " ,H0004"
                    ins += " ,H0040"
                    ins += " ,H0042"
                    ins += " ,H0044"
                    ins += " ,H0048"
                    ins += ")"

                    ins += " values("
                    ins += " '" & da.Item("tb1_NENDO") & "'"
                    ' TUKI is selected but not copied; the new row always gets null here.
                    ins += ",null"
                    ins += "," & da.Item("tb1_TCD").ToString
                    ins += "," & da.Item("tb1_HCD").ToString
                    ' DIV 01 marks rows copied from HENY08011; H0703更10B writes 02 for HENY08021.
                    ins += ",01"
                    ' Single quotes are doubled so that text containing them stays one SQL string
                    ' literal. Convert.ToString turns a DBNull into an empty string, so null
                    ' source values are stored as ''.
                    ins += ",'" & Convert.ToString(da.Item("tb1_HGYO1")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_CHKKEY")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_H1001")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_H1002")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_H1003")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_H1004")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_H1040")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_H1041")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_H1043")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_H1047")).Replace("'", "''") & "'"
                    ins += ");"
                    _database.ExecuteSql(ins)
                Loop
            End If ' da.HasRows = True 
            ' Reached only when every insert succeeded. If an insert fails partway, the rows
            ' already inserted stay in HENY08WK2.
            rtn = True
        Catch ex As Exception
            Throw New Exception("H0703更10A " & ex.Message, ex)
        Finally
            If da IsNot Nothing Then da.Dispose()
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' Same copy as H0703更10A, but it reads HENY08021 and writes DIV 02. When both run for one
    ''' gIDX, DIV is what tells their rows apart in HENY08WK2.
    ''' </summary>
    Public Function H0703更10B(ByVal gikbn1 As Integer, ByVal gIDX As Integer) As Boolean
        Dim da As OdbcDataReader = Nothing
        Dim rtn As Boolean = False

        Dim sql As String = "select "

        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.HGYO1" & gIDX.ToString("d2") & " as tb1_HGYO1"
        sql += ",tb1.CHKKEY as tb1_CHKKEY"
        sql += ",tb1.H1001" & gIDX.ToString("d2") & " as tb1_H1001"
        sql += ",tb1.H1002" & gIDX.ToString("d2") & " as tb1_H1002"
        sql += ",tb1.H1003" & gIDX.ToString("d2") & " as tb1_H1003"
        sql += ",tb1.H1004" & gIDX.ToString("d2") & " as tb1_H1004"
        sql += ",tb1.H1040" & gIDX.ToString("d2") & " as tb1_H1040"
        sql += ",tb1.H1041" & gIDX.ToString("d2") & " as tb1_H1041"
        sql += ",tb1.H1043" & gIDX.ToString("d2") & " as tb1_H1043"
        sql += ",tb1.H1047" & gIDX.ToString("d2") & " as tb1_H1047"
        sql += " from HENY08021 as tb1"
        sql += "  where tb1.NENDO =  '" & FiscalYear & "'" & _
             "  and  tb1.TCD =  " & PrefectureNumber.ToString & _
             "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or " & _
             "( (select SEL from 保険者マスタ where  TCD = tb1.TCD " & _
             " and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & " = 1))" & _
              "  and  tb1.H1001" & gIDX.ToString("00") & " <> ''" & _
              " And tb1.HCD between 300 And 887 "
        Try
            da = _database.ExecuteSql2(sql)
            If da.HasRows = True Then
                Do Until da.Read <> True
                    Dim ins As String = "insert into HENY08WK2("
                    ins += "  NENDO"
                    ins += " ,TUKI"
                    ins += " ,TCD"
                    ins += " ,HCD"
                    ins += " ,DIV"
                    ins += " ,GYO"
                    ins += " ,CHKKEY"
                    ins += " ,H0001"
                    ins += " ,H0002"
                    ins += " ,H0003"
                    ins += " ,H0004"
                    ins += " ,H0040"
                    ins += " ,H0042"
                    ins += " ,H0044"
                    ins += " ,H0048"
                    ins += ")"

                    ins += " values("
                    ins += " '" & da.Item("tb1_NENDO") & "'"
                    ins += ",null"
                    ins += "," & da.Item("tb1_TCD").ToString
                    ins += "," & da.Item("tb1_HCD").ToString
                    ' DIV 02 identifies HENY08021 as the source of the row.
                    ins += ",02"
                    ins += ",'" & Convert.ToString(da.Item("tb1_HGYO1")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_CHKKEY")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_H1001")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_H1002")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_H1003")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_H1004")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_H1040")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_H1041")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_H1043")).Replace("'", "''") & "'"
                    ins += ",'" & Convert.ToString(da.Item("tb1_H1047")).Replace("'", "''") & "'"
                    ins += ");"
                    _database.ExecuteSql(ins)
                Loop
            End If ' da.HasRows = True 
            ' As in H0703更10A, a failed insert leaves the earlier inserts from this call in place.
            rtn = True
        Catch ex As Exception
            Throw New Exception("H0703更10B " & ex.Message, ex)
        Finally
            If da IsNot Nothing Then da.Dispose()
        End Try
        Return rtn
    End Function
End Class

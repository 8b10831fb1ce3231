' Two routines that refresh insurer-level totals for the current fiscal year and prefecture.
' H0703転 reads HENY08032 rows and rewrites six amount columns in each from month-window sums in
' GETUA0 and HENKT01. H07Z更21 reads HENY092F21 rows in divisions 01–30 and inserts a companion
' HENY08WK row with the division shifted by 30 and a combined H0042 amount. Both methods keep a
' reader from ExecuteSql2 open and run one ExecuteSql statement per row while reading. They return
' True once the loop ends, prefix any exception message with the method name, and dispose the
' reader in Finally.
Option Strict Off
Imports System.Data.Odbc


Partial Public Class ClsKousinH
    '■□交付決定額情報論理案_ICHIRAN_H0703  
    Public Function H0703転(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing                              'DataReaderクラス
        Dim wrtn As Boolean = False                                     'RtnCd 
        Dim sSqlCmd As String                                           'SQLコマンド文字列用
        Dim sSqlCmd2 As String                                           'SQLコマンド文字列用
        Dim wkDATE1 As Date
        Dim wkDATE2 As Date

        ' The window covers March 1 two years before FiscalYear's year through February 1 one year
        ' before, inclusive at both ends. For example, FiscalYear in 2024 gives 2022/03/01 to
        ' 2023/02/01. Option Strict Off lets the string be assigned straight to a Date.
        wkDATE1 = DateAdd("yyyy", -2, FiscalYear).ToString("yyyy") & "/03/01"
        wkDATE2 = DateAdd("yyyy", -1, FiscalYear).ToString("yyyy") & "/02/01"

        '処理対象レコードの抽出
        sSqlCmd = "select "
        sSqlCmd &= " tb1.PKSEQ as tb1_PKSEQ"
        sSqlCmd &= ",tb1.H5281 as tb1_H5281"
        sSqlCmd &= ",tb1.TCD as tb1_TCD"
        sSqlCmd &= ",tb1.HCD as tb1_HCD"
        sSqlCmd &= ",tb1.H5282 as tb1_H5282"
        sSqlCmd &= ",tb1.H5321 as tb1_H5321"
        sSqlCmd &= ",tb1.H5322 as tb1_H5322"
        sSqlCmd &= ",tb1.H5431 as tb1_H5431"
        sSqlCmd &= ",tb1.H5432 as tb1_H5432"
        sSqlCmd &= " from HENY08032 as tb1"
        sSqlCmd &= "  where tb1.NENDO =  " & "'" & FiscalYear & "'"
        sSqlCmd &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        ' When gikbn1 is 0, only rows for InsurerNumber are selected. When it is 1, rows for every
        ' insurer whose 保険者マスタ SEL is 1 are selected. Any other value matches no rows.
        sSqlCmd &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ("
        sSqlCmd &= " (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & " = 1"
        sSqlCmd &= "  and   " & gikbn1.ToString & "= 1))"
        ' Only insurer codes 300 through 887 are processed here.
        sSqlCmd &= "  and  tb1.HCD between 300 and 887 "

        Try

            With _database
                ' The UPDATE statements below run through ExecuteSql while this reader is still
                ' open over the same table.
                dr = .ExecuteSql2(sSqlCmd)
                'データなし
                If dr.HasRows = True Then
                    'マスタ存在
                    Do Until dr.Read = False
                        'H0703(国保連額)
                        '　transfer((GETUA0.G0A113+other(from,A512,A512,0)+GETUA0.G0A036+other(from,A512,A512,0)+GETUA0.G0A151+other(from,A512,A512,0)),*,H5282)
                        'H5281 = GETUA0.G0A113 + other(from,A512,A512,0)
                        Dim bun As Decimal
                        ' If the environment setting returns 2, H5282, H5322 and H5432 are written
                        ' back with the values just read, so they stay unchanged. Otherwise they
                        ' are recomputed from HENKT01.
                        bun = Refer2("運用環境", "SYSTEM", "", "")
                        sSqlCmd2 = "UPDATE HENY08032 SET "
                        'A512=保険者_HENY0803-2 のキー取得
                        sSqlCmd2 &= " H5281 =  " & Refer2("GETUA0", "sum(G0A113)", "TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "TUKI" & " >= '" & wkDATE1 & "' And " & "TUKI" & " <= '" & wkDATE2 & "'", "")
                        If bun = 2 Then
                            sSqlCmd2 &= ",H5282 =  " & dr("tb1_H5282")
                        Else
                            ' H5282 is taken from the sum of H0294 in HENKT01, using the same key
                            ' and window as the GETUA0 sums.
                            sSqlCmd2 &= ",H5282 =  " & Refer2("HENKT01", "sum(H0294)", "TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "TUKI" & " >= '" & wkDATE1 & "' And " & "TUKI" & " <= '" & wkDATE2 & "'", "")
                        End If
                        'H5321 = GETUA0.G0A036 + other(from,A512,A512,0)
                        'A512=保険者_HENY0803-2 のキー取得
                        sSqlCmd2 &= ",H5321 =  " & Refer2("GETUA0", "sum(G0A036)", "TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "TUKI" & " >= '" & wkDATE1 & "' And " & "TUKI" & " <= '" & wkDATE2 & "'", "")
                        If bun = 2 Then
                            sSqlCmd2 &= ",H5322 =  " & dr("tb1_H5322")
                        Else
                            ' H5322 is taken from the sum of H0014 in HENKT01.
                            sSqlCmd2 &= ",H5322 =  " & Refer2("HENKT01", "sum(H0014)", "TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "TUKI" & " >= '" & wkDATE1 & "' And " & "TUKI" & " <= '" & wkDATE2 & "'", "")
                        End If
                        'H5431 GETUA0.G0A151 + other(from,A512,A512,0)
                        'A512=保険者_HENY0803-2 のキー取得
                        sSqlCmd2 &= ",H5431 =  " & Refer2("GETUA0", "sum(G0A151)", "TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "TUKI" & " >= '" & wkDATE1 & "' And " & "TUKI" & " <= '" & wkDATE2 & "'", "")
                        If bun = 2 Then
                            sSqlCmd2 &= ",H5432 =  " & dr("tb1_H5432")
                        Else
                            ' H5432 is taken from the sum of H0105 in HENKT01.
                            sSqlCmd2 &= ",H5432 =  " & Refer2("HENKT01", "sum(H0105)", "TCD = " & dr("tb1_TCD") & " And " & "HCD" & " = " & dr("tb1_HCD") & " And " & "TUKI" & " >= '" & wkDATE1 & "' And " & "TUKI" & " <= '" & wkDATE2 & "'", "")
                        End If
                        ' The key is PKSEQ, so each UPDATE touches only the row that is currently
                        ' being read.
                        sSqlCmd2 &= " where PKSEQ = " & dr("tb1_PKSEQ") & ";"
                        .ExecuteSql(sSqlCmd2)
                    Loop
                End If
                ' This is also set when no rows matched, so True means only that no exception
                ' occurred.
                wrtn = True  'RtnCd 

            End With

        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message gains the method
            ' name.
            Throw New Exception("H0703転 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return wrtn 'RtnCd 

    End Function

    ''' <summary>
    ''' Uses the same gikbn1 selection rule as H0703転, but applies it to insurer codes 001–299.
    ''' </summary>
    Public Function H07Z更21(ByVal gikbn1 As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing                              'DataReaderクラス
        Dim wrtn As Boolean = False                                     'RtnCd 
        Dim sSqlCmd As String                                           'SQLコマンド文字列用
        Dim sSqlCmd2 As String                                           'SQLコマンド文字列用

        '処理対象レコードの抽出
        sSqlCmd = "select "
        sSqlCmd &= " tb1.NENDO as tb1_NENDO"
        sSqlCmd &= ",tb1.TUKI as tb1_TUKI"
        sSqlCmd &= ",tb1.TCD as tb1_TCD"
        sSqlCmd &= ",tb1.HCD as tb1_HCD"
        sSqlCmd &= ",tb1.DIV as tb1_DIV"
        sSqlCmd &= ",tb1.CHKKEY as tb1_CHKKEY"
        sSqlCmd &= ",tb1.H0001 as tb1_H0001"
        sSqlCmd &= ",tb1.H0002 as tb1_H0002"
        sSqlCmd &= ",tb1.H0003 as tb1_H0003"
        sSqlCmd &= ",tb1.H0004 as tb1_H0004"
        sSqlCmd &= ",tb1.H0010 as tb1_H0010"
        sSqlCmd &= ",tb1.H0011 as tb1_H0011"
        sSqlCmd &= ",tb1.H0014 as tb1_H0014"
        sSqlCmd &= ",tb1.H0017 as tb1_H0017"
        sSqlCmd &= " from HENY092F21 as tb1"
        sSqlCmd &= "  where tb1.NENDO =  " & "'" & FiscalYear & "'"
        sSqlCmd &= "  and  tb1.TCD =  " & PrefectureNumber.ToString
        sSqlCmd &= "  and  ((tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0) or ("
        sSqlCmd &= " (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD) " & " = 1"
        sSqlCmd &= "  and   " & gikbn1.ToString & "= 1))"
        ' Rows with an empty H0010 are skipped, and only divisions 01–30 are read. Their DIV+30
        ' counterparts are produced by the insert below.
        sSqlCmd &= "  and  tb1.H0010<>''"
        sSqlCmd &= "  and  tb1.HCD between 001 and 299"
        sSqlCmd &= "  and  tb1.DIV between 01 and 30"
        '集計計
        sSqlCmd &= "  and  (tb1.H0011<>0"
        sSqlCmd &= " or ("
        sSqlCmd &= " (select H0011 from HENY092F21 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD  and  HCD = tb1.HCD  and  DIV = tb1.DIV+30)"
        sSqlCmd &= " <>0)) "

        Try

            With _database
                dr = .ExecuteSql2(sSqlCmd)
                'データなし
                If dr.HasRows = True Then
                    'マスタ存在
                    Do Until dr.Read = False
                        'ｺｰﾄﾞ
                        sSqlCmd2 = "insert into HENY08WK("
                        sSqlCmd2 &= "  NENDO"
                        sSqlCmd2 &= " ,TUKI"
                        sSqlCmd2 &= " ,TCD"
                        sSqlCmd2 &= " ,HCD"
                        sSqlCmd2 &= " ,DIV"
                        sSqlCmd2 &= " ,CHKKEY"
                        sSqlCmd2 &= " ,H0001"
                        sSqlCmd2 &= " ,H0002"
                        sSqlCmd2 &= " ,H0003"
                        sSqlCmd2 &= " ,H0004"
                        sSqlCmd2 &= " ,H0040"
                        sSqlCmd2 &= " ,H0042"
                        sSqlCmd2 &= " ,H0043"
                        sSqlCmd2 &= " ,H0044"
                        sSqlCmd2 &= " ,H0045"
                        sSqlCmd2 &= " ,H0047"
                        sSqlCmd2 &= " ,H0048"
                        sSqlCmd2 &= ")"
                        sSqlCmd2 &= " values("
                        'NENDO
                        sSqlCmd2 &= " '" & SqlText(dr("tb1_NENDO")) & "'"
                        'TUKI
                        sSqlCmd2 &= ",null"
                        'TCD
                        sSqlCmd2 &= "," & dr("tb1_TCD").ToString
                        'HCD
                        sSqlCmd2 &= "," & dr("tb1_HCD").ToString
                        'DIV
                        sSqlCmd2 &= ",'" & dr("tb1_DIV") + 30 & "'"
                        'CHKKEY+30
                        sSqlCmd2 &= ",'" & SqlText(dr("tb1_CHKKEY").ToString.Substring(0, 15)) & dr("tb1_DIV") + 30 & "'"
                        'H0001
                        sSqlCmd2 &= ",'" & SqlText(dr("tb1_H0001")) & "'"
                        'H0002
                        sSqlCmd2 &= ",'" & SqlText(dr("tb1_H0002")) & "'"
                        'H0003
                        sSqlCmd2 &= ",'" & SqlText(dr("tb1_H0003")) & "'"
                        'H0004
                        sSqlCmd2 &= ",'" & SqlText(dr("tb1_H0004")) & "'"
                        'H0040
                        sSqlCmd2 &= ",'" & SqlText(dr("tb1_H0010")) & "'"
                        'H0042
                        sSqlCmd2 &= "," & dr("tb1_H0011") - dr("tb1_H0014") _
                                        + Refer2("HENY092F21", "H0011-H0014", "NENDO = '" & SqlText(dr("tb1_NENDO")) & "'" _
                                        & " And " & "TCD" & " = " & dr("tb1_TCD") _
                                        & " And " & "HCD" & " = " & dr("tb1_HCD") _
                                        & " And " & "DIV" & " = " & dr("tb1_DIV") + 30, "") + 0
                        'H0043
                        sSqlCmd2 &= ",0"
                        'H0044
                        sSqlCmd2 &= ",0"
                        'H0045
                        sSqlCmd2 &= ",0"
                        'H0047
                        sSqlCmd2 &= ",'" & dr("tb1_H0017") + 0 & "'"
                        'H0048
                        sSqlCmd2 &= ",0"
                        sSqlCmd2 &= ");"
                        ' One HENY08WK row is inserted per source row. Nothing in this method
                        ' removes rows from earlier runs.
                        .ExecuteSql(sSqlCmd2)
                    Loop
                End If
                ' True is returned even if no source rows qualified.
                wrtn = True  'RtnCd 

            End With

        Catch ex As Exception
            ' The message is wrapped the same way as in H0703転, with the cause kept as
            ' InnerException.
            Throw New Exception("H07Z更21 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return wrtn 'RtnCd 

    End Function
End Class

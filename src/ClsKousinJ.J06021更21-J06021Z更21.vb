' Both functions fill the work table JISY07WK from a breakdown table. J06021更21 first empties
' JISY07WK and copies qualifying rows of JISY09F21, while J06021Z更21 copies qualifying rows of
' JISY09F21B without emptying it, so its rows are added to what the table already holds. Each
' selects rows for the class's FiscalYear and PrefectureNumber, limited either to InsurerNumber or
' to insurers flagged SEL = 1 in 保険者マスタ, depending on gikbn1. Each selected row with DIV 1–30 is
' paired with the row of the same key whose DIV is 30 higher, and the stored amount combines J0011
' - J0014 of both rows.
Imports System.Data.Odbc

Partial Public Class ClsKousinJ
    '更新用*****************************************************

    '3.4.更新（JISY07WK） ADD START
    Public Function J06021更21(ByVal gikbn1 As Integer) As Boolean
        '''　<summary>
        '''　　　Function 名      :  二次内訳清算分更新()
        '''　　　機能            :  JISY07WKの登録処理を行う
        '''　　　戻り値          :  True  = 更新成功
        '''　　　引数            :
        '''                         （In）     PrefectureNumber = 都道府県番号
        '''　　　　　　　　　　　　（In）     InsurerNumber   = 保険者番号
        '''　　　　　　　　　　　　（In）     gikbn1   退避区分(0:通常,1:一括)
        '''
        '''　</summary>
        Dim sql As String
        Dim reader As OdbcDataReader = Nothing
        Dim outSql As String

        ' The result starts False and becomes True only after every selected row has been
        ' inserted; failures inside the Try are rethrown, not returned as False.
        J06021更21 = False
        '---------------------------------------------
        '***** 発生内訳データの内訳毎の集計を行う *****
        '---------------------------------------------
        _database.ExecuteSql("Delete From JISY07WK")

        ' The Delete above runs outside the Try, so a failure there propagates without the
        ' method-name prefix; clearing first means JISY07WK holds only the rows this run inserts.
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J0001 as tb1_J0001"
        sql = sql & ",tb1.J0002 as tb1_J0002"
        sql = sql & ",tb1.J0003 as tb1_J0003"
        sql = sql & ",tb1.J0004 as tb1_J0004"
        sql = sql & ",tb1.J0010 as tb1_J0010"
        sql = sql & ",tb1.J0011 as tb1_J0011"
        sql = sql & ",tb1.J0014 as tb1_J0014"   '高額印字用
        sql = sql & ",tb1.J0017 as tb1_J0017"   '入院外印字用
        sql = sql & " from JISY09F21 as tb1"
        '一括の時、tb1.HCDは保険者番号をセット。通常はtb1.HCD=InsurerNumberであるため、内訳毎のループは一回。
        sql = sql & "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        sql = sql & " and  tb1.TCD =  " & PrefectureNumber.ToString()
        ' gikbn1 is written into the SQL as a literal, so "0 = 0" or "1 = 1" enables one branch:
        ' with 0 the row's HCD must equal InsurerNumber, with 1 the insurer's SEL in 保険者マスタ must
        ' be 1; any other value makes both branches false and selects nothing.
        sql = sql & "  and  ((tb1.HCD =  " & InsurerNumber.ToString()
        sql = sql & "  and   " & gikbn1.ToString() & " = 0)"
        sql = sql & " or ( (select SEL"
        sql = sql & " from 保険者マスタ"
        sql = sql & " where  TCD = tb1.TCD "
        sql = sql & " and  HCD = tb1.HCD) " & " = 1"
        sql = sql & "  and   " & gikbn1.ToString() & "= 1))"
        '2-3.表示対象（医療公費内）
        sql = sql & "  and  tb1.J0010<>''"    '明細区分
        ' Only HCD 300–887 and DIV 1–30 are selected directly; rows with DIV 31–60 are reached
        ' only as partners through DIV+30.
        sql = sql & "  and  tb1.HCD between 300 and 887"      '保険者コード(医療分公費)
        sql = sql & "  and  tb1.DIV between 01 and 30"        '内訳コード(医療分)
        ' A row qualifies if its own J0011 is nonzero or the partner row (same NENDO, TCD, HCD,
        ' with DIV+30) has a nonzero J0011; for example DIV 5 with J0011 0 is still taken when DIV
        ' 35 has J0011 200.
        sql = sql & "  and  (tb1.J0011<>0 "   '再請求額
        sql = sql & " or  ( (select J0011 from JISY09F21"   '過誤額
        sql = sql & " where  NENDO = tb1.NENDO "
        sql = sql & " and  TCD = tb1.TCD "
        sql = sql & " and  HCD = tb1.HCD "
        sql = sql & " and  DIV = tb1.DIV+30)" & " <>0)) "

        Try
            reader = _database.ExecuteSql2(sql)
            ' An empty result skips the loop and the method still returns True with JISY07WK left
            ' empty.
            If reader.HasRows Then
                While reader.Read()

                    outSql = "insert into JISY07WK("
                    outSql = outSql & "  NENDO"
                    outSql = outSql & " ,TUKI"
                    outSql = outSql & " ,TCD"
                    outSql = outSql & " ,HCD"
                    outSql = outSql & " ,DIV"
                    outSql = outSql & " ,CHKKEY"
                    outSql = outSql & " ,J0001"
                    outSql = outSql & " ,J0002"
                    outSql = outSql & " ,J0003"
                    outSql = outSql & " ,J0004"
                    outSql = outSql & " ,J0040"
                    outSql = outSql & " ,J0041"
                    outSql = outSql & " ,J0042"
                    outSql = outSql & " ,J0044"
                    outSql = outSql & " ,J0045"
                    outSql = outSql & ")"
                    outSql = outSql & " values("
                    ' Values follow the column list position by position; TUKI becomes SQL null
                    ' when the source is DBNull, and text columns have single quotes doubled so
                    ' each value stays inside its literal.
                    outSql = outSql + " '" & reader("tb1_NENDO") & "'"                          'NENDO
                    outSql = outSql + "," & IIf(IsDBNull(reader("tb1_TUKI")), "null", "'" & reader("tb1_TUKI") & "'")  'TUKI
                    outSql = outSql + "," & reader("tb1_TCD").ToString()                        'TCD
                    'HCD
                    outSql = outSql + "," & reader("tb1_HCD").ToString()
                    outSql = outSql + ",'" & reader("tb1_DIV") & "'"   'DIV
                    outSql = outSql + ",'" & reader("tb1_CHKKEY").ToString().Replace("'", "''") & "'"   'CHKKEY
                    outSql = outSql + ",'" & reader("tb1_J0001").ToString().Replace("'", "''") & "'"
                    outSql = outSql + ",'" & reader("tb1_J0002").ToString().Replace("'", "''") & "'"
                    outSql = outSql + ",'" & reader("tb1_J0003").ToString().Replace("'", "''") & "'"
                    outSql = outSql + ",'" & reader("tb1_J0004").ToString().Replace("'", "''") & "'"
                    outSql = outSql + ",'" & reader("tb1_J0010").ToString().Replace("'", "''") & "'"
                    ' This is J0041: the row's own J0011 - J0014 plus what Refer2 returns for
                    ' "J0011-J0014" on the partner row. Because + binds tighter than &,
                    ' reader("tb1_DIV") + 30 is added before concatenation, so DIV 5 gives the
                    ' condition DIV = 35. If Refer2 yields the partner's difference, own 1000 -
                    ' 300 and partner 200 - 50 give 850.
                    outSql = outSql + "," & ((reader("tb1_J0011") - reader("tb1_J0014")) + Refer2("JISY09F21", "J0011-J0014", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & reader("tb1_DIV") + 30, "") + 0)
                    ' J0042 is fixed at 0, J0044 takes J0017 as text, and J0045 (marked CHK) is
                    ' fixed at 0.
                    outSql = outSql & ",0"  '高額印字用
                    '入院外印字用
                    outSql = outSql + ",'" & (reader("tb1_J0017") + 0) & "'"
                    outSql = outSql & ",0"     'CHK
                    outSql = outSql & ");"
                    ' Each row is inserted by its own statement while the reader is still open;
                    ' rows inserted before a failure are not removed by this method.
                    _database.ExecuteSql(outSql)
                End While
            End If
            J06021更21 = True

        Catch e As Exception
            ' The message gains the method name and the original exception is kept as the inner
            ' exception.
            Throw New Exception("J06021更21 " & e.Message, e)
        Finally
            ' The Nothing check covers ExecuteSql2 throwing before reader is assigned; otherwise
            ' the reader is disposed on success and on failure.
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Runs the same selection and pairing as J06021更21 but against JISY09F21B, and does not clear
    ''' JISY07WK first, so its rows are appended to any already there.
    ''' </summary>
    Function J06021Z更21(ByVal gikbn1 As Integer) As Boolean
        '''　<summary>
        '''　　　Function 名      :  二次内訳清算分更新()
        '''　　　機能            :  JISY07WKの登録処理を行う
        '''　　　戻り値          :  True  = 更新成功
        '''　　　引数            :
        '''                         （In）     PrefectureNumber = 都道府県番号
        '''　　　　　　　　　　　　（In）     InsurerNumber   = 保険者番号
        '''　　　　　　　　　　　　（In）     gikbn1   退避区分(0:通常,1:一括)
        '''
        '''　</summary>
        Dim sql As String
        Dim reader As OdbcDataReader = Nothing
        Dim outSql As String

        J06021Z更21 = False
        '---------------------------------------------
        '***** 発生内訳データの内訳毎の集計を行う *****
        '---------------------------------------------

        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J0001 as tb1_J0001"
        sql = sql & ",tb1.J0002 as tb1_J0002"
        sql = sql & ",tb1.J0003 as tb1_J0003"
        sql = sql & ",tb1.J0004 as tb1_J0004"
        sql = sql & ",tb1.J0010 as tb1_J0010"
        sql = sql & ",tb1.J0011 as tb1_J0011"
        sql = sql & ",tb1.J0014 as tb1_J0014"   '高額印字用
        sql = sql & ",tb1.J0017 as tb1_J0017"   '入院外印字用
        ' Both the main table and the partner subquery below use JISY09F21B, so pairing stays
        ' within that table.
        sql = sql & " from JISY09F21B as tb1"
        '一括の時、tb1.HCDは保険者番号をセット。通常はtb1.HCD=InsurerNumberであるため、内訳毎のループは一回。
        sql = sql & "  where tb1.NENDO = " & " '" & FiscalYear & "' "
        sql = sql & " and  tb1.TCD =  " & PrefectureNumber.ToString()
        sql = sql & "  and  ((tb1.HCD =  " & InsurerNumber.ToString()
        sql = sql & "  and   " & gikbn1.ToString() & " = 0)"
        sql = sql & " or ( (select SEL"
        sql = sql & " from 保険者マスタ"
        sql = sql & " where  TCD = tb1.TCD "
        sql = sql & " and  HCD = tb1.HCD) " & " = 1"
        sql = sql & "  and   " & gikbn1.ToString() & "= 1))"
        '2-3.表示対象（医療公費内）
        sql = sql & "  and  tb1.J0010<>''"    '明細区分
        sql = sql & "  and  tb1.HCD between 300 and 887"      '保険者コード(医療分公費)
        sql = sql & "  and  tb1.DIV between 01 and 30"        '内訳コード(医療分)
        sql = sql & "  and  (tb1.J0011<>0 "   '再請求額
        sql = sql & " or  ( (select J0011 from JISY09F21B"   '過誤額
        sql = sql & " where  NENDO = tb1.NENDO "
        sql = sql & " and  TCD = tb1.TCD "
        sql = sql & " and  HCD = tb1.HCD "
        sql = sql & " and  DIV = tb1.DIV+30)" & " <>0)) "

        Try
            reader = _database.ExecuteSql2(sql)
            If reader.HasRows Then
                While reader.Read()

                    outSql = "insert into JISY07WK("
                    outSql = outSql & "  NENDO"
                    outSql = outSql & " ,TUKI"
                    outSql = outSql & " ,TCD"
                    outSql = outSql & " ,HCD"
                    outSql = outSql & " ,DIV"
                    outSql = outSql & " ,CHKKEY"
                    outSql = outSql & " ,J0001"
                    outSql = outSql & " ,J0002"
                    outSql = outSql & " ,J0003"
                    outSql = outSql & " ,J0004"
                    outSql = outSql & " ,J0040"
                    outSql = outSql & " ,J0041"
                    outSql = outSql & " ,J0042"
                    outSql = outSql & " ,J0044"
                    outSql = outSql & " ,J0045"
                    outSql = outSql & ")"
                    outSql = outSql & " values("
                    outSql = outSql + " '" & reader("tb1_NENDO") & "'"                          'NENDO
                    outSql = outSql + "," & IIf(IsDBNull(reader("tb1_TUKI")), "null", "'" & reader("tb1_TUKI") & "'")  'TUKI
                    ' Unlike J06021更21, DIV is stored shifted by 30 and CHKKEY is rebuilt from its
                    ' first 15 characters followed by the shifted DIV; for DIV 5 the row gets DIV
                    ' 35 and a key ending in 35. Substring(0, 15) throws when CHKKEY is shorter
                    ' than 15 characters, and the Catch rethrows that with the method name.
                    outSql = outSql + "," & reader("tb1_TCD").ToString()                        'TCD
                    'HCD
                    outSql = outSql + "," & reader("tb1_HCD").ToString()
                    'DIV
                    outSql = outSql + ",'" & reader("tb1_DIV") + 30 & "'"
                    'CHKKEY
                    outSql = outSql + ",'" + reader("tb1_CHKKEY").ToString().Substring(0, 15).Replace("'", "''") & reader("tb1_DIV") + 30 & "'"
                    outSql = outSql + ",'" & reader("tb1_J0001").ToString().Replace("'", "''") & "'"
                    outSql = outSql + ",'" & reader("tb1_J0002").ToString().Replace("'", "''") & "'"
                    outSql = outSql + ",'" & reader("tb1_J0003").ToString().Replace("'", "''") & "'"
                    outSql = outSql + ",'" & reader("tb1_J0004").ToString().Replace("'", "''") & "'"
                    outSql = outSql + ",'" & reader("tb1_J0010").ToString().Replace("'", "''") & "'"
                    ' The partner lookup uses the source DIV + 30, which is the same value now
                    ' written as this row's own DIV, so the amount still combines the source row
                    ' and its partner.
                    outSql = outSql + "," & ((reader("tb1_J0011") - reader("tb1_J0014")) + Refer2("JISY09F21B", "J0011-J0014", "NENDO = '" & reader("tb1_NENDO") & "'" & " And " & "TCD" & " = " & reader("tb1_TCD") & " And " & "HCD" & " = " & reader("tb1_HCD") & " And " & "DIV" & " = " & reader("tb1_DIV") + 30, "") + 0)
                    outSql = outSql & ",0"  '高額印字用
                    '入院外印字用
                    outSql = outSql + ",'" & (reader("tb1_J0017") + 0) & "'"
                    ' J0045 (marked CHK) is fixed at 0, as in J06021更21.
                    outSql = outSql & ",0"     'CHK
                    outSql = outSql & ");"
                    _database.ExecuteSql(outSql)
                End While
            End If
            ' Reached only after every selected row has been inserted; an empty result also
            ' returns True, adding nothing.
            J06021Z更21 = True

        Catch e As Exception
            ' The message gains this method's name, keeping the original exception as the inner
            ' exception.
            Throw New Exception("J06021Z更21 " & e.Message, e)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Function
    '3.4.更新（JISY07WK） ADD END

End Class

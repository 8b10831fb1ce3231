' Rebuilds the J06021 insurance benefit summary rows in JISY07021 for the current FiscalYear and
' PrefectureNumber, using the work table JISY07WK that is filled from JISY09F31. J06021更31 clears
' and refills JISY07WK. J06021Z更24 counts those work rows per insurer to set SEL, J06021Z更25
' deletes the JISY07021 rows with SEL = 1, and J06021Z更51 writes the J2201 and J2205 totals.
' Because of this data flow, 更24's counts only make sense after 更31 has run, and 更25 acts on the
' SEL values that 更24 writes. The gikbn1 argument chooses between the single InsurerNumber (0) and
' every insurer marked SEL = 1 in 保険者マスタ (1). Errors raised inside the Try blocks are rethrown
' with the method name put in front of the message.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports Microsoft.VisualBasic

Partial Public Class ClsKousinJ



#Region "J06021保険給付サマリー表"

    ''' <summary>
    ''' J06021保険給付サマリー表（支給元計）
    ''' HCD300-887,DIV02
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function J06021Z更51(ByVal gikbn1 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing
        ' Callers never receive this False: the function either reaches the True at the end, even
        ' when no row matches, or throws.
        J06021Z更51 = False

        'ｾﾚｸﾄSQL作成
        Dim sql As String
        ' The reader looks columns up by their tb1_ aliases, so a renamed alias here must also be
        ' renamed in the dr(...) calls below.
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.J200101 as tb1_J200101"
        sql = sql & ",tb1.J200102 as tb1_J200102"
        sql = sql & ",tb1.J200103 as tb1_J200103"
        sql = sql & ",tb1.J200104 as tb1_J200104"
        sql = sql & ",tb1.J200105 as tb1_J200105"
        sql = sql & ",tb1.J200106 as tb1_J200106"
        sql = sql & ",tb1.J200107 as tb1_J200107"
        sql = sql & ",tb1.J200108 as tb1_J200108"
        sql = sql & ",tb1.J200109 as tb1_J200109"
        sql = sql & ",tb1.J200201 as tb1_J200201"
        sql = sql & ",tb1.J200202 as tb1_J200202"
        sql = sql & ",tb1.J200203 as tb1_J200203"
        sql = sql & ",tb1.J200204 as tb1_J200204"
        sql = sql & ",tb1.J200205 as tb1_J200205"
        sql = sql & ",tb1.J200206 as tb1_J200206"
        sql = sql & ",tb1.J200207 as tb1_J200207"
        sql = sql & ",tb1.J200208 as tb1_J200208"
        sql = sql & ",tb1.J200209 as tb1_J200209"
        sql = sql & ",tb1.J200301 as tb1_J200301"
        sql = sql & ",tb1.J200302 as tb1_J200302"
        sql = sql & ",tb1.J200303 as tb1_J200303"
        sql = sql & ",tb1.J200304 as tb1_J200304"
        sql = sql & ",tb1.J200305 as tb1_J200305"
        sql = sql & ",tb1.J200306 as tb1_J200306"
        sql = sql & ",tb1.J200307 as tb1_J200307"
        sql = sql & ",tb1.J200308 as tb1_J200308"
        sql = sql & ",tb1.J200309 as tb1_J200309"
        sql = sql & ",tb1.J200401 as tb1_J200401"
        sql = sql & ",tb1.J200402 as tb1_J200402"
        sql = sql & ",tb1.J200403 as tb1_J200403"
        sql = sql & ",tb1.J200404 as tb1_J200404"
        sql = sql & ",tb1.J200405 as tb1_J200405"
        sql = sql & ",tb1.J200406 as tb1_J200406"
        sql = sql & ",tb1.J200407 as tb1_J200407"
        sql = sql & ",tb1.J200408 as tb1_J200408"
        sql = sql & ",tb1.J200409 as tb1_J200409"
        sql = sql & ",tb1.J204001 as tb1_J204001"
        sql = sql & ",tb1.J204002 as tb1_J204002"
        sql = sql & ",tb1.J204003 as tb1_J204003"
        sql = sql & ",tb1.J204004 as tb1_J204004"
        sql = sql & ",tb1.J204005 as tb1_J204005"
        sql = sql & ",tb1.J204006 as tb1_J204006"
        sql = sql & ",tb1.J204007 as tb1_J204007"
        sql = sql & ",tb1.J204008 as tb1_J204008"
        sql = sql & ",tb1.J204009 as tb1_J204009"
        sql = sql & ",tb1.J204101 as tb1_J204101"
        sql = sql & ",tb1.J204102 as tb1_J204102"
        sql = sql & ",tb1.J204103 as tb1_J204103"
        sql = sql & ",tb1.J204104 as tb1_J204104"
        sql = sql & ",tb1.J204105 as tb1_J204105"
        sql = sql & ",tb1.J204106 as tb1_J204106"
        sql = sql & ",tb1.J204107 as tb1_J204107"
        sql = sql & ",tb1.J204108 as tb1_J204108"
        sql = sql & ",tb1.J204109 as tb1_J204109"
        sql = sql & ",tb1.J204401 as tb1_J204401"
        sql = sql & ",tb1.J204402 as tb1_J204402"
        sql = sql & ",tb1.J204403 as tb1_J204403"
        sql = sql & ",tb1.J204404 as tb1_J204404"
        sql = sql & ",tb1.J204405 as tb1_J204405"
        sql = sql & ",tb1.J204406 as tb1_J204406"
        sql = sql & ",tb1.J204407 as tb1_J204407"
        sql = sql & ",tb1.J204408 as tb1_J204408"
        sql = sql & ",tb1.J204409 as tb1_J204409"
        sql = sql & ",tb1.J204501 as tb1_J204501"
        sql = sql & ",tb1.J204502 as tb1_J204502"
        sql = sql & ",tb1.J204503 as tb1_J204503"
        sql = sql & ",tb1.J204504 as tb1_J204504"
        sql = sql & ",tb1.J204505 as tb1_J204505"
        sql = sql & ",tb1.J204506 as tb1_J204506"
        sql = sql & ",tb1.J204507 as tb1_J204507"
        sql = sql & ",tb1.J204508 as tb1_J204508"
        sql = sql & ",tb1.J204509 as tb1_J204509"
        sql = sql & ",tb1.J2201 as tb1_J2201"
        sql = sql & ",tb1.J2205 as tb1_J2205"
        sql = sql & " from JISY07021 as tb1"

        '保険者マスタ(国分_市町番号) 他
        sql &= "  where" _
             & " tb1.NENDO =  '" & FiscalYear & "' " _
             & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
             & " and " _
             & " (" _
             & "(tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
             & " or" _
             & " ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)" _
             & ")" _
             & "  and  tb1.HCD between 300 and 887" _
             & "  and  tb1.DIV = 02 "

        ' gikbn1 is pasted into the SQL as a literal and compared there. With 1 the clause becomes
        ' "(HCD = n and 1 = 0) or (SEL = 1 and 1= 1)", so the InsurerNumber test is switched off
        ' and only insurers marked SEL = 1 in 保険者マスタ pass. With 0 only InsurerNumber passes, and
        ' any other value matches no row. An insurer with no master row gives a null subquery
        ' result and is left out.
        Try
            dr = _database.ExecuteSql2(sql)

            Dim sUpSql As String    '更新SQL
            ' With an empty result no UPDATE is issued and the function still returns True.
            If dr.HasRows Then
                While dr.Read

                    Dim wNendo As Date = dr("tb1_NENDO")

                    ' Under Option Strict Off a NULL in any of these columns cannot become a
                    ' Decimal, so it raises and ends the loop; updates already sent for earlier
                    ' rows are not undone here.
                    Dim wJ204101 As Decimal = dr("tb1_J204101")
                    Dim wJ204102 As Decimal = dr("tb1_J204102")
                    Dim wJ204103 As Decimal = dr("tb1_J204103")
                    Dim wJ204104 As Decimal = dr("tb1_J204104")
                    Dim wJ204105 As Decimal = dr("tb1_J204105")
                    Dim wJ204106 As Decimal = dr("tb1_J204106")
                    Dim wJ204107 As Decimal = dr("tb1_J204107")
                    Dim wJ204108 As Decimal = dr("tb1_J204108")
                    Dim wJ204109 As Decimal = dr("tb1_J204109")

                    Dim wJ204501 As Decimal = dr("tb1_J204501")  'J2205
                    Dim wJ204502 As Decimal = dr("tb1_J204502")  'J2205
                    Dim wJ204503 As Decimal = dr("tb1_J204503")  'J2205
                    Dim wJ204504 As Decimal = dr("tb1_J204504")  'J2205
                    Dim wJ204505 As Decimal = dr("tb1_J204505")  'J2205
                    Dim wJ204506 As Decimal = dr("tb1_J204506")  'J2205
                    Dim wJ204507 As Decimal = dr("tb1_J204507")  'J2205
                    Dim wJ204508 As Decimal = dr("tb1_J204508")  'J2205
                    Dim wJ204509 As Decimal = dr("tb1_J204509")  'J2205

                    '----------------------------
                    '更新
                    '----------------------------
                    sUpSql = "UPDATE JISY07021 SET "
                    ' The key columns and CHKKEY are written back with the values just read, so
                    ' they do not change; CHKKEY goes through SqlText because it is embedded as a
                    ' quoted string.
                    sUpSql += " NENDO =  '" & dr("tb1_NENDO") & "'"
                    sUpSql += ",TCD =  " & dr("tb1_TCD")
                    sUpSql += ",HCD =  " & dr("tb1_HCD")
                    sUpSql += ",DIV =  " & dr("tb1_DIV")
                    sUpSql += ",CHKKEY =  '" & SqlText(dr("tb1_CHKKEY")) & "'"

                    ' Because + binds tighter than &, the nine values are summed before the text
                    ' is appended. For example, values 1 through 9 produce ",J2201 =  45".
                    sUpSql += ",J2201 =  " & wJ204101 + wJ204102 + wJ204103 + wJ204104 + wJ204105 + wJ204106 + wJ204107 + wJ204108 + wJ204109

                    'J200xは更新せずJ204xを使用
                    sUpSql += ",J2205 =  " & wJ204501 + wJ204502 + wJ204503 + wJ204504 + wJ204505 + wJ204506 + wJ204507 + wJ204508 + wJ204509

                    ' PKSEQ picks out the single row that was read, so each result row gets its
                    ' own UPDATE.
                    sUpSql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(sUpSql)

                End While
            End If


            J06021Z更51 = True
            Exit Function

        Catch ex As Exception
            ' The original exception is kept as InnerException; only the message gets the method
            ' name.
            Throw New Exception("J06021Z更51 " + ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure. The Exit Function inside Try still
            ' runs this Finally.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' J06021保険給付サマリー表（支給決定）
    ''' HCD300-887,DIV02
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function J06021Z更24(ByVal gikbn1 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing
        ' As in 更51, the result is True or an exception, never False.
        J06021Z更24 = False

        'ｾﾚｸﾄSQL作成
        Dim sql As String
        ' Only the row key and the columns used to build the count lookup are selected; tb1_SEL is
        ' fetched but the new value is computed, not derived from it.
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.SEL as tb1_SEL"
        sql = sql & " from JISY07021 as tb1"

        '保険者マスタ(国分_市町番号) 他
        sql &= "  where" _
                & " tb1.NENDO =  '" & FiscalYear & "' " _
                & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                & " and " _
                & " (" _
                & "(tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
                & " or" _
                & " ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)" _
                & ")" _
                & "  and  tb1.HCD between 300 and 887" _
                & "  and  tb1.DIV = 02 "

        Try

            dr = _database.ExecuteSql2(sql)

            Dim sUpSql As String    '更新SQL
            If dr.HasRows Then
                While dr.Read

                    ' The count covers every JISY07WK row with the same NENDO, TCD and HCD, across
                    ' all DIV and TUKI values, so it reflects whatever 更31 last inserted for that
                    ' insurer.
                    Dim 件数 As Decimal = Refer2("JISY07WK" _
                                               , "count(NENDO) as cnt" _
                                               , "NENDO = '" & dr("tb1_NENDO") & "'" _
                                               & " And " & "TCD" & " = " & dr("tb1_TCD") _
                                               & " And " & "HCD" & " = " & dr("tb1_HCD") _
                                               , "")

                    '----------------------------
                    '更新
                    '----------------------------
                    sUpSql = "UPDATE JISY07021 SET "

                    ' An insurer with 9 work rows gets SEL = 1 and one with 10 or more gets 0.
                    ' This is the flag 更25 deletes on.
                    sUpSql += " SEL =  " & If(件数 < 10, 1, 0)

                    sUpSql += " where PKSEQ = " & dr("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(sUpSql)

                End While
            End If


            J06021Z更24 = True
            Exit Function

        Catch ex As Exception
            ' The wrapped exception reports which step of the sequence failed.
            Throw New Exception("J06021Z更24 " + ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' J06021保険給付サマリー表データ削除｛支給決定のSEL=1（決定対象外とする）はJISY07021を削除｝
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function J06021Z更25(ByVal gikbn1 As Integer) As Boolean

        J06021Z更25 = False

        Dim sDelSql As String   'データ削除SQL
        ' The delete is limited only by fiscal year, prefecture and SEL. Unlike the other methods,
        ' it is not narrowed to HCD 300–887, DIV 02 or the gikbn1 insurer choice.
        sDelSql = "  Delete From JISY07021 as tb1 "
        sDelSql &= "  where tb1.NENDO ='" & FiscalYear & "' and tb1.TCD = " & PrefectureNumber & " and tb1.SEL = 1"

        ' No reader is opened here, so there is nothing to dispose and no Finally block.
        Try
            'データ削除
            _database.ExecuteSql(sDelSql)

            J06021Z更25 = True
            Exit Function

        Catch ex As Exception
            Throw New Exception("J06021Z更25 " + ex.Message, ex)
        End Try

    End Function

    ''' <summary>食事台帳エラー日数（外来201・入院202）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function J06021更31(ByVal gikbn1 As Integer) As Boolean

        Dim dr As OdbcDataReader = Nothing
        J06021更31 = False

        Dim sDelSql As String   'データ削除SQL
        ' This empties the whole work table, not only the current year and prefecture. It runs
        ' before the Try, so a failure here propagates without the method-name prefix.
        sDelSql = "Delete From JISY07WK"
        _database.ExecuteSql(sDelSql)

        'ｾﾚｸﾄSQL作成
        Dim sql As String
        ' Each selected row becomes one JISY07WK row. TUKI and CHKKEY are copied, and J0010,
        ' J0011, J0014 and J0017 feed the derived columns below.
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
        sql = sql & ",tb1.J0014 as tb1_J0014"
        sql = sql & ",tb1.J0017 as tb1_J0017"
        sql = sql & " from JISY09F31 as tb1"
        '保険者マスタ(国分_市町番号) 他
        sql &= "  where" _
                 & " tb1.NENDO =  '" & FiscalYear & "' " _
                 & " and  tb1.TCD =  " & PrefectureNumber.ToString & " " _
                 & " and " _
                 & " (" _
                 & "(tb1.HCD =  " & InsurerNumber.ToString & "  and   " & gikbn1.ToString & " = 0)" _
                 & " or" _
                 & " ( (select SEL from 保険者マスタ where  TCD = tb1.TCD  and  HCD = tb1.HCD)  = 1  and   " & gikbn1.ToString & "= 1)" _
                 & ")" _
                  & "  and  tb1.J0010<>''" _
                  & "  and  tb1.HCD between 300 and 887" _
                  & "  and  tb1.DIV between 01 and 18" _
                  & "  and  (tb1.J0011<>0 " _
                  & " or  ( (select J0011 from JISY09F31 where  NENDO = tb1.NENDO  and  TCD = tb1.TCD " _
                  & " and  HCD = tb1.HCD  and  DIV = tb1.DIV+18) <>0)) "

        ' Rows qualify when J0010 is non-empty, DIV is 01–18, and either their own J0011 or that
        ' of the partner row at DIV+18 is non-zero. For example, DIV 3 is checked against DIV 21.
        ' A missing partner gives a null comparison, which does not count as true.
        Try
            dr = _database.ExecuteSql2(sql)

            Dim sInsSql As String   'データ更新SQL
            If dr.HasRows Then
                While dr.Read

                    ' J0010 lands in J0040, the combined J0011−J0014 in J0041, and J0017 in J0044,
                    ' while J0042 and J0045 are set to 0.
                    sInsSql = "insert into JISY07WK("
                    sInsSql &= "  NENDO"
                    sInsSql &= " ,TUKI"
                    sInsSql &= " ,TCD"
                    sInsSql &= " ,HCD"
                    sInsSql &= " ,DIV"
                    sInsSql &= " ,CHKKEY"
                    sInsSql &= " ,J0001"
                    sInsSql &= " ,J0002"
                    sInsSql &= " ,J0003"
                    sInsSql &= " ,J0004"
                    sInsSql &= " ,J0040"
                    sInsSql &= " ,J0041"
                    sInsSql &= " ,J0042"
                    sInsSql &= " ,J0044"
                    sInsSql &= " ,J0045"
                    sInsSql &= ")"
                    sInsSql &= " values("
                    sInsSql &= " '" & dr("tb1_NENDO") & "'"
                    ' A NULL TUKI is written as an unquoted null so the column stays empty instead
                    ' of receiving text.
                    sInsSql &= "," & IIf(IsDBNull(dr("tb1_TUKI")), "null", "'" & dr("tb1_TUKI") & "'")
                    sInsSql &= "," & dr("tb1_TCD").ToString
                    sInsSql &= "," & dr("tb1_HCD").ToString
                    ' DIV is inserted as quoted text, whereas TCD and HCD are inserted as bare
                    ' numbers.
                    sInsSql &= ",'" & dr("tb1_DIV") & "'"
                    sInsSql &= ",'" & SqlText(dr("tb1_CHKKEY")) & "'" 'CHKKEY
                    sInsSql &= ",'" & SqlText(dr("tb1_J0001")) & "'" 'J0001
                    sInsSql &= ",'" & SqlText(dr("tb1_J0002")) & "'" 'J0002
                    sInsSql &= ",'" & SqlText(dr("tb1_J0003")) & "'" 'J0003
                    sInsSql &= ",'" & SqlText(dr("tb1_J0004")) & "'" 'J0004
                    sInsSql &= ",'" & SqlText(dr("tb1_J0010")) & "'" 'J0040

                    ' The numeric sum is computed before & turns it into text. For example, with
                    ' DIV 5 holding J0011 = 3 and J0014 = 1, and DIV 23 holding 4 and 0, the row
                    ' gets 2 + 4 = 6.
                    sInsSql &= "," & (dr("tb1_J0011") - dr("tb1_J0014")) _
                             + Refer2("JISY09F31", "J0011-J0014", _
                                                "NENDO = '" & dr("tb1_NENDO") & "'" _
                                                & " And " & "TCD" & " = " & dr("tb1_TCD") _
                                                & " And " & "HCD" & " = " & dr("tb1_HCD") _
                                                & " And " & "DIV" & " = " & dr("tb1_DIV") + 18, "") + 0
                    'J0011-J0014
                    sInsSql &= ",0"

                    ' Adding 0 makes J0017 go through numeric addition before it is wrapped in
                    ' quotes.
                    sInsSql &= ",'" & (dr("tb1_J0017") + 0) & "'" 'J0044

                    sInsSql &= ",0" 'J0045
                    sInsSql &= ");"

                    ' The work rows are inserted one statement at a time while the reader stays
                    ' open on JISY09F31.
                    _database.ExecuteSql(sInsSql)

                End While
            End If


            J06021更31 = True
            Exit Function

        Catch ex As Exception
            ' Errors from the select and the inserts are wrapped here, unlike an error from the
            ' initial delete.
            Throw New Exception("J06021更31 " + ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

    End Function

#End Region

End Class

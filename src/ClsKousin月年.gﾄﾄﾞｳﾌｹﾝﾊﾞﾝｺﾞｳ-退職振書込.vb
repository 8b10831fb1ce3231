Imports System.Data.Odbc

Partial Public Class ClsKousin月年

    '月年更新の対象（都道府県番号・保険者番号・年月・年度）は、画面と同じ g の名前でも設定できる。
    'どちらの名前で設定しても、PrefectureCode・InsurerNumber・YearMonth・FiscalYear の同じ値を読み書きする。
    Public Property gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
        Get
            ' No field lies behind this property. PrefectureCode is the value bound to TCD in
            ' every query of this class, so setting it here changes which records each method
            ' selects.
            Return PrefectureCode
        End Get
        Set(value As Integer)
            PrefectureCode = value
        End Set
    End Property
    ''' <summary>
    ''' InsurerNumber is the value bound to HCD in those same queries.
    ''' </summary>
    Public Property gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
        Get
            Return InsurerNumber
        End Get
        Set(value As Integer)
            InsurerNumber = value
        End Set
    End Property
    ''' <summary>
    ''' YearMonth is matched against TUKI by TGFD更 and by both 月報転記 methods. The 退職振替 read and write
    ''' do not use it.
    ''' </summary>
    Public Property gﾈﾝｹﾞﾂ As Date
        Get
            Return YearMonth
        End Get
        Set(value As Date)
            ' The Date passes through unchanged, and no day or month is adjusted here.
            YearMonth = value
        End Set
    End Property
    ''' <summary>
    ''' FiscalYear is matched against NENDO and is used only by the 退職振替 read and write.
    ''' </summary>
    Public Property gﾈﾝﾄﾞ As Date
        Get
            Return FiscalYear
        End Get
        Set(value As Date)
            FiscalYear = value
        End Set
    End Property

    ''' <summary>
    ''' 月報転記5 ： 月報Ｃ表（GETUC05）に、保険給付・食事差額・秋田療養費・秋田移送費の DIV 5（前期高齢者分）の値を転記する。
    ''' 月報転記4（GETUC04、DIV 4）と同じ項目を、GETUC05 の対応する項目へ書く。
    ''' GETUC04 の G0C295～G0C341 に当たるのが G0C530～G0C553、G0C486～G0C506 に当たるのが G0C603～G0C623
    ''' （GC0更41・GC0更43・GC0印61_AK が両表を同じ並びで扱う）。
    ''' </summary>
    Public Function 月報転記5() As Boolean

        Dim rd As OdbcDataReader = Nothing
        ' Set True only after the loop finishes. Every failure rethrows, so the method either
        ' returns True or throws.
        Dim retBool As Boolean = False

        Dim sql As String

        ' Of the selected columns, the loop reads only tb1_TUKI, tb1_TCD and tb1_HCD, to build the
        ' lookup condition, and tb1_PKSEQ, to target the UPDATE.
        sql = "select "
        sql &= " tb1.PKSEQ as tb1_PKSEQ"
        sql &= ",tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.DIV as tb1_DIV"
        sql &= ",tb1.CHKKEY as tb1_CHKKEY"
        sql &= ",tb1.G0C530 as tb1_G0C530"
        sql &= ",tb1.G0C531 as tb1_G0C531"
        sql &= ",tb1.G0C532 as tb1_G0C532"
        sql &= ",tb1.G0C533 as tb1_G0C533"
        sql &= ",tb1.G0C534 as tb1_G0C534"
        sql &= ",tb1.G0C535 as tb1_G0C535"
        sql &= ",tb1.G0C536 as tb1_G0C536"
        sql &= ",tb1.G0C537 as tb1_G0C537"
        sql &= ",tb1.G0C538 as tb1_G0C538"
        sql &= ",tb1.G0C539 as tb1_G0C539"
        sql &= ",tb1.G0C540 as tb1_G0C540"
        sql &= ",tb1.G0C541 as tb1_G0C541"
        sql &= ",tb1.G0C542 as tb1_G0C542"
        sql &= ",tb1.G0C543 as tb1_G0C543"
        sql &= ",tb1.G0C544 as tb1_G0C544"
        sql &= ",tb1.G0C545 as tb1_G0C545"
        sql &= ",tb1.G0C546 as tb1_G0C546"
        sql &= ",tb1.G0C547 as tb1_G0C547"
        sql &= ",tb1.G0C548 as tb1_G0C548"
        sql &= ",tb1.G0C549 as tb1_G0C549"
        sql &= ",tb1.G0C550 as tb1_G0C550"
        sql &= ",tb1.G0C551 as tb1_G0C551"
        sql &= ",tb1.G0C552 as tb1_G0C552"
        sql &= ",tb1.G0C553 as tb1_G0C553"
        sql &= ",tb1.G0C603 as tb1_G0C603"
        sql &= ",tb1.G0C604 as tb1_G0C604"
        sql &= ",tb1.G0C605 as tb1_G0C605"
        sql &= ",tb1.G0C606 as tb1_G0C606"
        sql &= ",tb1.G0C607 as tb1_G0C607"
        sql &= ",tb1.G0C608 as tb1_G0C608"
        sql &= ",tb1.G0C609 as tb1_G0C609"
        sql &= ",tb1.G0C610 as tb1_G0C610"
        sql &= ",tb1.G0C611 as tb1_G0C611"
        sql &= ",tb1.G0C615 as tb1_G0C615"
        sql &= ",tb1.G0C616 as tb1_G0C616"
        sql &= ",tb1.G0C617 as tb1_G0C617"
        sql &= ",tb1.G0C618 as tb1_G0C618"
        sql &= ",tb1.G0C619 as tb1_G0C619"
        sql &= ",tb1.G0C620 as tb1_G0C620"
        sql &= ",tb1.G0C621 as tb1_G0C621"
        sql &= ",tb1.G0C622 as tb1_G0C622"
        sql &= ",tb1.G0C623 as tb1_G0C623"
        sql &= ",tb1.G0C627 as tb1_G0C627"
        sql &= ",tb1.G0C628 as tb1_G0C628"
        sql &= ",tb1.G0C629 as tb1_G0C629"
        sql &= ",tb1.G0C630 as tb1_G0C630"
        sql &= ",tb1.G0C631 as tb1_G0C631"

        sql &= " from GETUC05 as tb1"

        sql &= " where tb1.TUKI = ? and tb1.TCD = ? and tb1.HCD = ?;"

        Try
            ' The arguments after -1 bind to the ? marks in order: YearMonth to TUKI,
            ' PrefectureCode to TCD and InsurerNumber to HCD.
            rd = _database.ExecuteSql2(sql, -1, YearMonth, PrefectureCode, InsurerNumber)

            Dim strSql As String

            ' When no GETUC05 record matches, no UPDATE runs and the method still returns True.
            If rd.HasRows Then
                While rd.Read()

                    ' A fresh list is made for each record. Each ? in the SET is bound by position
                    ' to the value added on the same line, so moving a column means moving its Add
                    ' with it.
                    Dim 値 As New List(Of Object)
                    strSql = "UPDATE GETUC05 SET "
                    ' Each value comes from Refer2. It is given a table, a column and a condition
                    ' rebuilt from the current record's TUKI, TCD and HCD with DIV fixed at 5.
                    ' TUKI is quoted in that condition, while TCD and HCD are not.
                    strSql &= " G0C530 = ?" : 値.Add(Refer2("保険給付", "T281", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C531 = ?" : 値.Add(Refer2("保険給付", "T283", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C532 = ?" : 値.Add(Refer2("保険給付", "T284", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C533 = ?" : 値.Add(Refer2("保険給付", "T285", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C534 = ?" : 値.Add(Refer2("保険給付", "T286", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C535 = ?" : 値.Add(Refer2("保険給付", "T261", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C536 = ?" : 値.Add(Refer2("保険給付", "T263", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C537 = ?" : 値.Add(Refer2("保険給付", "T264", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C538 = ?" : 値.Add(Refer2("保険給付", "T265", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C539 = ?" : 値.Add(Refer2("保険給付", "T266", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    ' Here the source table switches to 食事差額, and later to 秋田療養費 and 秋田移送費. Only
                    ' the table and column change, while the condition stays the same.
                    strSql &= ",G0C540 = ?" : 値.Add(Refer2("食事差額", "T111", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C541 = ?" : 値.Add(Refer2("食事差額", "T114", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C542 = ?" : 値.Add(Refer2("食事差額", "T115", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C543 = ?" : 値.Add(Refer2("食事差額", "T116", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C544 = ?" : 値.Add(Refer2("秋田療養費", "RK271", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C545 = ?" : 値.Add(Refer2("秋田療養費", "RK272", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C546 = ?" : 値.Add(Refer2("秋田療養費", "RK273", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C547 = ?" : 値.Add(Refer2("秋田療養費", "RK274", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C548 = ?" : 値.Add(Refer2("秋田療養費", "RK275", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C549 = ?" : 値.Add(Refer2("秋田移送費", "IK31", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C550 = ?" : 値.Add(Refer2("秋田移送費", "IK32", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C551 = ?" : 値.Add(Refer2("秋田移送費", "IK33", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C552 = ?" : 値.Add(Refer2("秋田移送費", "IK34", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C553 = ?" : 値.Add(Refer2("秋田移送費", "IK35", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    ' G0C603 to G0C611 take T11 to T33 in order. G0C612 to G0C614 are not in this
                    ' SET and keep their stored values.
                    strSql &= ",G0C603 = ?" : 値.Add(Refer2("保険給付", "T11", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C604 = ?" : 値.Add(Refer2("保険給付", "T12", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C605 = ?" : 値.Add(Refer2("保険給付", "T13", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C606 = ?" : 値.Add(Refer2("保険給付", "T21", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C607 = ?" : 値.Add(Refer2("保険給付", "T22", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C608 = ?" : 値.Add(Refer2("保険給付", "T23", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C609 = ?" : 値.Add(Refer2("保険給付", "T31", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C610 = ?" : 値.Add(Refer2("保険給付", "T32", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C611 = ?" : 値.Add(Refer2("保険給付", "T33", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    ' G0C615 to G0C617 take T41 to T43, resuming after that gap.
                    strSql &= ",G0C615 = ?" : 値.Add(Refer2("保険給付", "T41", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C616 = ?" : 値.Add(Refer2("保険給付", "T42", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C617 = ?" : 値.Add(Refer2("保険給付", "T43", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    ' G0C618 and G0C620 read T261 and T263 from 保険給付, the same sources as G0C535
                    ' and G0C536, so each pair receives the same value.
                    strSql &= ",G0C618 = ?" : 値.Add(Refer2("保険給付", "T261", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C619 = ?" : 値.Add(Refer2("保険給付", "T262", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C620 = ?" : 値.Add(Refer2("保険給付", "T263", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C621 = ?" : 値.Add(Refer2("保険給付", "T271", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    strSql &= ",G0C622 = ?" : 値.Add(Refer2("保険給付", "T272", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))
                    ' That makes 42 Refer2 calls for every record updated.
                    strSql &= ",G0C623 = ?" : 値.Add(Refer2("保険給付", "T273", "TUKI = '" & rd("tb1_TUKI") & "' And TCD = " & rd("tb1_TCD") & " And HCD = " & rd("tb1_HCD") & " And DIV = 5", ""))

                    ' PKSEQ is added last because its ? is the last one in the statement.
                    strSql += " where PKSEQ = ?;" : 値.Add(rd("tb1_PKSEQ"))

                    ' One UPDATE per record, sent before the next Read.
                    _database.ExecuteSql(strSql, -1, 値.ToArray)

                End While
            End If

            retBool = True

        Catch ex As Exception
            ' The caller sees the method name in front of the message, and the original exception
            ' stays as InnerException. Records already updated are not reverted here.
            Throw New Exception("月報転記5 " & ex.Message, ex)
        Finally
            If rd IsNot Nothing Then
                ' Runs on success and on failure, so the reader is released even when a Refer2
                ' call or an UPDATE throws mid-loop.
                rd.Dispose()
            End If
        End Try

        Return retBool

    End Function

    ''' <summary>
    ''' 月報転記5_前 ： 転記前プレビュー用の GETUC05_AK に、月報転記5 と同じ値（DIV 5）を転記し、
    ''' 月報転記4_前 が GETUC04_AK で 0 にする項目に当たる G0C627～G0C631 を 0 にする。
    ''' </summary>
    Public Function 月報転記5_前() As Boolean
        Dim reader As Odbc.OdbcDataReader = Nothing

        月報転記5_前 = False

        ' Unlike 月報転記5, this query does not select PKSEQ, so the UPDATE below locates rows by
        ' TUKI, TCD and HCD instead.
        Dim SQL As String = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.DIV as tb1_DIV"
        SQL += ",tb1.CHKKEY as tb1_CHKKEY"
        SQL += ",tb1.G0C530 as tb1_G0C530"
        SQL += ",tb1.G0C531 as tb1_G0C531"
        SQL += ",tb1.G0C532 as tb1_G0C532"
        SQL += ",tb1.G0C533 as tb1_G0C533"
        SQL += ",tb1.G0C534 as tb1_G0C534"
        SQL += ",tb1.G0C535 as tb1_G0C535"
        SQL += ",tb1.G0C536 as tb1_G0C536"
        SQL += ",tb1.G0C537 as tb1_G0C537"
        SQL += ",tb1.G0C538 as tb1_G0C538"
        SQL += ",tb1.G0C539 as tb1_G0C539"
        SQL += ",tb1.G0C540 as tb1_G0C540"
        SQL += ",tb1.G0C541 as tb1_G0C541"
        SQL += ",tb1.G0C542 as tb1_G0C542"
        SQL += ",tb1.G0C543 as tb1_G0C543"
        SQL += ",tb1.G0C544 as tb1_G0C544"
        SQL += ",tb1.G0C545 as tb1_G0C545"
        SQL += ",tb1.G0C546 as tb1_G0C546"
        SQL += ",tb1.G0C547 as tb1_G0C547"
        SQL += ",tb1.G0C548 as tb1_G0C548"
        SQL += ",tb1.G0C549 as tb1_G0C549"
        SQL += ",tb1.G0C550 as tb1_G0C550"
        SQL += ",tb1.G0C551 as tb1_G0C551"
        SQL += ",tb1.G0C552 as tb1_G0C552"
        SQL += ",tb1.G0C553 as tb1_G0C553"
        SQL += ",tb1.G0C603 as tb1_G0C603"
        SQL += ",tb1.G0C604 as tb1_G0C604"
        SQL += ",tb1.G0C605 as tb1_G0C605"
        SQL += ",tb1.G0C606 as tb1_G0C606"
        SQL += ",tb1.G0C607 as tb1_G0C607"
        SQL += ",tb1.G0C608 as tb1_G0C608"
        SQL += ",tb1.G0C609 as tb1_G0C609"
        SQL += ",tb1.G0C610 as tb1_G0C610"
        SQL += ",tb1.G0C611 as tb1_G0C611"
        SQL += ",tb1.G0C615 as tb1_G0C615"
        SQL += ",tb1.G0C616 as tb1_G0C616"
        SQL += ",tb1.G0C617 as tb1_G0C617"
        SQL += ",tb1.G0C618 as tb1_G0C618"
        SQL += ",tb1.G0C619 as tb1_G0C619"
        SQL += ",tb1.G0C620 as tb1_G0C620"
        SQL += ",tb1.G0C621 as tb1_G0C621"
        SQL += ",tb1.G0C622 as tb1_G0C622"
        SQL += ",tb1.G0C623 as tb1_G0C623"
        SQL += ",tb1.G0C627 as tb1_G0C627"
        SQL += ",tb1.G0C628 as tb1_G0C628"
        SQL += ",tb1.G0C629 as tb1_G0C629"
        SQL += ",tb1.G0C630 as tb1_G0C630"
        SQL += ",tb1.G0C631 as tb1_G0C631"
        SQL += " from GETUC05_AK as tb1"

        SQL += " where tb1.TUKI = ? and tb1.TCD = ? and tb1.HCD = ?;"

        Try
            ' Binds YearMonth, PrefectureCode and InsurerNumber to the three ? marks in that
            ' order.
            reader = _database.ExecuteSql2(SQL, -1, YearMonth, PrefectureCode, InsurerNumber)
            ' When no GETUC05_AK record matches, no UPDATE runs and the method returns True.
            If reader.HasRows = True Then
                While reader.Read = True

                    ' A fresh list is made for each record. As in 月報転記5, each ? is paired by
                    ' position with the value added on the same line.
                    Dim 値 As New List(Of Object)
                    Dim SQL2 As String = "UPDATE GETUC05_AK SET "
                    ' The SET columns and Refer2 sources match 月報転記5 entry for entry, so the two
                    ' tables receive the same values only while both lists stay identical.
                    SQL2 &= " G0C530 = ?" : 値.Add(Refer2("保険給付", "T281", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C531 = ?" : 値.Add(Refer2("保険給付", "T283", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C532 = ?" : 値.Add(Refer2("保険給付", "T284", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C533 = ?" : 値.Add(Refer2("保険給付", "T285", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C534 = ?" : 値.Add(Refer2("保険給付", "T286", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C535 = ?" : 値.Add(Refer2("保険給付", "T261", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C536 = ?" : 値.Add(Refer2("保険給付", "T263", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C537 = ?" : 値.Add(Refer2("保険給付", "T264", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C538 = ?" : 値.Add(Refer2("保険給付", "T265", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C539 = ?" : 値.Add(Refer2("保険給付", "T266", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C540 = ?" : 値.Add(Refer2("食事差額", "T111", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C541 = ?" : 値.Add(Refer2("食事差額", "T114", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C542 = ?" : 値.Add(Refer2("食事差額", "T115", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C543 = ?" : 値.Add(Refer2("食事差額", "T116", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C544 = ?" : 値.Add(Refer2("秋田療養費", "RK271", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C545 = ?" : 値.Add(Refer2("秋田療養費", "RK272", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C546 = ?" : 値.Add(Refer2("秋田療養費", "RK273", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C547 = ?" : 値.Add(Refer2("秋田療養費", "RK274", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C548 = ?" : 値.Add(Refer2("秋田療養費", "RK275", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C549 = ?" : 値.Add(Refer2("秋田移送費", "IK31", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C550 = ?" : 値.Add(Refer2("秋田移送費", "IK32", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C551 = ?" : 値.Add(Refer2("秋田移送費", "IK33", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C552 = ?" : 値.Add(Refer2("秋田移送費", "IK34", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C553 = ?" : 値.Add(Refer2("秋田移送費", "IK35", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C603 = ?" : 値.Add(Refer2("保険給付", "T11", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C604 = ?" : 値.Add(Refer2("保険給付", "T12", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C605 = ?" : 値.Add(Refer2("保険給付", "T13", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C606 = ?" : 値.Add(Refer2("保険給付", "T21", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C607 = ?" : 値.Add(Refer2("保険給付", "T22", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C608 = ?" : 値.Add(Refer2("保険給付", "T23", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C609 = ?" : 値.Add(Refer2("保険給付", "T31", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C610 = ?" : 値.Add(Refer2("保険給付", "T32", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C611 = ?" : 値.Add(Refer2("保険給付", "T33", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C615 = ?" : 値.Add(Refer2("保険給付", "T41", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C616 = ?" : 値.Add(Refer2("保険給付", "T42", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C617 = ?" : 値.Add(Refer2("保険給付", "T43", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C618 = ?" : 値.Add(Refer2("保険給付", "T261", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C619 = ?" : 値.Add(Refer2("保険給付", "T262", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C620 = ?" : 値.Add(Refer2("保険給付", "T263", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C621 = ?" : 値.Add(Refer2("保険給付", "T271", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C622 = ?" : 値.Add(Refer2("保険給付", "T272", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    SQL2 &= ",G0C623 = ?" : 値.Add(Refer2("保険給付", "T273", "TUKI = '" & reader("tb1_TUKI") & "' And TCD = " & reader("tb1_TCD") & " And HCD = " & reader("tb1_HCD") & " And DIV = 5", ""))
                    ' These five columns are set to the literal 0 in the SQL text. Nothing is
                    ' added to 値 for them, so the WHERE values follow straight after the value for
                    ' G0C623.
                    SQL2 &= ",G0C627 = 0"
                    SQL2 &= ",G0C628 = 0"
                    SQL2 &= ",G0C629 = 0"
                    SQL2 &= ",G0C630 = 0"
                    SQL2 &= ",G0C631 = 0"
                    ' Because rows are matched on the key triple, when several GETUC05_AK rows
                    ' share it each of them gets these values, and each iteration repeats the same
                    ' update.
                    SQL2 += " where TUKI = ? and TCD = ? and HCD = ?;"
                    値.AddRange({reader("tb1_TUKI"), reader("tb1_TCD"), reader("tb1_HCD")})

                    ' The three key values were appended after the 42 SET values, matching the
                    ' order of the ? marks.
                    _database.ExecuteSql(SQL2, -1, 値.ToArray)

                End While
            End If

            ' Returning from inside Try still runs Finally, so the reader is released before the
            ' caller gets True.
            Return True

        Catch ex As Exception
            ' Adds the method name to the message and keeps the original as InnerException. Rows
            ' already updated stay updated.
            Throw New Exception("月報転記5_前 " & ex.Message, ex)

        Finally
            ' Is Nothing = False is the same test as IsNot Nothing.
            If reader Is Nothing = False Then reader.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' 退職振全更 ： 退職振替の区分 gikbn1（1:退職振替分、2:徴収金等）の全体分（DIV 0）を、
    ''' 同じ年度・都道府県・保険者・区分の DIV 1～4 の合計で更新する（DIV 5 の前期高齢者分は全体分に含めない）。
    ''' 全体分の行は 退職振替前(gikbn1, 0) で作成しておく。行がなければ何も更新しない。
    ''' </summary>
    Public Function 退職振全更(gikbn1 As Integer) As Boolean
        ' 退職振合計 runs first, and its 26 by 5 totals are then written to the DIV 0 row. gikbn1 binds
        ' to the KBN ? after the three fixed keys. For example, DIV 1 to 4 rows with T11 = 10, 20,
        ' 30 and 40 give T11 = 100 in the DIV 0 row, and a DIV 5 row holding 7 is left out.
        Try
            退職振書込(gikbn1, 0, 退職振合計("tb1.KBN = ? and tb1.DIV >= 1 and tb1.DIV <= 4", gikbn1))
        Catch ex As Exception
            Throw New Exception("退職振全更 " & ex.Message, ex)
        End Try
        ' Reached only when both the read and the write succeeded.
        Return True
    End Function

    ''' <summary>
    ''' 退職振03更 ： 退職振替の区分3（退職振替分－徴収金等）の gDIV 分を、
    ''' 同じ DIV の区分1（退職振替分）から区分2（徴収金等）を引いた値で更新する。
    ''' 区分3の行は 退職振替前(3, gDIV) で作成しておく。行がなければ何も更新しない。
    ''' </summary>
    Public Function 退職振03更(gDIV As Integer) As Boolean
        Try
            ' Both sums are filtered by the same gDIV, so only KBN 1 and KBN 2 rows of that DIV
            ' take part.
            Dim 退職分(,) As Decimal = 退職振合計("tb1.KBN = 1 and tb1.DIV = ?", gDIV)
            Dim 徴収分(,) As Decimal = 退職振合計("tb1.KBN = 2 and tb1.DIV = ?", gDIV)
            ' These bounds match 退職振合計, which fills only indices 1 to 26 and 1 to 5. Row 0 and
            ' column 0 stay zero and are never written.
            For g As Integer = 1 To 26
                ' The difference is not clipped. For example, 退職分 T11 = 50 and 徴収分 T11 = 80 leave
                ' -30, which is written as is.
                For k As Integer = 1 To 5
                    退職分(g, k) -= 徴収分(g, k)
                Next
            Next
            退職振書込(3, gDIV, 退職分)
        Catch ex As Exception
            Throw New Exception("退職振03更 " & ex.Message, ex)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' 退職振替の金額項目 T11～T265（T{行 1～26}{列 1～5}）を、FiscalYear・PrefectureCode・InsurerNumber と
    ''' pCond（? の値は pValues）に合う行について合計して返す（添字は (行, 列)）。合う行がなければすべて 0。
    ''' </summary>
    Private Function 退職振合計(ByVal pCond As String, ByVal ParamArray pValues() As Object) As Decimal(,)
        Dim dr As OdbcDataReader = Nothing
        ' Dim 金額(26, 5) creates indices 0 to 26 and 0 to 5, all starting at 0. A total that comes
        ' back NULL keeps that 0.
        Dim 金額(26, 5) As Decimal
        Dim SQL As String = "select "
        ' Builds one sum per item, 130 in all, naming each by joining g and k. For example, g = 1
        ' and k = 1 give T11, and g = 12 and k = 3 give T123.
        For g As Integer = 1 To 26
            For k As Integer = 1 To 5
                ' The first item is preceded by a space and every later one by a comma, so the
                ' list never starts with a comma.
                SQL &= If(g = 1 And k = 1, " ", ",") & "sum(tb1.T" & g & k & ") as tb1_T" & g & k
            Next
        Next
        SQL &= " from 退職振替 as tb1"
        SQL &= " where tb1.NENDO = ?"
        SQL &= " and tb1.TCD = ?"
        SQL &= " and tb1.HCD = ?"
        ' pCond is inserted as text after the three fixed conditions. Any ? it contains is
        ' therefore bound after FiscalYear, PrefectureCode and InsurerNumber, in the order of
        ' pValues.
        SQL &= " and " & pCond & ";"
        Try
            ' Concat appends pValues to the three fixed keys, giving the full argument list in
            ' placeholder order.
            dr = _database.ExecuteSql2(SQL, -1, New Object() {FiscalYear, PrefectureCode, InsurerNumber}.Concat(pValues).ToArray)
            ' An aggregate with no GROUP BY returns one row even when nothing matches, and its
            ' sums are then NULL. The IsDBNull test below is what leaves those entries at 0.
            If dr.Read Then
                For g As Integer = 1 To 26
                    For k As Integer = 1 To 5
                        If Not IsDBNull(dr("tb1_T" & g & k)) Then 金額(g, k) = dr("tb1_T" & g & k)
                    Next
                Next
            End If
        Finally
            ' Runs whether the read succeeded or threw. Exceptions are not wrapped here and reach
            ' the calling method's Catch.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' The array is returned with index 0 unused in both dimensions.
        Return 金額
    End Function

    ''' <summary>
    ''' 退職振替の FiscalYear・PrefectureCode・InsurerNumber・区分 gikbn1・gDIV の行の T11～T265 に 金額 を書く。
    ''' </summary>
    Private Sub 退職振書込(ByVal gikbn1 As Integer, ByVal gDIV As Integer, ByVal 金額(,) As Decimal)
        ' The SET list is built in the same g, k order that fills 値, so each ? stays aligned with
        ' its value.
        Dim SQL As String = "UPDATE 退職振替 SET "
        Dim 値 As New List(Of Object)
        For g As Integer = 1 To 26
            For k As Integer = 1 To 5
                SQL &= If(g = 1 And k = 1, " ", ",") & "T" & g & k & " = ?"
                値.Add(金額(g, k))
            Next
        Next
        ' The five key placeholders come after the 130 SET values, matching the AddRange order
        ' that follows.
        SQL &= " where NENDO = ?"
        SQL &= " and TCD = ?"
        SQL &= " and HCD = ?"
        SQL &= " and KBN = ?"
        SQL &= " and DIV = ?;"
        値.AddRange({FiscalYear, PrefectureCode, InsurerNumber, gikbn1, gDIV})
        ' If no row has these keys, the UPDATE changes nothing and no row is inserted.
        _database.ExecuteSql(SQL, -1, 値.ToArray)
    End Sub

End Class

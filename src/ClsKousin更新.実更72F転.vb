' Copies breakdown figures from 附表分解F into the matching JISY08F221 rows for the current
' FiscalYear, PrefectureNumber and InsurerNumber. One joined SELECT is read row by row. Each row
' builds and runs its own UPDATE, filling codes, amounts, a looked-up name and an adjustment rate.
' The name and rate come from Refer and Refer2 lookups on 附表事業名.
Imports System.Data.Odbc

Partial Public Class ClsKousin更新

    ''' <summary>
    ''' Returns True once every joined row has been updated; any failure is rethrown with the method
    ''' name prefixed, so False never reaches the caller.
    ''' </summary>
    Function 実更72F転() As Boolean
        実更72F転 = False

        Dim thisReader As Odbc.OdbcDataReader = Nothing

        Dim thisSQL As String

        thisSQL = "select "

        '事業名
        thisSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        thisSQL &= ",tb1.NENDO as tb1_NENDO"
        thisSQL &= ",tb1.TCD as tb1_TCD"
        thisSQL &= ",tb1.HCD as tb1_HCD"
        thisSQL &= ",tb1.J0001 as tb1_J0001"
        thisSQL &= ",tb1.J0002 as tb1_J0002"
        thisSQL &= ",tb1.J0003 as tb1_J0003"
        thisSQL &= ",tb1.J0004 as tb1_J0004"
        thisSQL &= ",tb1.J0010 as tb1_J0010"
        thisSQL &= ",tb1.J0011 as tb1_J0011"
        thisSQL &= ",tb1.J0012 as tb1_J0012"
        thisSQL &= ",tb1.J0013 as tb1_J0013"
        thisSQL &= ",tb1.J0014 as tb1_J0014"
        thisSQL &= ",tb1.J0015 as tb1_J0015"
        thisSQL &= ",tb1.J0016 as tb1_J0016"
        thisSQL &= ",tb1.J0017 as tb1_J0017"
        thisSQL &= ",tb1.J0018 as tb1_J0018"
        thisSQL &= ",tb1.J0019 as tb1_J0019"
        thisSQL &= ",tb1.J0161 as tb1_J0161"

        thisSQL &= ",tb2.大CD as tb2_大CD"
        thisSQL &= ",tb2.中CD as tb2_中CD"
        thisSQL &= ",tb2.小CD as tb2_小CD"
        thisSQL &= ",tb2.F0001 as tb2_F0001"
        thisSQL &= ",tb2.F0002 as tb2_F0002"
        thisSQL &= ",tb2.F0003 as tb2_F0003"
        thisSQL &= ",tb2.F0005 as tb2_F0005"
        thisSQL &= ",tb2.F0006 as tb2_F0006"

        thisSQL &= " from JISY08F221 as tb1"
        ' tb1.DIV is matched against tb2.SEQ, so each JISY08F221 row pairs with the 附表分解F entry of
        ' the same sequence.
        thisSQL &= " inner join 附表分解F as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD = tb2.HCD and tb1.DIV = tb2.SEQ"

        thisSQL &= " where tb1.NENDO = '" & FiscalYear & "'"
        thisSQL &= " and tb1.TCD = " & PrefectureNumber.ToString & " and tb1.HCD = " & InsurerNumber.ToString
        ' Only 附表分解F entries with DIV 02 are taken, which per the notes below are the
        ' prefecture-level items.
        thisSQL &= " and tb2.DIV = 02"

        'SEQ = 01:区域事業名
        'SEQ = 02:都道府県別事業名
        '種類 = 3:都道府県名
        thisSQL &= ";"

        Try
            '検索
            thisReader = _database.ExecuteSql2(thisSQL, -1)
            If thisReader.HasRows Then
                While thisReader.Read() = True
                    Dim strSql As String = ""

                    Dim vNENDO As Date = thisReader("tb1_NENDO")
                    ' Joins the three code parts into the lookup key; for example 大 "01", 中 "02",
                    ' 小 "03" gives "010203".
                    Dim vCD As String = thisReader("tb2_大CD") & thisReader("tb2_中CD") & thisReader("tb2_小CD")

                    strSql = "UPDATE JISY08F221 SET "
                    '交付内事業コード：

                    strSql += " J0001 =  " & "'" & Replace(thisReader("tb2_大CD") & thisReader("tb2_中CD") & thisReader("tb2_小CD"), "'", "''") & "'"
                    strSql += ",J0002 =  " & "'" & Replace(thisReader("tb2_大CD").ToString(), "'", "''") & "'"
                    strSql += ",J0003 =  " & "'" & Replace(thisReader("tb2_中CD").ToString(), "'", "''") & "'"
                    strSql += ",J0004 =  " & "'" & Replace(thisReader("tb2_小CD").ToString(), "'", "''") & "'"

                    '大・中・小CD名 
                    strSql += ",J0010 =  '" & Replace(Refer("附表事業名", "中名称", "NENDO = '" & vNENDO & "' And 区分 = 2 And CD = '" & vCD & "'", ""), "'", "''") & "'"

                    strSql += ",J0011 =  " & thisReader("tb2_F0001")      '交付額（算出）
                    strSql += ",J0012 =  " & thisReader("tb2_F0002")      '交付額（決定）

                    strSql += ",J0013 =  " & thisReader("tb2_F0003")      '交付額（内示）
                    ' The local share is always reset to zero, whatever the source row holds.
                    strSql += ",J0014 =  " & 0    '地方負担額（内示）

                    strSql += ",J0015 =  " & thisReader("tb2_F0005")      '満額決定額
                    strSql += ",J0016 =  " & thisReader("tb2_F0006")      '満額調整額
                    '調整率：
                    strSql += ",J0017 =  " & Refer2("附表事業名", "調整率", "NENDO = '" & vNENDO & "' And 区分 = 2 And CD = '" & vCD & "'", "")

                    ' Each row is updated separately by its PKSEQ key while the reader is still
                    ' open.
                    strSql += " where PKSEQ = " & thisReader("tb1_PKSEQ") & ";"

                    _database.ExecuteSql(strSql, -1)
                End While
            End If
            実更72F転 = True
        Catch ex As Exception
            Throw New Exception("実更72F転 " & ex.Message, ex)
        Finally
            'リソース開放
            If thisReader IsNot Nothing Then
                thisReader.Dispose()
            End If
        End Try
    End Function

End Class

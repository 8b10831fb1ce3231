Imports System.Data.Odbc
Imports System.IO
Imports System.Text

''' <summary>
''' Shared helpers for the pages: INI file access, string slicing, single-value ODBC lookups,
''' era-year conversion, log table and log file output, rounding, and mapping of category codes to
''' report labels. Each database helper opens its own OdbcDatabase connection on the "kokuho" DSN
''' unless given another DSN or connection, and disposes it in Finally. Failures come back as an
''' Exception whose message starts with the method name and which wraps the original exception.
''' </summary>
Public Class ClsCommon
    ''' <summary>
    ''' String.Format template with seven placeholders, {0} to {6}, so a caller must pass seven
    ''' arguments; ErrorLogMessageFormat exposes the same text.
    ''' </summary>
    Public Const LOGMSG_ERR = "USERIP={0} BROWSER={1} USER={2} {3}_{4}  {5}:{6}"

#Region "構造体定義"

    Public Structure Param_Struct
        Dim guserid As String
        Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
        Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
        Dim gﾈﾝｹﾞﾂ As Date
        Dim gﾈﾝﾄﾞ As Date

        Dim gdiv As Integer
        Dim gklpara As String

        Dim gmenu As String             '会社メニューを表す名称
        Dim gmenu1 As String
        Dim gmenu2 As String
        Dim gmenu3 As String

        Dim gken As String
        Dim ggap As String
        Dim gopt1 As String
        Dim gopt2 As String
        Dim gkis As String
        Dim gikbn1 As Integer
        Dim gikbn2 As Integer
        Dim gikbn3 As Integer
        Dim gskbn1 As String
        Dim gskbn2 As String
        Dim gskbn3 As String

        '国費照会（20230426）
        Dim gCd1 As Integer
        Dim gCd2 As Integer
        Dim gCd3 As Integer
        Dim gCd4 As Integer
        Dim gCd5 As Integer
        Dim gTitanNo As String
        Dim g保険者選択 As Integer
        Dim g内訳CD As Integer
        Dim g被保CD As Integer
        Dim gS_TUKI As Date
        Dim gE_TUKI As Date
    End Structure

    ''' <summary>
    ''' 選択F is declared without a size, so it stays Nothing until the array is created, for example
    ''' with ReDim, before elements are assigned.
    ''' </summary>
    Public Structure MenuF

        Dim 処理F As Integer
        Dim 県計F As Integer
        Dim 複保F As Integer
        Dim 継続F As String
        Dim 再設F As Integer   '//添付にて機能保留2005/01/07
        Dim 選択F() As Integer
    End Structure

    Public Structure Sel_Struct
        Dim gSelCmd As String
        Dim gSelNo2 As Integer
        Dim gSelData1 As String
        Dim gSelData2 As String
        Dim gSelData3 As String
        Dim gSelItem1 As String
        Dim gSelItem2 As String
        Dim gSelItem3 As String
        Dim gSelGmn As Integer
        Dim gSelRen As Integer
    End Structure

    Public Structure PriSel_Struct
        Dim Sel() As Integer
    End Structure

    Public Structure SubGmn_Struct
        Dim gRtn As String
    End Structure

#End Region

#Region "Windows APIの宣言"

    ' WIN32API:INIファイル読み出しの宣言
    Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" _
                  (ByVal lpApplicationName As String, ByVal lpKeyName As String, _
                   ByVal lpDefault As String, ByVal lpReturnedString As String, _
                   ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    ' WIN32API:INIファイル書き込みの宣言
    Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" _
                   (ByVal lpAppName As String, ByVal lpKeyName As String, _
                   ByVal lpString As String, ByVal lplFileName As String) As Integer

#End Region

    ReadOnly Property ErrorLogMessageFormat As String
        Get
            Return LOGMSG_ERR
        End Get
    End Property
#Region "INIファイルの処理"

    ''' <summary>
    ''' Reads one key from an INI file through the ANSI API into a 255-character buffer. The API
    ''' returns how many characters it copied, and 0 gives "". Otherwise the text up to the first
    ''' null char written by the API is returned.
    ''' </summary>
    Public Function Inifile_Read(ByVal pFile As String, ByVal pApp As String, ByVal pKey As String) As String
        Dim rtn As Integer
        Dim stStr, stDef As String

        stStr = Space(255)
        Inifile_Read = ""
        stDef = ""

        ' stDef is empty, so a missing section or key leaves rtn at 0 and the function returns "".
        rtn = GetPrivateProfileString(pApp, pKey, stDef, stStr, stStr.Length, pFile)
        If rtn <> 0 Then
            Inifile_Read = stStr.Substring(0, stStr.IndexOf(vbNullChar))
        End If

    End Function

    ''' <summary>
    ''' The API's return value is discarded, so the caller gets no sign that a write failed.
    ''' </summary>
    Public Sub Inifile_Write(ByVal pFile As String, ByVal pApp As String, ByVal pKey As String, ByVal pParam As String)

        WritePrivateProfileString(pApp, pKey, pParam, pFile)

    End Sub

#End Region

#Region "文字数字の処理"

    ''' <summary>
    ''' 与えられた文字列を半角に変換し数値化する
    ''' </summary>
    ''' <param name="pData">変換対象の文字列（全角数値もＯＫ）</param>
    ''' <returns>数値型の結果値</returns>
    ''' <remarks></remarks>
    Function Num(ByVal pData As String) As Decimal

        ' StrConv Narrow turns full-width digits and signs into half-width, so "１２３" becomes "123"
        ' and parses to 123. Anything IsNumeric rejects gives 0 rather than an error.
        Num = 0
        pData = StrConv(pData, VbStrConv.Narrow)

        If IsNumeric(pData) Then
            Num = Decimal.Parse(pData)
        End If

    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter. Left("ABC", 5)
    ''' returns "ABC".
    ''' </summary>
    Public Function Left(ByVal stTarget As String, ByVal iLength As Integer) As String

        If (iLength <= stTarget.Length) Then
            Left = stTarget.Substring(0, iLength)
        Else
            Left = stTarget
        End If

    End Function

    ''' <summary>
    ''' 1-based start like the VB runtime Mid. Mid("ABCDE", 2) returns "BCDE". A start past the end
    ''' returns String.Empty instead of throwing.
    ''' </summary>
    Public Function Mid(ByVal stTarget As String, ByVal iStart As Integer) As String

        If (iStart <= stTarget.Length) Then
            Mid = stTarget.Substring(iStart - 1)
        Else
            Mid = String.Empty
        End If

    End Function

    ''' <summary>
    ''' The length is clamped at the end of the string. For Mid("ABCDE", 4, 5), 4 + 5 - 1 = 8 is
    ''' greater than 5, so Substring(3) gives "DE".
    ''' </summary>
    Public Function Mid(ByVal stTarget As String, ByVal iStart As Integer, ByVal iLength As Integer) As String

        If (iStart <= stTarget.Length) Then
            If (((iStart + iLength) - 1) <= stTarget.Length) Then
                Mid = stTarget.Substring(iStart - 1, iLength)
            Else
                Mid = stTarget.Substring(iStart - 1)
            End If
        Else
            Mid = String.Empty
        End If

    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter. Right("ABCDE",
    ''' 2) returns "DE". 区分名表示4 to 区分名表示6 use it to take the last digit of a code.
    ''' </summary>
    Public Function Right(ByVal stTarget As String, ByVal iLength As Integer) As String

        If (iLength <= stTarget.Length) Then
            Right = stTarget.Substring(stTarget.Length - iLength)
        Else
            Right = stTarget
        End If

    End Function

#End Region

#Region "共通処理"

    ''' <summary>
    ''' Returns the first column of the first row of SELECT pItem FROM pTable [Where pCond] as text.
    ''' The empty-value default depends on whether the item is numeric: "0" for numeric, ""
    ''' otherwise. It applies when there are no rows or the value is NULL. pTable, pItem and pCond
    ''' go into the SQL unchanged, so callers supply ready-made SQL fragments.
    ''' </summary>
    Public Function Refer(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "", Optional ByVal pDsn As String = "") As String

        Dim rtn As String = ""
        Dim isComp As Boolean = False
        Dim myReader As OdbcDataReader = Nothing
        Dim MyDb As New OdbcDatabase
        Dim sql As String = ""
        Dim tbl_sc As New DataTable
        Dim sc As String
        Dim chk_num As Boolean = False

        ' An item containing any of + - * / counts as an expression. It gets the alias "item" so
        ' GetValue can find it by name, and it always uses the numeric default "0".
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 _
            Or pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            isComp = True       '計算項目
            chk_num = True

            pItem += " as item"

        End If

        sql = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            sql += " Where " & pCond
        End If
        sql += ";"

        Try
            If pDsn = "" Then
                MyDb.Connect("kokuho")
            Else
                MyDb.Connect(pDsn)
            End If

            ' For a plain column, the schema of pTable decides the default. Text, date and time
            ' types use "", every other type uses "0". A column that is not found in the schema
            ' keeps chk_num False, so it gets "".
            If Not isComp Then
                tbl_sc = MyDb.GetSchema(pTable.ToLower)

                For i As Integer = 0 To tbl_sc.Rows.Count - 1
                    ' COLUMN_NAME is compared with pItem lowercased, so the match depends on the
                    ' schema returning lowercase names.
                    If tbl_sc.Rows(i).Item("COLUMN_NAME").ToString = pItem.ToLower Then
                        sc = tbl_sc.Rows(i).Item("TYPE_NAME")
                        If sc.IndexOf("varchar", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or sc.IndexOf("char", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or sc.IndexOf("date", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or sc.IndexOf("time", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or sc.IndexOf("timestamp", StringComparison.OrdinalIgnoreCase) >= 0 Then
                            chk_num = False
                        Else
                            chk_num = True
                        End If
                        Exit For
                    End If
                Next
            End If

            ' Only the first row is read, even if pCond matches several.
            myReader = MyDb.ExecuteSql2(sql, -1)

            If myReader.HasRows Then
                myReader.Read()
                If isComp Then
                    rtn = GetValue(myReader, "item", chk_num)
                Else
                    rtn = GetValue(myReader, pItem, chk_num)
                End If
            Else
                If chk_num Then
                    rtn = "0"
                Else
                    rtn = ""
                End If
            End If

            'クローズ
            MyDb.Disconnect()
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Refer " + ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
            MyDb.Dispose()
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Like Refer, but returns the first column of the first row as Decimal. No rows or NULL gives
    ''' 0. A value that CDec cannot convert raises an exception wrapped with the "Refer2" prefix.
    ''' </summary>
    Public Function Refer2(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "", Optional ByVal pDsn As String = "") As Decimal

        Dim rtn As Decimal = 0
        Dim myReader As OdbcDataReader = Nothing
        Dim MyDb As New OdbcDatabase
        Dim sql As String = ""


        ' Expressions get the alias "item" only for readability. The value is read by position 0,
        ' so the alias is not needed to fetch it.
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 _
            Or pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then

            pItem += " as item"

        End If

        sql = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            sql += " Where " & pCond
        End If
        sql += ";"

        Try
            If pDsn = "" Then
                MyDb.Connect("kokuho")
            Else
                MyDb.Connect(pDsn)
            End If

            myReader = MyDb.ExecuteSql2(sql, -1)

            If myReader.HasRows Then
                myReader.Read()

                If Not IsDBNull(myReader(0)) Then

                    rtn = CDec(myReader(0))

                End If
            End If

            'クローズ
            MyDb.Disconnect()
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Refer2 " + ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
            MyDb.Dispose()
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Row-existence test on pItem = pData, with an optional extra AND condition. With pKbn = 1 the
    ''' result is True when at least one row matches. With any other pKbn it is True when no row
    ''' matches. The string overload quotes pData through QuoteText.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As String, ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean

        Exist = False   'pKbn:1 Noneの時True, pKbn:0 Hitの時True
        Dim MyDb As New OdbcDatabase
        Dim sql As String = ""
        sql = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = '" & QuoteText(pData) & "'"

        If pCond <> "" Then
            sql += " AND " & pCond
        End If

        sql += ";"

        ' Oracle接続
        Try
            MyDb.Connect("kokuho")

            '表の読み込み・表示
            Dim myReader As OdbcDataReader = MyDb.ExecuteSql2(sql, -1)

            ' Only HasRows is checked; no row is read, and the count of matches does not matter.
            If myReader.HasRows Then
                'データなし　TRUE
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            ElseIf pKbn = 1 Then
                'データあり FALSE
                Exist = False
            Else
                'データあり区分0の時 TRUE
                Exist = True
            End If

            'クローズ
            MyDb.Disconnect()
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " + ex.Message, ex)
        Finally
            MyDb.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Same test for a Long key. pData is concatenated without quotes, so pItem must be a numeric
    ''' column.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As Long, ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean

        Exist = False   'pKbn:1 Noneの時True, pKbn:0 Hitの時True
        Dim MyDb As New OdbcDatabase
        Dim sql As String = ""
        sql = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData

        If pCond <> "" Then
            sql += " AND " & pCond
        End If

        sql += ";"

        ' Oracle接続
        Try
            MyDb.Connect("kokuho")

            '表の読み込み・表示
            Dim myReader As OdbcDataReader = MyDb.ExecuteSql2(sql, -1)

            If myReader.HasRows Then
                'データなし　TRUE
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            ElseIf pKbn = 1 Then
                'データあり FALSE
                Exist = False
            Else
                'データあり区分0の時 TRUE
                Exist = True
            End If

            'クローズ
            MyDb.Disconnect()
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " + ex.Message, ex)
        Finally
            MyDb.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Same test for a Decimal key. The value is turned into text by VB string concatenation
    ''' without quotes.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As Decimal, ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean

        Exist = False   'pKbn:1 Noneの時True, pKbn:0 Hitの時True
        Dim MyDb As New OdbcDatabase
        Dim sql As String = ""
        sql = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData

        If pCond <> "" Then
            sql += " AND " & pCond
        End If

        sql += ";"

        ' Oracle接続
        Try
            MyDb.Connect("kokuho")

            '表の読み込み・表示
            Dim myReader As OdbcDataReader = MyDb.ExecuteSql2(sql, -1)

            If myReader.HasRows Then
                'データなし　TRUE
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            ElseIf pKbn = 1 Then
                'データあり FALSE
                Exist = False
            Else
                'データあり区分0の時 TRUE
                Exist = True
            End If

            'クローズ
            MyDb.Disconnect()
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " + ex.Message, ex)
        Finally
            MyDb.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Finds the GENGO row whose SDATE..EDATE range contains pDate. It returns the GENGO name, a
    ''' space, and the year inside that era. The era year is the year of pDate minus the year of
    ''' SDATE plus 1, so the first calendar year of an era is year 1. No matching row gives "".
    ''' </summary>
    Public Function GetWareki(ByVal pDate As String) As String

        Dim rtn As String = ""
        Dim sdate As String

        Dim myReader As OdbcDataReader = Nothing
        Dim MyDb As New OdbcDatabase
        Dim sql As String = ""

        ' SDATE and EDATE are compared as text with pDate, so pDate must be in the same format as
        ' the stored values for the range test to hold.
        sql = "SELECT * FROM GENGO Where SDATE <= '" & QuoteText(pDate) & "'" _
            & " AND EDATE >= '" & QuoteText(pDate) & "';"

        Try
            MyDb.Connect("kokuho")

            myReader = MyDb.ExecuteSql2(sql, -1)

            If myReader.HasRows Then
                myReader.Read()
                Dim strGENGO As String = myReader.Item("GENGO")
                sdate = myReader.Item("SDATE")
                sdate = sdate.Substring(0, 4)

                ' Both year parts come from the first four characters, which must be digits.
                ' Otherwise Integer.Parse throws and the error is wrapped with the "GetWareki"
                ' prefix.
                sdate = (Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(sdate) + 1)

                rtn = strGENGO & " " & sdate
            End If

            'クローズ
            MyDb.Disconnect()
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("GetWareki " + ex.Message, ex)
        Finally
            MyDb.Dispose()
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Variant of GetWareki that removes "/" and "-" from pDate before the lookup. It pads the era
    ''' year to two characters with a leading space. When pShort is True it abbreviates the two era
    ''' names 平成 and 令和 to H and R; other era names are left unchanged.
    ''' </summary>
    Public Function GetWarekiR(ByVal pDate As String, Optional ByVal pShort As Boolean = False) As String   '追加20190109

        Dim sdate As String
        Dim wareki As String = ""

        Dim myReader As OdbcDataReader = Nothing
        Dim MyDb As New OdbcDatabase
        Dim sql As String = ""

        '和暦のゼロ年対応　追加20190306)
        pDate = pDate.Replace("/", "").Replace("-", "")
        ' One fixed input date returns the era name and year 1 without a database lookup, with the
        ' same pShort abbreviation applied.
        If pDate = "20190101" Then
            wareki = "令和 1"
            If pShort Then
                wareki = wareki.Replace("平成", "H").Replace("令和", "R")
            End If
            Return wareki
        End If

        sql = "SELECT * FROM GENGO Where SDATE <= '" & QuoteText(pDate) & "'" _
            & " AND EDATE >= '" & QuoteText(pDate) & "';"

        Try
            MyDb.Connect("kokuho")

            myReader = MyDb.ExecuteSql2(sql, -1)

            If myReader.HasRows Then
                myReader.Read()
                Dim strGENGO As String = myReader.Item("GENGO")
                sdate = myReader.Item("SDATE")
                sdate = sdate.Substring(0, 4)

                sdate = (Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(sdate) + 1)

                ' Right(" " & sdate, 2) gives " 5" for year 5 and "12" for year 12. A three-digit
                ' year loses its first digit.
                wareki = strGENGO & Right(" " & sdate, 2)
                If pShort Then
                    wareki = wareki.Replace("平成", "H").Replace("令和", "R")
                End If
            End If

            'クローズ
            MyDb.Disconnect()
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("GetWarekiR " + ex.Message, ex)
        Finally
            MyDb.Dispose()
        End Try

        Return wareki

    End Function

    ''' <summary>
    ''' Converts a date that begins with a two-digit era year to a calendar-year form. It adds the
    ''' ADDNEN of the matching GENGO2 row to the first two characters and appends the rest of pDate.
    ''' With era year "05" and ADDNEN 100 the result is "105" followed by the remaining characters.
    ''' No matching row gives "".
    ''' </summary>
    Public Function GetSeireki(ByVal pDate As String) As String

        Dim rtn As String = ""
        Dim sdate As String
        Dim myReader As OdbcDataReader = Nothing
        Dim MyDb As New OdbcDatabase
        Dim sql As String = ""

        sql = "SELECT * FROM GENGO2 Where SDATE <= '" & QuoteText(pDate) & "'" _
            & " AND EDATE >= '" & QuoteText(pDate) & "';"

        Try
            MyDb.Connect("kokuho")

            myReader = MyDb.ExecuteSql2(sql, -1)

            If myReader.HasRows Then
                myReader.Read()
                sdate = myReader.Item("ADDNEN")

                sdate = Integer.Parse(pDate.Substring(0, 2)) + Integer.Parse(sdate)

                rtn = sdate & pDate.Substring(2)
            End If

            'クローズ
            MyDb.Disconnect()
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("GetSeireki " + ex.Message, ex)
        Finally
            MyDb.Dispose()
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Returns only the GENGO name of the row whose range contains pDate, or "" when none matches.
    ''' </summary>
    Public Function GetGengou(ByVal pDate As String) As String

        Dim rtn As String = ""
        Dim myReader As OdbcDataReader = Nothing
        Dim MyDb As New OdbcDatabase
        Dim sql As String = ""

        sql = "SELECT * FROM GENGO Where SDATE <= '" & QuoteText(pDate) & "'" _
            & " AND EDATE >= '" & QuoteText(pDate) & "';"

        Try
            MyDb.Connect("kokuho")
            myReader = MyDb.ExecuteSql2(sql, -1)

            If myReader.HasRows Then
                myReader.Read()

                rtn = myReader.Item("GENGO")
            End If

            'クローズ
            MyDb.Disconnect()
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("GetGengou " + ex.Message, ex)
        Finally
            MyDb.Dispose()
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Seconds-resolution timestamp with a tenths-of-a-second digit appended directly after the
    ''' seconds, with no separator. Millisecond 456 gives Int(4.56) = 4, so the text ends in ":ss4".
    ''' </summary>
    Public Function GetTimestamp() As String

        '' 時刻取得
        Dim date1 As Date = Date.Now
        ''年月日・時間（秒まで）をミリ秒点から取得する
        Return date1.ToString("yyyy/MM/dd HH:mm:ss") + Int(date1.Millisecond / 100).ToString
    End Function


    '**********************************************************************
    'READERから全てテキストで取り出し
    Function GetValue(ByVal myReader As OdbcDataReader, ByVal strName As String, ByVal pNum As Boolean) As String

        Dim rtn As String = ""
        Dim iOrd As Integer = 0

        ''インデックスを取得
        iOrd = myReader.GetOrdinal(strName)

        ''欠損データは抜かしておく
        If myReader.IsDBNull(iOrd) Then
            If pNum Then
                rtn = "0"
            Else
                rtn = ""
            End If
        Else
            rtn = myReader.GetValue(iOrd).ToString
        End If

        Return rtn

    End Function

    ' SQL文字列リテラル用（単一引用符を二重化）
    Private Function QuoteText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    ' SQLサニタイズ用
    Function SanitizeSQL(ByVal value As String) As String

        Dim target As String = value

        target = target.Replace("'", "")
        target = target.Replace(";", "")
        target = target.Replace(",", "")
        target = target.Replace("""", "")

        Return target

    End Function

    'データ新規作成
    Function Data_Insert(ByVal pTable As String, ByVal pNendo As String, ByVal pTuki As String, ByVal pTcd As Integer, ByVal pHcd As Integer, ByVal pDiv As Integer) As Boolean

        Dim rtn As Boolean = False
        Dim myReader As OdbcDataReader = Nothing
        Dim MyDb As New OdbcDatabase
        Dim tbl_sc As New DataTable
        Dim item_name As String = ""
        Dim sc As String = ""
        Dim sql As String = ""
        Dim dNendo As Date = CDate(pNendo)
        Dim dTuki As Date
        Dim tcd As Integer = pTcd
        Dim hcd As Integer = pHcd
        Dim div As Integer = pDiv
        Dim sChkKey As String = ""

        Dim strData As String = ""

        ' Without pTuki the row key leaves out TUKI and chkkey uses "000000" for the month part.
        ' pDiv is not part of the existence check. With tcd 5, hcd 12 and div 1 the key ends in
        ' "05", "012", "01", following four digits of NENDO's year and six of TUKI's yyyyMM.
        If pTuki = "" Then
            strData = " where NENDO = '" & dNendo & "' and TCD = " & tcd.ToString & " and HCD = " & hcd.ToString
            sChkKey = dNendo.ToString("yyyy") & "000000" & tcd.ToString("d2") & hcd.ToString("d3") & div.ToString("d2")
        Else
            dTuki = CDate(pTuki)
            strData = " where NENDO = '" & dNendo & "' and  TUKI = '" & dTuki & "' and TCD = " & tcd.ToString & " and HCD = " & hcd.ToString
            sChkKey = dNendo.ToString("yyyy") & dTuki.ToString("yyyyMM") & tcd.ToString("d2") & hcd.ToString("d3") & div.ToString("d2")
        End If

        Try

            sql = "select tcd from " & pTable & strData & ";"

            MyDb.Connect("kokuho")
            myReader = MyDb.ExecuteSql2(sql, -1)

            If myReader.HasRows Then
                MyDb.Disconnect()
                myReader.Dispose()
                Return True
            End If

            ' The same connection is reused for the schema read and the insert, so the reader is
            ' closed first.
            myReader.Dispose()

            tbl_sc = MyDb.GetSchema(pTable.ToLower)
            sql = "insert into " & pTable & " ("
            For i As Integer = 0 To tbl_sc.Rows.Count - 1
                ' A comma is written before every column from the fourth schema column onward. The
                ' column list is only well-formed when, among the first three schema columns,
                ' updchk and pkseq are the two that get skipped.
                If i > 2 Then sql += ","
                item_name = tbl_sc.Rows(i).Item("COLUMN_NAME")
                If item_name <> "updchk" Then
                    If item_name <> "pkseq" Then
                        sql += tbl_sc.Rows(i).Item("COLUMN_NAME").ToString
                    End If
                End If
            Next
            sql += ")  VALUES("
            ' This second pass must walk the schema in the same order and with the same comma rule
            ' as the column list, so that each value lines up with its column.
            For i As Integer = 0 To tbl_sc.Rows.Count - 1
                If i > 2 Then sql += ","
                item_name = tbl_sc.Rows(i).Item("COLUMN_NAME")
                sc = tbl_sc.Rows(i).Item("Type_Name")

                ' Key columns get the given values, cdate gets the current time and fdate gets
                ' null. Every other column gets '' for text, date and time types, and 0 for other
                ' types.
                Select Case item_name
                    Case "nendo"
                        sql += "'" & dNendo & "'"

                    Case "tuki"
                        If pTuki = "" Then
                            sql += "null"
                        Else
                            sql += "'" & dTuki & "'"
                        End If

                    Case "tcd"
                        sql += tcd.ToString

                    Case "hcd"
                        sql += hcd.ToString

                    Case "div"
                        sql += div.ToString

                    Case "chkkey"
                        sql += "'" & sChkKey & "'"

                    Case "cdate"
                        sql += "'" & Now & "'"

                    Case "fdate"
                        sql += "null"

                    Case "updchk"

                    Case "pkseq"

                    Case Else
                        If sc.IndexOf("varchar", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or sc.IndexOf("char", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or sc.IndexOf("date", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or sc.IndexOf("time", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or sc.IndexOf("timestamp", StringComparison.OrdinalIgnoreCase) >= 0 Then
                            sql += "''"
                        Else
                            sql += "0"
                        End If

                End Select

            Next
            sql += ");"

            ' Success is returned only after the insert runs. Any failure is rethrown with the
            ' "Data_Insert" prefix, so False is never returned.
            MyDb.ExecuteSql(sql, -1)

            MyDb.Disconnect()
            tbl_sc.Dispose()

            rtn = True

        Catch ex As Exception
            Throw New Exception("Data_Insert " + ex.Message, ex)
        Finally
            MyDb.Dispose()
        End Try

        Return rtn

    End Function

    'log出力
    Function Log_Put(ByVal pId As String, ByVal pNendo As String, ByVal pTuki As String, ByVal pHnam As String, ByVal pGyomu As String,
             ByVal pExp As String, Optional ByVal pDel As String = "") As Boolean

        Dim MyDb As New OdbcDatabase
        Dim rtn As Boolean = False

        ' データ更新処理
        Dim sql As String = "insert into log情報 (id,nendo,tuki,hnm,業務,動作内容,日付,時間,削除flg) "
        sql += "VALUES('" & QuoteText(pId) & "','" & QuoteText(pNendo) & "','" & QuoteText(pTuki)
        sql += "','" & QuoteText(pHnam) & "','" & QuoteText(pGyomu) & "','" & QuoteText(pExp) & "','"
        sql += Now.ToString("yyyy/MM/dd") & "','" & Now.ToString("HH:mm:ss") & "','" & QuoteText(pDel) & "');"

        Try
            ' Oracle接続
            MyDb.Connect("kokuho")

            'データ追加
            MyDb.ExecuteSql(sql, -1)

            'クローズ
            MyDb.Disconnect()

            rtn = True

        Catch ex As Exception
            Throw New Exception("Log_Put " + ex.Message, ex)
        Finally
            MyDb.Dispose()
        End Try

        Return rtn

    End Function

    'cyouLog出力
    Function CyouLog_Put(ByVal pId As String, ByVal pNendo1 As String, ByVal pNendo2 As String, ByVal pHnam As String, ByVal pGyomu As String, ByVal pExp As String, Optional ByVal pDel As String = "") As Boolean

        Dim MyDb As New OdbcDatabase
        Dim rtn As Boolean = False

        ' データ更新処理
        Dim sql As String = "insert into 調log情報 (id, nendo1, nendo2, hnm, 業務, 動作内容, 日付, 時間, 削除flg) "
        sql += "VALUES('" & QuoteText(pId) & "','" & QuoteText(pNendo1) & "','" & QuoteText(pNendo2)
        sql += "','" & QuoteText(pHnam) & "','" & QuoteText(pGyomu) & "','" & QuoteText(pExp) & "','"
        sql += Now.ToString("yyyy/MM/dd") & "','" & Now.ToString("HH:mm:ss") & "','" & QuoteText(pDel) & "');"

        Try
            ' Oracle接続
            MyDb.Connect("kokuho")

            'データ追加
            MyDb.ExecuteSql(sql, -1)

            'クローズ
            MyDb.Disconnect()

            rtn = True

        Catch ex As Exception
            Throw New Exception("CyouLog_Put " + ex.Message, ex)
        Finally
            MyDb.Dispose()

        End Try

        Return rtn

    End Function


    ''' <summary>
    ''' Overload that runs the insert on the caller's connection. It neither connects nor
    ''' disconnects, so pdb must already be connected, and the caller stays responsible for closing
    ''' it.
    ''' </summary>
    Function Log_Put(ByVal pdb As OdbcDatabase, ByVal pId As String, ByVal pNendo As String, ByVal pTuki As String, ByVal pHnam As String, ByVal pGyomu As String, ByVal pExp As String, Optional ByVal pDel As String = "") As Boolean

        Dim rtn As Boolean = False

        ' データ更新処理
        Dim sql As String = "insert into log情報 (id,nendo,tuki,hnm,業務,動作内容,日付,時間,削除flg) "
        sql += "VALUES('" & QuoteText(pId) & "','" & QuoteText(pNendo) & "','" & QuoteText(pTuki)
        sql += "','" & QuoteText(pHnam) & "','" & QuoteText(pGyomu) & "','" & QuoteText(pExp) & "','"
        sql += Now.ToString("yyyy/MM/dd") & "','" & Now.ToString("HH:mm:ss") & "','" & QuoteText(pDel) & "');"

        Try

            'データ追加
            pdb.ExecuteSql(sql, -1)

            rtn = True

        Catch ex As Exception
            Throw New Exception("Log_Put " + ex.Message, ex)
        Finally
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Deletes from GNERR every row that matches the ERRCD condition, on its own connection.
    ''' </summary>
    Function ERRCD削() As Boolean

        Dim MyDb As New OdbcDatabase
        Dim rtn As Boolean = False

        Dim sql As String = "  Delete From GNERR as tb1 "
        sql += " where tb1.ERRCD = '' "

        Try
            ' Oracle接続
            MyDb.Connect("kokuho")

            'データ追加
            MyDb.ExecuteSql(sql, -1)

            'クローズ
            MyDb.Disconnect()

            rtn = True

        Catch ex As Exception
            Throw New Exception("ERRCD削 " + ex.Message, ex)
        Finally
            MyDb.Dispose()
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Returns SUM(pItem) over the rows matching pCond as Decimal. SUM over no matching rows yields
    ''' NULL, which is returned as 0.
    ''' </summary>
    Public Function Refer3(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "", Optional ByVal pDsn As String = "") As Decimal

        Dim rtn As Decimal = 0
        Dim myReader As OdbcDataReader = Nothing
        Dim MyDb As New OdbcDatabase
        Dim sql As String = ""


        pItem = "sum(" & pItem & ")"
        pItem += " as item"


        sql = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            sql += " Where " & pCond
        End If
        sql += ";"

        Try

            If pDsn = "" Then
                MyDb.Connect("kokuho")
            Else
                MyDb.Connect(pDsn)
            End If

            myReader = MyDb.ExecuteSql2(sql, -1)

            If myReader.HasRows Then
                myReader.Read()
                If Not IsDBNull(myReader(0)) Then
                    rtn = CDec(myReader(0))
                End If
            End If

            'クローズ
            MyDb.Disconnect()
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Refer3 " + ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
            MyDb.Dispose()
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Rounds pValue to pDigits decimal places. ROUND_DOWN cuts toward zero and ROUND_UP moves away
    ''' from zero; any other pRound rounds half away from zero. For ROUND_DOWN, 1.234 at 2 digits is
    ''' Floor(123.4) / 100 = 1.23, and -1.234 is Ceiling(-123.4) / 100 = -1.23.
    ''' </summary>
    Public Function Round(ByVal pValue As Decimal, ByVal pDigits As Integer, Optional ByVal pRound As Integer = 0) As Decimal

        Round = 0
        ' scale is a Double, so pValue * scale is worked out in Double arithmetic, which holds
        ' only about 15 to 16 significant digits.
        Dim scale As Double = Math.Pow(10, pDigits)
        Select Case pRound
            Case enmRoundType.ROUND_DOWN
                'Math.Floor() は、与えられた小数以下の数を切り捨てる。
                If pValue > 0 Then
                    Round = Math.Floor(pValue * scale) / scale
                Else
                    Round = Math.Ceiling(pValue * scale) / scale
                End If
            ' 1.231 at 2 digits is Ceiling(123.1) / 100 = 1.24, and -1.231 is Floor(-123.1) / 100
            ' = -1.24.
            Case enmRoundType.ROUND_UP
                '切り上げ｛Math.Ceiling() は数を切り上げて、その値以上の最小の整数を返す。｝
                If pValue > 0 Then
                    Round = Math.Ceiling(pValue * scale) / scale
                Else
                    Round = Math.Floor(pValue * scale) / scale
                End If
            Case Else   '四捨五入
                ' Math.Round on a Decimal accepts only 0 to 28 digits and throws
                ' ArgumentOutOfRangeException otherwise.
                Round = Math.Round(pValue, pDigits, MidpointRounding.AwayFromZero)
        End Select

    End Function

    ''' <remarks>13桁以上が対象となる場合に切り捨て等が効かなくなるため、計算処理内容を修正した</remarks>
    Public Function Round_Over13Digit(ByVal pValue As Decimal, ByVal pDigits As Integer, Optional ByVal pRound As Integer = 0) As Decimal

        Round_Over13Digit = 0
        Dim scale As Double = Math.Pow(10, pDigits)
        Select Case pRound
            Case enmRoundType.ROUND_DOWN
                'Math.Floor() は、与えられた小数以下の数を切り捨てる。
                If pValue > 0 Then
                    Round_Over13Digit = Math.Floor(pValue * CDec(scale)) / CDec(scale)
                Else
                    Round_Over13Digit = Math.Ceiling(pValue * CDec(scale)) / CDec(scale)
                End If
            Case enmRoundType.ROUND_UP
                '切り上げ｛Math.Ceiling() は数を切り上げて、その値以上の最小の整数を返す。｝
                If pValue > 0 Then
                    Round_Over13Digit = Math.Ceiling(pValue * CDec(scale)) / CDec(scale)
                Else
                    Round_Over13Digit = Math.Floor(pValue * CDec(scale)) / CDec(scale)
                End If
            Case Else   '四捨五入
                Round_Over13Digit = Math.Round(pValue, pDigits, MidpointRounding.AwayFromZero)
        End Select

    End Function


#End Region

#Region "ログ処理"
    ''' <summary>
    ''' Tries up to 10 times, 100 ms apart (about one second in all), to open FilePath for appending
    ''' with the system default encoding. The writer is returned through StrWrt. False means every
    ''' attempt failed, and StrWrt then stays as the caller passed it.
    ''' </summary>
    Public Function LogFileOpen(ByVal FilePath As String, ByRef StrWrt As StreamWriter) As Boolean

        Dim i As Integer = 0

        While i < 10
            Try
                StrWrt = New StreamWriter(FilePath, True, Encoding.Default)
                Return True

            Catch ex As Exception
                '1/10秒待つ
                Threading.Thread.Sleep(100)
                'カウンタを増加
                i = i + 1

            End Try
        End While

        Return False

    End Function

    ''' <summary>
    ''' Appends one timestamped line to a per-day file under the LogPath app setting. It returns
    ''' True in every case: when LogPath is missing or empty (in VB, Nothing = "" is True), when the
    ''' file cannot be opened, and when the write throws.
    ''' </summary>
    Public Function LogWrite(ByVal pMess As String) As Boolean

        ''# ログファイル出力設定
        Dim LOGPATH As String = System.Configuration.ConfigurationManager.AppSettings("LogPath")
        If LOGPATH = "" Then
            Return True
        Else
            LOGPATH = LOGPATH & "/"
        End If

        Dim DT As Date = Date.Now

        ''# 出力ファイル名
        Dim LOGFILE As String = "\KL-" & DT.ToString("yyyyMMdd") & ".log"

        ''# ログメッセージフォーマット
        Dim Buf As String = ""

        ' ストリームオブジェクツ生成
        Dim objWriter As StreamWriter = Nothing

        ' The timestamp and the file name both come from the single DT value, so a line always
        ' goes into the file for the date shown on it.
        Buf = DT.ToString("yyyy/MM/dd HH:mm:ss") & " " & pMess

        ''# ファイルオープン
        If Not LogFileOpen(LOGPATH & LOGFILE, objWriter) Then
            Return True
        End If

        Try
            '#  ログメッセージ出力
            objWriter.WriteLine(Buf)

        Catch ex As Exception

        Finally
            ''# ファイルクローズ
            objWriter.Close()

        End Try
        Return True

    End Function
#End Region

#Region "文字列カット"
    ''' <summary>
    ''' Cuts pStr to at most pLen bytes in Shift_JIS, where full-width characters take two bytes. A
    ''' pLen below 1, an empty string, or a string that already fits is returned unchanged.
    ''' </summary>
    Public Function StrCut(ByVal pStr As String, ByVal pLen As Integer) As String
        Dim sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim cnt As Integer = sjis.GetByteCount(pStr)
        If pLen < 1 Or pStr.Length < 1 Then
            Return pStr
        Else
            If cnt <= pLen Then
                Return pStr
            Else
                Dim bytText As Byte() = sjis.GetBytes(pStr)
                Dim ret As String = sjis.GetString(bytText, 0, pLen)
                ' If the cut decodes to text ending in a null char or "・", one byte fewer is
                ' decoded. This drops a character that the byte limit split. For "あいう" (6 bytes)
                ' with pLen 3, that leaves "あ". A real trailing "・" is dropped the same way.
                If ret.EndsWith(vbNullChar) Or ret.EndsWith("・") Then
                    ret = sjis.GetString(bytText, 0, pLen - 1)
                End If
                Return ret
            End If
        End If
    End Function
#End Region

#Region "区分名表示(1)"
    'switchの下位ケースに順にbreak敢えて含ませることで表示順を担保
    Public Function 区分名表示1(ByVal pCd As Integer) As String
        Dim Rtn As String = ""
        Select Case pCd
            Case 0, 10, 20
                Rtn = "（全体）"
            Case 1, 11, 21, 41
                Rtn = "（一般分）"
            Case 2, 7, 12, 22
                Rtn = "（70歳以上一般分）"
            Case 42
                Rtn = "（70歳以上一般分（８・９割給付分））"
            Case 47
                Rtn = "（70歳以上一般分（内　９割給付分））"
            Case 3, 6
                Rtn = "（70歳以上現役並み所得者分）"
            Case 43
                Rtn = " （70歳以上現役並み所得者分（７・８割給付分））"
            Case 46
                Rtn = "（70歳以上現役並み所得者分（内　８割給付分））"
            Case 13, 23
                Rtn = "（70歳以上一定以上所得者分）"
            Case 4, 44
                Rtn = "（未就学児分）"
            Case 14, 24
                Rtn = "（３歳未満分）"
            Case 5
                Rtn = "（前期高齢者分）"
            Case 8
            Case 9
            Case 15
            Case 16
            Case 17
            Case 18
            Case 19
            Case 45
        End Select
        Return Rtn
    End Function
#End Region

#Region "区分名表示(2)"
    ''' <summary>
    ''' Uses the first digit of the code padded to two digits: 13 gives "1" and 5 gives "0". Codes
    ''' 30 to 39 and codes whose first digit is not 0, 1, 2 or 4 return "". Three-digit codes are
    ''' judged by their hundreds digit.
    ''' </summary>
    Public Function 区分名表示2(ByVal pCd As Integer) As String
        Dim Rtn As String = ""
        Select Case Left(Format(pCd, "00"), 1)
            Case "0"
                Rtn = "【全　体　分】"
            Case "1"
                Rtn = "【H17年度分　再掲】"
            Case "2"
                Rtn = "【H16年度以前分　再掲】"
            Case "4"
                Rtn = "【H18～23年度分　再掲】"
        End Select
        Return Rtn
    End Function
#End Region

#Region "区分名表示(3)"
    ''' <summary>
    ''' Direct code-to-label mapping for 0 to 7 and 41 to 47. Any other code, including 45, returns
    ''' "".
    ''' </summary>
    Public Function 区分名表示3(ByVal pCd As Integer) As String
        Dim Rtn As String = ""

        Select Case pCd
            Case 0
                Rtn = "一般分"
            Case 1, 41
                Rtn = "一般分(７割給付)"
            Case 2, 42
                Rtn = "一般分(８割給付)"
            Case 3, 43
                Rtn = "一般分(７割給付)"
            Case 4, 44
                Rtn = "一般分(８割給付)"
            Case 5
                Rtn = "一般分(７割給付)"
            Case 6, 46
                Rtn = "一般分(８割給付)"
            Case 7, 47
                Rtn = "一般分(９割給付)"
            Case Else
                Rtn = ""
        End Select

        Return Rtn
    End Function
#End Region

#Region "区分名表示(4)"
    ''' <summary>
    ''' Uses the last digit of the code: 41 gives "1", which maps to form ①-ａ. Code 0 and last
    ''' digits other than 1 to 4 return "".
    ''' </summary>
    Public Function 区分名表示4(ByVal pCd As Integer) As String
        Dim Rtn As String = ""
        Dim Rtn2 As String = ""

        Rtn2 = Right(Format(pCd, "00"), 1)

        If pCd = 0 Then
            Rtn = ""
        Else
            Select Case Rtn2
                Case "1"
                    Rtn = "別紙様式１－①－ａ"
                Case "2"
                    Rtn = "別紙様式１－①－ｂ"
                Case "3"
                    Rtn = "別紙様式１－①－ｃ"
                Case "4"
                    Rtn = "別紙様式１－①－ｄ"
                Case "5"
                    Rtn = "" '別紙様式１－①－ｅ 再掲不使用20230306
                Case "6"
                    Rtn = "" '別紙様式１－①－ｆ
                Case "7"
                    Rtn = "" '別紙様式１－①－ｇ
                Case Else
                    Rtn = ""
            End Select
        End If

        Return Rtn
    End Function
#End Region

#Region "区分名表示4_2"
    ''' <summary>
    ''' Same digit rule as 区分名表示4, but the labels name form ② instead of ①.
    ''' </summary>
    Public Function 区分名表示4_2(ByVal pCd As Integer) As String
        Dim Rtn As String = ""
        Dim Rtn2 As String = ""

        Rtn2 = Right(Format(pCd, "00"), 1)

        If pCd = 0 Then
            Rtn = ""
        Else
            Select Case Rtn2
                Case "1"
                    Rtn = "別紙様式１－②－ａ"
                Case "2"
                    Rtn = "別紙様式１－②－ｂ"
                Case "3"
                    Rtn = "別紙様式１－②－ｃ"
                Case "4"
                    Rtn = "別紙様式１－②－ｄ"
                Case "5"
                    Rtn = "" '別紙様式１－②－ｅ　再掲不使用20230306
                Case "6"
                    Rtn = "" '別紙様式１－②－ｆ
                Case "7"
                    Rtn = "" '別紙様式１－②－ｇ
                Case Else
                    Rtn = ""
            End Select
        End If

        Return Rtn
    End Function
#End Region

#Region "区分名表示(5)"
    ''' <summary>
    ''' Only codes ending in 1 get a formula. 11 and 21 use the version with the 一定以上所得者 and ３歳未満
    ''' terms; 1, 31, 41 and other codes ending in 1 use the 現役並み and 未就学児 version.
    ''' </summary>
    Public Function 区分名表示5(ByVal pCd As Integer) As String
        Dim Rtn As String = ""
        Dim Rtn2 As String = ""

        Rtn2 = Right(Format(pCd, "00"), 1)

        If Rtn2 <> "1" Then
            Rtn = ""
        Else
            Select Case pCd
                Case 11, 21
                    Rtn = "＜一般分＝全体－（７０歳以上一般分＋７０歳以上一定以上所得者分＋３歳未満分）＞"
                Case Else
                    Rtn = "＜一般分＝全体－（７０歳以上一般分＋７０歳以上現役並み所得者分＋未就学児分）＞"
            End Select
        End If

        Return Rtn
    End Function
#End Region

#Region "区分名表示(6)"
    ''' <summary>
    ''' Label chosen by the last digit alone, so 3, 13 and 43 all give the same text. Last digits 6
    ''' to 9 return "".
    ''' </summary>
    Public Function 区分名表示6(ByVal pCd As Integer) As String
        Dim Rtn As String = ""
        Dim Rtn2 As String = ""

        Rtn2 = Right(Format(pCd, "00"), 1)

        Select Case Rtn2
            Case "0"
                Rtn = "（全　体）"
            Case "1"
                Rtn = "（一般分）"
            Case "2"
                Rtn = "（７０歳以上一般分）"
            Case "3"
                Rtn = "（７０歳以上現役並み所得者分）"
            Case "4"
                Rtn = "（未就学児分）"
            Case "5"
                Rtn = "（前期高齢者分）"
            Case Else
                Rtn = ""

        End Select

        Return Rtn
    End Function
#End Region

#Region "区分名1の個別処理(30-34表示)"
    ''' <summary>
    ''' Only 6-character codes are examined. Characters 5 and 6 are read with Val, so "xxxx31" gives
    ''' 31 and returns "２". Non-digit characters give 0 and "". Any other length also gives "".
    ''' </summary>
    Public Function 割合区分表示(ByVal pCd As String) As String
        Dim Rtn As String = ""
        Dim lv1 As Integer = 0
        If pCd.Length = 6 Then lv1 = CInt(Val(pCd.Substring(4, 2)))

        Select Case lv1
            Case 16, 17, 18
                Rtn = "１"
            Case 30, 31, 32, 33, 34
                Rtn = "２"
            Case Else
                Rtn = ""
        End Select
        Return Rtn
    End Function
#End Region
#Region "和暦年を含んだ双方向レコードに該当する任意の文字列(表示、出力等に使用される)を生成します"
    ''' <summary>
    ''' 「令和５年度実績報告　都道府県別集計」等、確定処理の実行年度を含んだ任意の文字列を生成します。
    ''' </summary>
    ''' <param name="format">任意の文字列のフォーマット ※年は{0}で表記してください</param>
    ''' <param name="year">確定処理を実行する年度　例："20230401"　※一応月日も含めてください</param>
    ''' <returns>作成した文字列</returns>
    ''' <remarks></remarks>
    Public Function CreateItemStringWithYear(ByVal format As String, ByVal year As String) As String

        Dim strYear = String.Empty           '確定処理を実行する年度の和暦
        Dim result = String.Empty            '帳票上で使用する文字列
        Dim functionName As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        Try

            strYear = GetWareki(year)        '確定処理を実行する年度の和暦を取得
            result = String.Format(format, strYear) '渡されたフォーマットに和暦を埋め込む

        Catch ex As Exception
            LogWrite(String.Format("{0}  {1} ({2})", functionName, "例外が発生しました", ex.Message))
            '例外は呼び出し元で対処する
            Throw ex
        End Try


        Return result
    End Function
    ''' <summary>
    ''' 「令和５年度実績報告　都道府県別集計」等、確定処理の実行年度を含んだ任意の文字列を生成します
    ''' </summary>
    ''' <param name="format">任意の文字列のフォーマット ※年は{0}で表記してください</param>
    ''' <param name="year">確定処理を実行する年度　例："20230401"　※一応月日も含めてください</param>
    ''' <param name="increaseDecreaseVal">増減値</param>
    ''' <returns>作成した文字列　処理に失敗した場合、空白を返します</returns>
    ''' <remarks>例）確定処理年度の前年度の場合、増減値として<paramref name="increaseDecreaseVal"/>に-1を渡す</remarks>
    Public Function CreateItemStringWithYear(ByVal format As String, ByVal year As String, ByVal increaseDecreaseVal As Integer) As String
        Dim result As String = String.Empty

        Dim callname As String = System.Reflection.MethodBase.GetCurrentMethod.Name


        Try
            '対象年度の元号年のみを取得する

            '引数の妥当性確認
            If year.Length <> 8 Then
                LogWrite(String.Format("{0}  {1} (年度:{2})", callname, "対象年度の内容が不正のため、文字列の生成は行いませんでした", year))
                Return result
            End If

            Dim intYear As Integer

            intYear = Integer.Parse(year.Substring(0, 4)) + increaseDecreaseVal

            ' A negative shifted year is logged and returns "". A year of 0 or more is passed on
            ' even when it has fewer than four digits, which changes the length of afterYmd.
            If intYear < 0 Then
                LogWrite(String.Format("{0}  {1} (増減値:{2})", callname, "年の算出結果が負数となりましたので、文字列の生成は行いませんでした", increaseDecreaseVal))
                Return result
            End If

            '年+年以降の月日で再度文字列を作成しなおす
            Dim afterYmd As String = String.Format("{0}{1}", intYear.ToString, year.Substring(4))

            result = CreateItemStringWithYear(format, afterYmd)

        Catch ex As Exception
            LogWrite(String.Format("{0}  {1} ({2})", callname, "例外が発生しました", ex.Message))
            '例外は呼び出し元で対処する
            Throw ex
        End Try

        Return result

    End Function
    ''' <summary>
    ''' 「令和５年度から令和10年度見込まれる」等（出力期間による）文字列を生成します
    ''' </summary>
    ''' <param name="format">Formatから作成して配列に格納された文字列</param>
    ''' <param name="year">開始年度(確定処理を実行する年度) </param>
    ''' <param name="increaseVal">終了年度までの年数(確定年度+nのn)</param>
    ''' <returns>作成した文字列</returns>
    ''' <remarks></remarks>
    Public Function CreateItemStringWithPeriod(ByVal format As String(), ByVal year As String, ByVal increaseVal As Integer) As String()

        Dim functionName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        Dim result As String() = New String() {String.Empty, String.Empty}
        If increaseVal < 0 Then
            LogWrite(String.Format("{0}  {1} ({2})", functionName, "終了年度までの年数に負数が指定されましたので、文字列の生成は行いませんでした", increaseVal))
            Return result
        End If
        Try

            '開始年度の文字列を作成
            result(0) = CreateItemStringWithYear(format(0), year)

            '終了年度の文字列を作成(開始年度+n)
            result(1) = CreateItemStringWithYear(format(1), year, increaseVal)

        Catch ex As Exception
            LogWrite(String.Format("{0}  {1} ({2})", functionName, "例外が発生しました", ex.Message))
            '例外は呼び出し元で対処する
            Throw ex
        End Try

        Return result
    End Function
#End Region

End Class

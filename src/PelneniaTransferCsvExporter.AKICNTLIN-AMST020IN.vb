Partial Public Class PelneniaTransferCsvExporter
    '読込レコードカウンタ
    '********************************************************
    '*  返り値   : True:成功 False:失敗
    '********************************************************
    Public Function AKICNTLIN(ByVal gFILE As String) As Boolean

        ' The result is False when the file is missing or has no records, and True once at least
        ' one record was read. Read and parse errors are rethrown instead of returning False.
        AKICNTLIN = False
        Dim objTextParser As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing
        Try

            ' A missing file is not an error: the function returns False before touching SortWork
            ' or CheckCount.
            If System.IO.File.Exists(gFILE) = False Then
                AKICNTLIN = False
                Exit Function
            End If

            Dim i As Integer
            Dim j As Integer
            Dim CSV() As String
            ' The array holds up to 501 fields, but only indexes 0 to 499 are filled for each
            ' record, so any later fields in a line are ignored.
            Dim WORK_CSV(500) As String
            i = -1
            j = 0
            ' Code page 932 is Shift_JIS, and the file must use that encoding for its Japanese
            ' text to decode correctly.
            objTextParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(gFILE, System.Text.Encoding.GetEncoding(932)) '932-SHIFT JIS
            objTextParser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited                  'Delimitedを設定
            ' With Delimited and a comma delimiter, TextFieldParser also honours double-quoted
            ' fields, so a quoted value may contain commas. The per-field cleanup below removes
            ' those commas along with single quotes and semicolons.
            objTextParser.SetDelimiters(",")                                                                'デリミタを設定
            '項目初期化
            If SortWork Is Nothing Then
                ' With no earlier data, SortWork starts as 301 rows by one column, and the first
                ' record goes into column 0.
                ReDim SortWork(300, 0)
                j = 0
            Else
                ' With earlier data, one empty column is appended and j points at it. For example,
                ' three existing columns become four and j = 3, so this file's first record lands
                ' in column 3 and earlier imports are kept.
                ReDim Preserve SortWork(300, SortWork.GetLength(1))
                j = SortWork.GetLength(1) - 1
            End If

            Do Until objTextParser.EndOfData
                'Rowをカンマ ごとに分割
                CSV = objTextParser.ReadFields()

                'データ行の取得
                For ii As Integer = 0 To 499
                    ' Fields past the end of a short line are blanked, so values from the previous
                    ' line cannot carry over.
                    If ii <= CSV.Length - 1 Then
                        'データ行の取得
                        WORK_CSV(ii) = CSV(ii).Replace(",", "").Replace("'", "").Replace(";", "")
                    Else
                        WORK_CSV(ii) = ""
                    End If
                Next
                'データ加算
                i = i + 1

                ' The first record uses the column prepared before the loop, and every later
                ' record appends another column, so record i always lands in column i + j.
                If 0 < i Then
                    ReDim Preserve SortWork(300, SortWork.GetLength(1))
                End If
                For cNT As Integer = 0 To SortWork.GetLength(0) - 1
                    ' All 301 slots of the new column are set to "", so unused slots hold empty
                    ' strings rather than Nothing.
                    SortWork(cNT, i + j) = ""
                Next
                ' Only fields 0 to 2 are kept, in rows 29, 2 and 3, with trailing spaces and
                ' double quotes removed. The other fields are read but not stored.
                SortWork(29, i + j) = WORK_CSV(0).TrimEnd.Replace("""", "")  '年度
                SortWork(2, i + j) = WORK_CSV(1).TrimEnd.Replace("""", "")  '時点
                SortWork(3, i + j) = WORK_CSV(2).TrimEnd.Replace("""", "")  '実行日
            Loop
            ' The Finally block also closes the parser, which covers the paths that leave through
            ' an exception.
            objTextParser.Close()

            ' i ends at the record count minus one, so 5 records add 4 to CheckCount. An empty
            ' file leaves i at -1, returns False and adds nothing, but the column prepared before
            ' the loop stays in SortWork.
            If 0 <= i Then
                CheckCount = CheckCount + i
                AKICNTLIN = True
            End If

            Exit Function
        Catch ex As Exception
            ' The method name is prefixed and the inner exception kept, so a caller can see which
            ' import failed.
            Throw New Exception("AKICNTLIN " & ex.Message, ex)
        Finally
            ' Runs on every exit, including the early return for a missing file, where the parser
            ' is still Nothing.
            If objTextParser IsNot Nothing Then objTextParser.Close()
        End Try
    End Function
    '********************************************************
    '*  返り値   : True:成功 False:失敗
    '********************************************************
    Public Function ImportAllWork(ByVal gFILE As String) As Boolean

        ' Follows the same contract as AKICNTLIN: False for a missing or empty file, True
        ' otherwise, and exceptions for bad data or failed SQL. Each CSV line becomes an update of
        ' ALL_WK, or an insert when the update changes no row.
        ImportAllWork = False
        Dim objTextParser As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing
        Try

            If System.IO.File.Exists(gFILE) = False Then
                ImportAllWork = False
                Exit Function
            End If

            Dim i As Integer
            Dim CSV() As String
            Dim WORK_CSV(500) As String
            i = -1
            ' The file is read as Shift_JIS with comma delimiters, the same way as in AKICNTLIN.
            objTextParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(gFILE, System.Text.Encoding.GetEncoding(932)) '932-SHIFT JIS
            Dim SQL As String = ""          'SQL

            objTextParser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited                  'Delimitedを設定
            objTextParser.SetDelimiters(",")                                                                'デリミタを設定

            Do Until objTextParser.EndOfData
                'Rowをカンマ ごとに分割
                CSV = objTextParser.ReadFields()

                'データ行の取得
                For ii As Integer = 0 To 499
                    ' Fields missing from a short line become "", which the steps below turn into
                    ' 0, '' or NULL.
                    If ii <= CSV.Length - 1 Then
                        'データ行の取得
                        WORK_CSV(ii) = CSV(ii).Replace(",", "").Replace("'", "").Replace(";", "")
                    Else
                        WORK_CSV(ii) = ""
                    End If
                Next
                ' A blank count field is replaced by "0" because SqlNumber throws on empty text.
                If WORK_CSV(5).TrimEnd.Replace("""", "").Equals("") = True Then WORK_CSV(5) = "0"
                'データ加算
                i = i + 1
                SQL = ""                            'SQL文初期化
                SQL = SQL & "UPDATE ALL_WK SET "                                            'SQL文作成
                ' Field 5 goes to SUUJI01. A non-number throws FormatException and stops the
                ' import, and earlier lines stay written because no transaction is opened here.
                SQL = SQL & " SUUJI01 = " & SqlNumber(WORK_CSV(5))  '回数
                ' SUUJI02 to SUUJI30 come from fields 6 to 34 (cNT + 4). For example, cNT = 2
                ' reads field 6 into SUUJI02, and blank fields become 0.
                For cNT As Integer = 2 To 30
                    WORK_CSV(cNT + 4) = WORK_CSV(cNT + 4).TrimEnd.Replace("""", "")
                    ' The field is cleaned in place here, so the insert loop below sees the same
                    ' cleaned values.
                    If WORK_CSV(cNT + 4).Equals("") = True Then
                        SQL = SQL & ",SUUJI" & cNT.ToString("00") & "= 0"     '数字
                    Else
                        SQL = SQL & ",SUUJI" & cNT.ToString("00") & "= " & SqlNumber(WORK_CSV(cNT + 4))   '数字
                    End If
                Next
                ' Text fields 35 to 64 go into MOJI01 to MOJI30 as quoted literals. Single quotes
                ' were already stripped when the line was read, so no value can end a literal
                ' early.
                SQL = SQL & ",MOJI01  = '" & WORK_CSV(35).TrimEnd.Replace("""", "") & "'"  '文字1
                SQL = SQL & ",MOJI02  = '" & WORK_CSV(36).TrimEnd.Replace("""", "") & "'"  '文字2
                SQL = SQL & ",MOJI03  = '" & WORK_CSV(37).TrimEnd.Replace("""", "") & "'"  '文字3
                SQL = SQL & ",MOJI04  = '" & WORK_CSV(38).TrimEnd.Replace("""", "") & "'"  '文字4
                SQL = SQL & ",MOJI05  = '" & WORK_CSV(39).TrimEnd.Replace("""", "") & "'"  '文字5
                SQL = SQL & ",MOJI06  = '" & WORK_CSV(40).TrimEnd.Replace("""", "") & "'"  '文字6
                SQL = SQL & ",MOJI07  = '" & WORK_CSV(41).TrimEnd.Replace("""", "") & "'"  '文字7
                SQL = SQL & ",MOJI08  = '" & WORK_CSV(42).TrimEnd.Replace("""", "") & "'"  '文字8
                SQL = SQL & ",MOJI09  = '" & WORK_CSV(43).TrimEnd.Replace("""", "") & "'"  '文字9
                SQL = SQL & ",MOJI10  = '" & WORK_CSV(44).TrimEnd.Replace("""", "") & "'"  '文字10
                SQL = SQL & ",MOJI11  = '" & WORK_CSV(45).TrimEnd.Replace("""", "") & "'"  '文字11
                SQL = SQL & ",MOJI12  = '" & WORK_CSV(46).TrimEnd.Replace("""", "") & "'"  '文字12
                SQL = SQL & ",MOJI13  = '" & WORK_CSV(47).TrimEnd.Replace("""", "") & "'"  '文字13
                SQL = SQL & ",MOJI14  = '" & WORK_CSV(48).TrimEnd.Replace("""", "") & "'"  '文字14
                SQL = SQL & ",MOJI15  = '" & WORK_CSV(49).TrimEnd.Replace("""", "") & "'"  '文字15
                SQL = SQL & ",MOJI16  = '" & WORK_CSV(50).TrimEnd.Replace("""", "") & "'"  '文字16
                SQL = SQL & ",MOJI17  = '" & WORK_CSV(51).TrimEnd.Replace("""", "") & "'"  '文字17
                SQL = SQL & ",MOJI18  = '" & WORK_CSV(52).TrimEnd.Replace("""", "") & "'"  '文字18
                SQL = SQL & ",MOJI19  = '" & WORK_CSV(53).TrimEnd.Replace("""", "") & "'"  '文字19
                SQL = SQL & ",MOJI20  = '" & WORK_CSV(54).TrimEnd.Replace("""", "") & "'"  '文字20
                SQL = SQL & ",MOJI21  = '" & WORK_CSV(55).TrimEnd.Replace("""", "") & "'"  '文字21
                SQL = SQL & ",MOJI22  = '" & WORK_CSV(56).TrimEnd.Replace("""", "") & "'"  '文字22
                SQL = SQL & ",MOJI23  = '" & WORK_CSV(57).TrimEnd.Replace("""", "") & "'"  '文字23
                SQL = SQL & ",MOJI24  = '" & WORK_CSV(58).TrimEnd.Replace("""", "") & "'"  '文字24
                SQL = SQL & ",MOJI25  = '" & WORK_CSV(59).TrimEnd.Replace("""", "") & "'"  '文字25
                SQL = SQL & ",MOJI26  = '" & WORK_CSV(60).TrimEnd.Replace("""", "") & "'"  '文字26
                SQL = SQL & ",MOJI27  = '" & WORK_CSV(61).TrimEnd.Replace("""", "") & "'"  '文字27
                SQL = SQL & ",MOJI28  = '" & WORK_CSV(62).TrimEnd.Replace("""", "") & "'"  '文字28
                SQL = SQL & ",MOJI29  = '" & WORK_CSV(63).TrimEnd.Replace("""", "") & "'"  '文字29
                SQL = SQL & ",MOJI30  = '" & WORK_CSV(64).TrimEnd.Replace("""", "") & "'"  '文字30
                ' The row is matched on TCD, HCD and DIV from fields 2 to 4, each checked by
                ' SqlNumber, so a blank key field throws.
                SQL = SQL & " WHERE TCD   = " & SqlNumber(WORK_CSV(2)) & ""
                SQL = SQL & "   AND HCD   = " & SqlNumber(WORK_CSV(3)) & ""  '班
                SQL = SQL & "   AND DIV   = " & SqlNumber(WORK_CSV(4)) & ""            'SET
                WORK_CSV(0) = WORK_CSV(0).TrimEnd.Replace("""", "")  '年度
                If Not WORK_CSV(0).Equals("") Then
                    ' A date field in yyyyMMdd form is rewritten as 'yyyy/MM/dd', so 20230401
                    ' becomes '2023/04/01'. A value shorter than 8 characters makes Substring
                    ' throw.
                    SQL = SQL & "  AND NENDO  = '" & WORK_CSV(0).Substring(0, 4) & "/" & WORK_CSV(0).Substring(4, 2) & "/" & WORK_CSV(0).Substring(6, 2) & "'"  '年度
                Else
                    ' An empty date matches rows whose NENDO is NULL, since a comparison with =
                    ' NULL would match nothing.
                    SQL = SQL & "  AND NENDO IS NULL"  '年度
                End If
                WORK_CSV(1) = WORK_CSV(1).TrimEnd.Replace("""", "")  '時点
                If Not WORK_CSV(1).Equals("") Then
                    SQL = SQL & "  AND TUKI  = '" & WORK_CSV(1).Substring(0, 4) & "/" & WORK_CSV(1).Substring(4, 2) & "/" & WORK_CSV(1).Substring(6, 2) & "'"  '時点
                Else
                    SQL = SQL & "  AND TUKI IS NULL"  '時点
                End If
                ' ExecuteSql5 returns the affected row count. When no row matched, the same values
                ' are inserted, which makes each line an upsert. If several rows match, all of
                ' them are updated.
                If Database.ExecuteSql5(SQL, -1) <= 0 Then

                    SQL = ""    'SQL文初期化
                    ' The column order here must stay in step with the values below: keys, SUUJI01
                    ' to SUUJI30, MOJI01 to MOJI30, NENDO, TUKI.
                    SQL = SQL & "INSERT INTO ALL_WK( "
                    SQL = SQL & " TCD"                'ＴＣＤ
                    SQL = SQL & ",HCD"                'ＨＣＤ
                    SQL = SQL & ",DIV"                'ＳＥＴ/組織
                    SQL = SQL & ",SUUJI01"             '数字1
                    SQL = SQL & ",SUUJI02"             '数字2
                    SQL = SQL & ",SUUJI03"             '数字3
                    SQL = SQL & ",SUUJI04"             '数字4
                    SQL = SQL & ",SUUJI05"             '数字5
                    SQL = SQL & ",SUUJI06"             '数字6
                    SQL = SQL & ",SUUJI07"             '数字7
                    SQL = SQL & ",SUUJI08"             '数字8
                    SQL = SQL & ",SUUJI09"             '数字9
                    SQL = SQL & ",SUUJI10"             '数字10
                    SQL = SQL & ",SUUJI11"             '数字11
                    SQL = SQL & ",SUUJI12"             '数字12
                    SQL = SQL & ",SUUJI13"             '数字13
                    SQL = SQL & ",SUUJI14"             '数字14
                    SQL = SQL & ",SUUJI15"             '数字15
                    SQL = SQL & ",SUUJI16"             '数字16
                    SQL = SQL & ",SUUJI17"             '数字17
                    SQL = SQL & ",SUUJI18"             '数字18
                    SQL = SQL & ",SUUJI19"             '数字19
                    SQL = SQL & ",SUUJI20"             '数字20
                    SQL = SQL & ",SUUJI21"             '数字21
                    SQL = SQL & ",SUUJI22"             '数字22
                    SQL = SQL & ",SUUJI23"             '数字23
                    SQL = SQL & ",SUUJI24"             '数字24
                    SQL = SQL & ",SUUJI25"             '数字25
                    SQL = SQL & ",SUUJI26"             '数字26
                    SQL = SQL & ",SUUJI27"             '数字27
                    SQL = SQL & ",SUUJI28"             '数字28
                    SQL = SQL & ",SUUJI29"             '数字29
                    SQL = SQL & ",SUUJI30"             '数字30
                    SQL = SQL & ",MOJI01"              '文字1
                    SQL = SQL & ",MOJI02"              '文字2
                    SQL = SQL & ",MOJI03"              '文字3
                    SQL = SQL & ",MOJI04"              '文字4
                    SQL = SQL & ",MOJI05"              '文字5
                    SQL = SQL & ",MOJI06"              '文字6
                    SQL = SQL & ",MOJI07"              '文字7
                    SQL = SQL & ",MOJI08"              '文字8
                    SQL = SQL & ",MOJI09"              '文字9
                    SQL = SQL & ",MOJI10"              '文字10
                    SQL = SQL & ",MOJI11"              '文字11
                    SQL = SQL & ",MOJI12"              '文字12
                    SQL = SQL & ",MOJI13"              '文字13
                    SQL = SQL & ",MOJI14"              '文字14
                    SQL = SQL & ",MOJI15"              '文字15
                    SQL = SQL & ",MOJI16"              '文字16
                    SQL = SQL & ",MOJI17"              '文字17
                    SQL = SQL & ",MOJI18"              '文字18
                    SQL = SQL & ",MOJI19"              '文字19
                    SQL = SQL & ",MOJI20"              '文字20
                    SQL = SQL & ",MOJI21"              '文字21
                    SQL = SQL & ",MOJI22"              '文字22
                    SQL = SQL & ",MOJI23"              '文字23
                    SQL = SQL & ",MOJI24"              '文字24
                    SQL = SQL & ",MOJI25"              '文字25
                    SQL = SQL & ",MOJI26"              '文字26
                    SQL = SQL & ",MOJI27"              '文字27
                    SQL = SQL & ",MOJI28"              '文字28
                    SQL = SQL & ",MOJI29"              '文字29
                    SQL = SQL & ",MOJI30"              '文字30
                    SQL = SQL & ",NENDO"              '年度
                    SQL = SQL & ",TUKI"              '時点
                    SQL = SQL & ") Values ("
                    SQL = SQL & " " & SqlNumber(WORK_CSV(2))  'ＴＣＤ
                    SQL = SQL & "," & SqlNumber(WORK_CSV(3))  'ＨＣＤ
                    SQL = SQL & "," & SqlNumber(WORK_CSV(4))  'ＳＥＴ/組織
                    SQL = SQL & "," & SqlNumber(WORK_CSV(5))  '数字1
                    ' Reuses the field mapping of the update loop, so both statements write the
                    ' same numbers.
                    For cNT As Integer = 2 To 30
                        WORK_CSV(cNT + 4) = WORK_CSV(cNT + 4).TrimEnd.Replace("""", "")
                        If WORK_CSV(cNT + 4).Equals("") = True Then
                            SQL = SQL & ",0"     '数字
                        Else
                            SQL = SQL & "," & SqlNumber(WORK_CSV(cNT + 4))   '数字
                        End If
                    Next
                    ' Fields 35 to 64 are added in order, matching MOJI01 to MOJI30 in the column
                    ' list.
                    For cNT As Integer = 35 To 64
                        WORK_CSV(cNT) = WORK_CSV(cNT).TrimEnd.Replace("""", "")
                        SQL = SQL & ",'" & WORK_CSV(cNT) & "'"
                    Next
                    WORK_CSV(0) = WORK_CSV(0).TrimEnd.Replace("""", "")
                    If WORK_CSV(0).Equals("") = True Then
                        ' An empty date is stored as NULL, matching the IS NULL test used by the
                        ' update.
                        SQL = SQL & ",NULL"  '年度
                    Else
                        SQL = SQL & ",'" & WORK_CSV(0).Substring(0, 4) & "/" & WORK_CSV(0).Substring(4, 2) & "/" & WORK_CSV(0).Substring(6, 2) & "'"  '年度
                    End If
                    WORK_CSV(1) = WORK_CSV(1).TrimEnd.Replace("""", "")
                    If WORK_CSV(1).Equals("") = True Then
                        SQL = SQL & ",NULL"  '時点
                    Else
                        SQL = SQL & ",'" & WORK_CSV(1).Substring(0, 4) & "/" & WORK_CSV(1).Substring(4, 2) & "/" & WORK_CSV(1).Substring(6, 2) & "'"  '時点
                    End If
                    SQL = SQL & ")"
                    Database.ExecuteSql5(SQL, -1)
                End If
            Loop
            objTextParser.Close()

            ' Adds the number of lines read minus one to CheckCount, as in AKICNTLIN.
            If 0 <= i Then
                CheckCount = CheckCount + i
                ImportAllWork = True
            End If

            Exit Function
        Catch ex As Exception
            ' Errors carry the prefix AKWK010IN rather than this method's name.
            Throw New Exception("AKWK010IN " & ex.Message, ex)
        Finally
            If objTextParser IsNot Nothing Then objTextParser.Close()
        End Try
    End Function
    '********************************************************
    '*  返り値   : True:成功 False:失敗
    '********************************************************
    Public Function AMST010IN(ByVal gFILE As String) As Boolean

        ' Upserts each CSV line into 地単有無表 with the same update-then-insert flow as ImportAllWork.
        ' Each line sets 90 flag columns and three totals, keyed on TCD, HCD, DIV, NENDO and TUKI.
        AMST010IN = False
        Dim SQL As String = ""
        Dim objTextParser As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing
        Try

            If System.IO.File.Exists(gFILE) = False Then
                AMST010IN = False
                Exit Function
            End If

            Dim i As Integer
            Dim CSV() As String
            Dim WORK_CSV(500) As String
            i = -1

            objTextParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(gFILE, System.Text.Encoding.GetEncoding(932)) '932-SHIFT JIS

            objTextParser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited                  'Delimitedを設定
            objTextParser.SetDelimiters(",")                                                                'デリミタを設定

            Do Until objTextParser.EndOfData
                'Rowをカンマ ごとに分割
                CSV = objTextParser.ReadFields()

                'データ行の取得
                For ii As Integer = 0 To 499
                    If ii <= CSV.Length - 1 Then
                        'データ行の取得
                        WORK_CSV(ii) = CSV(ii).Replace(",", "").Replace("'", "").Replace(";", "")
                    Else
                        WORK_CSV(ii) = ""
                    End If
                Next
                'データ加算
                i = i + 1

                SQL = ""                            'SQL文初期化
                SQL = SQL & "UPDATE 地単有無表 SET "                                            'SQL文作成

                ' FLG0101 to FLG0110 take fields 5 to 14. The column name is "FLG01" plus the
                ' two-digit counter, so cNT = 3 gives FLG0103 from field 7.
                For cNT As Integer = 1 To 10
                    ' Val turns blank or non-numeric text into 0 and reads only a leading number,
                    ' so "12abc" gives 12 and flag fields never raise an error.
                    SQL = SQL & " FLG01" & cNT.ToString("00") & " = " & Val(WORK_CSV(4 + cNT).TrimEnd.Replace("""", ""))
                    ' Each flag is followed by a comma, which is why TOTAL01 is appended below
                    ' without one.
                    SQL = SQL & ","
                Next
                ' FLG0201 to FLG0260 take fields 15 to 74.
                For cNT As Integer = 1 To 60
                    SQL = SQL & "FLG02" & cNT.ToString("00") & " = " & Val(WORK_CSV(14 + cNT).TrimEnd.Replace("""", ""))
                    SQL = SQL & ","
                Next
                ' FLG0301 to FLG0320 take fields 75 to 94.
                For cNT As Integer = 1 To 20
                    SQL = SQL & "FLG03" & cNT.ToString("00") & " = " & Val(WORK_CSV(74 + cNT).TrimEnd.Replace("""", ""))
                    SQL = SQL & ","
                Next

                ' Blank totals in fields 95 to 97 become "0" so that SqlNumber accepts them.
                For cNT As Integer = 95 To 97
                    If WORK_CSV(cNT).TrimEnd.Replace("""", "").Equals("") = True Then WORK_CSV(cNT) = "0"
                Next
                ' Totals go through SqlNumber, so unlike the flags, a non-numeric total throws and
                ' stops the import.
                SQL = SQL & "TOTAL01 = " & SqlNumber(WORK_CSV(95))  '総数1
                SQL = SQL & ",TOTAL02 = " & SqlNumber(WORK_CSV(96))  '総数2
                SQL = SQL & ",TOTAL03 = " & SqlNumber(WORK_CSV(97))  '総数3

                ' The keys come from fields 2 to 4 through SqlNumber, so a blank or non-numeric
                ' key throws.
                SQL = SQL & " WHERE TCD   = " & SqlNumber(WORK_CSV(2))
                SQL = SQL & "   And HCD   = " & SqlNumber(WORK_CSV(3))  '班
                SQL = SQL & "   And DIV   = " & SqlNumber(WORK_CSV(4))            'SET
                WORK_CSV(0) = WORK_CSV(0).TrimEnd.Replace("""", "")
                If Not WORK_CSV(0).Equals("") Then
                    SQL = SQL & "  And NENDO  = '" & WORK_CSV(0).Substring(0, 4) & "/" & WORK_CSV(0).Substring(4, 2) & "/" & WORK_CSV(0).Substring(6, 2) & "'"  '年度
                Else
                    SQL = SQL & "  And NENDO IS NULL"  '年度
                End If
                WORK_CSV(1) = WORK_CSV(1).TrimEnd.Replace("""", "")
                If Not WORK_CSV(1).Equals("") Then
                    SQL = SQL & "  AND TUKI  = '" & WORK_CSV(1).Substring(0, 4) & "/" & WORK_CSV(1).Substring(4, 2) & "/" & WORK_CSV(1).Substring(6, 2) & "'"  '時点
                Else
                    SQL = SQL & "  AND TUKI IS NULL"  '時点
                End If
                ' When the update changes no row, the line is inserted instead.
                If Database.ExecuteSql5(SQL, -1) <= 0 Then

                    SQL = ""    'SQL文初期化
                    SQL = SQL & "INSERT INTO 地単有無表( "
                    SQL = SQL & " TCD"                'ＴＣＤ
                    SQL = SQL & ",HCD"                'ＨＣＤ
                    SQL = SQL & ",DIV"                'ＳＥＴ/組織
                    ' The flag columns are listed in the same three groups and order as the value
                    ' loops below, so the two must change together.
                    For cNT As Integer = 1 To 10
                        SQL = SQL & ",FLG01" & cNT.ToString("00")
                    Next
                    For cNT As Integer = 1 To 60
                        SQL = SQL & ",FLG02" & cNT.ToString("00")
                    Next
                    For cNT As Integer = 1 To 20
                        SQL = SQL & ",FLG03" & cNT.ToString("00")
                    Next

                    SQL = SQL & ",TOTAL01"              '総数1
                    SQL = SQL & ",TOTAL02"              '総数2
                    SQL = SQL & ",TOTAL03"              '総数3

                    SQL = SQL & ",NENDO"              '年度
                    SQL = SQL & ",TUKI"              '時点
                    SQL = SQL & ") Values ("
                    SQL = SQL & " " & SqlNumber(WORK_CSV(2))  'ＴＣＤ
                    SQL = SQL & "," & SqlNumber(WORK_CSV(3))  'ＨＣＤ
                    SQL = SQL & "," & SqlNumber(WORK_CSV(4))  'ＳＥＴ/組織

                    ' The values use the same field offsets as the update: 4 + cNT, 14 + cNT and
                    ' 74 + cNT.
                    For cNT As Integer = 1 To 10
                        SQL = SQL & "," & Val(WORK_CSV(4 + cNT).TrimEnd.Replace("""", ""))   '数字
                    Next
                    For cNT As Integer = 1 To 60
                        SQL = SQL & "," & Val(WORK_CSV(14 + cNT).TrimEnd.Replace("""", ""))   '数字
                    Next
                    For cNT As Integer = 1 To 20
                        SQL = SQL & "," & Val(WORK_CSV(74 + cNT).TrimEnd.Replace("""", ""))   '数字
                    Next
                    SQL = SQL & "," & SqlNumber(WORK_CSV(95))
                    SQL = SQL & "," & SqlNumber(WORK_CSV(96))
                    SQL = SQL & "," & SqlNumber(WORK_CSV(97))
                    WORK_CSV(0) = WORK_CSV(0).TrimEnd.Replace("""", "")
                    If WORK_CSV(0).Equals("") = True Then
                        SQL = SQL & ",NULL"  '年度
                    Else
                        SQL = SQL & ",'" & WORK_CSV(0).Substring(0, 4) & "/" & WORK_CSV(0).Substring(4, 2) & "/" & WORK_CSV(0).Substring(6, 2) & "'"  '年度
                    End If
                    WORK_CSV(1) = WORK_CSV(1).TrimEnd.Replace("""", "")
                    If WORK_CSV(1).Trim.Equals("") = True Then
                        SQL = SQL & ",NULL"  '時点
                    Else
                        SQL = SQL & ",'" & WORK_CSV(1).Substring(0, 4) & "/" & WORK_CSV(1).Substring(4, 2) & "/" & WORK_CSV(1).Substring(6, 2) & "'"  '時点
                    End If
                    SQL = SQL & ")"
                    Database.ExecuteSql5(SQL, -1)
                End If
            Loop
            objTextParser.Close()

            If 0 <= i Then
                ' Adds the number of lines read minus one to CheckCount.
                CheckCount = CheckCount + i
                AMST010IN = True
            End If

            Exit Function
        Catch ex As Exception
            Throw New Exception("AMST010IN " & ex.Message, ex)
        Finally
            If objTextParser IsNot Nothing Then objTextParser.Close()
        End Try
    End Function
    '********************************************************
    '*  返り値   : True:成功 False:失敗
    '********************************************************
    Public Function AMST020IN(ByVal gFILE As String) As Boolean

        ' Upserts each CSV line into 地単状況F, setting five status flags from fields 5 to 9. Rows are
        ' keyed on TCD, HCD, DIV and the two dates.
        AMST020IN = False
        Dim objTextParser As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing
        Try

            If System.IO.File.Exists(gFILE) = False Then
                AMST020IN = False
                Exit Function
            End If

            Dim i As Integer
            Dim CSV() As String
            Dim WORK_CSV(500) As String
            i = -1
            objTextParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(gFILE, System.Text.Encoding.GetEncoding(932)) '932-SHIFT JIS
            Dim SQL As String = ""          'SQL

            objTextParser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited                  'Delimitedを設定
            objTextParser.SetDelimiters(",")                                                                'デリミタを設定

            Do Until objTextParser.EndOfData
                'Rowをカンマ ごとに分割
                CSV = objTextParser.ReadFields()

                'データ行の取得
                For ii As Integer = 0 To 499
                    If ii <= CSV.Length - 1 Then
                        'データ行の取得
                        WORK_CSV(ii) = CSV(ii).Replace(",", "").Replace("'", "").Replace(";", "")
                    Else
                        WORK_CSV(ii) = ""
                    End If
                Next
                'データ加算
                i = i + 1
                SQL = ""                            'SQL文初期化
                SQL = SQL & "UPDATE 地単状況F SET "                                            'SQL文作成
                ' The five flags go through Val, so blank or non-numeric fields are written as 0.
                SQL = SQL & " 前処理F = " & Val(WORK_CSV(5).TrimEnd.Replace("""", ""))
                SQL = SQL & ",画面F   = " & Val(WORK_CSV(6).TrimEnd.Replace("""", ""))
                SQL = SQL & ",更新F   = " & Val(WORK_CSV(7).TrimEnd.Replace("""", ""))
                SQL = SQL & ",印刷F   = " & Val(WORK_CSV(8).TrimEnd.Replace("""", ""))
                SQL = SQL & ",完了F   = " & Val(WORK_CSV(9).TrimEnd.Replace("""", ""))
                ' TCD and HCD are checked by SqlNumber, so a blank or non-numeric value throws.
                SQL = SQL & " WHERE TCD   = " & SqlNumber(WORK_CSV(2)) & ""
                SQL = SQL & "   AND HCD   = " & SqlNumber(WORK_CSV(3)) & ""
                ' DIV is compared as quoted text here, whereas the other imports pass it as a
                ' number through SqlNumber, so any text is accepted.
                SQL = SQL & "   AND DIV   = '" & WORK_CSV(4).TrimEnd.Replace("""", "") & "'"    'SET
                WORK_CSV(0) = WORK_CSV(0).TrimEnd.Replace("""", "")  '年度
                If Not WORK_CSV(0).Equals("") Then
                    SQL = SQL & "  AND NENDO  = '" & WORK_CSV(0).Substring(0, 4) & "/" & WORK_CSV(0).Substring(4, 2) & "/" & WORK_CSV(0).Substring(6, 2) & "'"  '年度
                Else
                    SQL = SQL & "  AND NENDO IS NULL"  '年度
                End If
                WORK_CSV(1) = WORK_CSV(1).TrimEnd.Replace("""", "")  '時点
                If Not WORK_CSV(1).Equals("") Then
                    SQL = SQL & "  AND TUKI  = '" & WORK_CSV(1).Substring(0, 4) & "/" & WORK_CSV(1).Substring(4, 2) & "/" & WORK_CSV(1).Substring(6, 2) & "'"  '時点
                Else
                    SQL = SQL & "  AND TUKI IS NULL"  '時点
                End If
                ' When the update changes no row, the line is inserted.
                If Database.ExecuteSql5(SQL, -1) <= 0 Then

                    SQL = ""    'SQL文初期化
                    SQL = SQL & "INSERT INTO 地単状況F( "
                    ' Here the two dates come first in both the column list and the values, unlike
                    ' the other inserts.
                    SQL = SQL & " NENDO"              '年度
                    SQL = SQL & ",TUKI"              '時点
                    SQL = SQL & ",TCD"                'ＴＣＤ
                    SQL = SQL & ",HCD"                'ＨＣＤ
                    SQL = SQL & ",DIV"                'ＳＥＴ/組織
                    SQL = SQL & ",前処理F"              '前処理F
                    SQL = SQL & ",画面F"              '画面F
                    SQL = SQL & ",更新F"              '更新F
                    SQL = SQL & ",印刷F"              '印刷F
                    SQL = SQL & ",完了F"              '完了F
                    SQL = SQL & ") Values ("
                    WORK_CSV(0) = WORK_CSV(0).TrimEnd.Replace("""", "")
                    If WORK_CSV(0).Equals("") = True Then
                        ' The first value has no leading comma; a comma is added before every
                        ' later value.
                        SQL = SQL & "NULL"  '年度
                    Else
                        SQL = SQL & "'" & WORK_CSV(0).Substring(0, 4) & "/" & WORK_CSV(0).Substring(4, 2) & "/" & WORK_CSV(0).Substring(6, 2) & "'"  '年度
                    End If
                    WORK_CSV(1) = WORK_CSV(1).TrimEnd.Replace("""", "")
                    If WORK_CSV(1).Equals("") = True Then
                        SQL = SQL & ",NULL"  '時点
                    Else
                        SQL = SQL & ",'" & WORK_CSV(1).Substring(0, 4) & "/" & WORK_CSV(1).Substring(4, 2) & "/" & WORK_CSV(1).Substring(6, 2) & "'"  '時点
                    End If
                    SQL = SQL & "," & SqlNumber(WORK_CSV(2))  'ＴＣＤ
                    SQL = SQL & "," & SqlNumber(WORK_CSV(3))  'ＨＣＤ
                    SQL = SQL & ",'" & WORK_CSV(4).TrimEnd.Replace("""", "") & "'"  'ＳＥＴ/組織
                    SQL = SQL & "," & Val(WORK_CSV(5).TrimEnd.Replace("""", ""))
                    SQL = SQL & "," & Val(WORK_CSV(6).TrimEnd.Replace("""", ""))
                    SQL = SQL & "," & Val(WORK_CSV(7).TrimEnd.Replace("""", ""))
                    SQL = SQL & "," & Val(WORK_CSV(8).TrimEnd.Replace("""", ""))
                    SQL = SQL & "," & Val(WORK_CSV(9).TrimEnd.Replace("""", ""))
                    SQL = SQL & ")"
                    Database.ExecuteSql5(SQL, -1)
                End If
            Loop
            objTextParser.Close()

            If 0 <= i Then
                ' Adds the number of lines read minus one to CheckCount.
                CheckCount = CheckCount + i
                AMST020IN = True
            End If

            Exit Function
        Catch ex As Exception
            Throw New Exception("AMST020IN " & ex.Message, ex)
        Finally
            If objTextParser IsNot Nothing Then objTextParser.Close()
        End Try
    End Function
    '数値項目をSQL数値リテラルとして取得
    Private Shared Function SqlNumber(ByVal value As String) As String
        ' Cleans the field the same way the callers do, so quoted or right-padded numbers are
        ' accepted.
        Dim text As String = value.TrimEnd.Replace("""", "")
        Dim parsed As Decimal
        ' Float style with the invariant culture accepts a sign, a period as decimal point, an
        ' exponent and surrounding spaces, but no thousands separators. For example, "-12.5" and
        ' "1E3" pass, while "" and "abc" throw.
        If Not Decimal.TryParse(text, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, parsed) Then
            Throw New FormatException("数値ではありません: " & text)
        End If
        ' The cleaned text, not the parsed Decimal, goes into the SQL, so "007" stays "007" and
        ' "1E3" stays "1E3".
        Return text
    End Function
End Class

' Exports the rows of the 高介合算 table for one NENDO and one HCD to a CSV file at the given path,
' one line per row in NENDO, TUKI, TCD, HCD, DIV order. A single SELECT is built as text and run
' through Database.ExecuteSql2. Each returned row is then formatted field by field into a line of
' 142 fields: five keys, 105 T values, 30 CHK values, SEL and CDATE. The class fields OUTCNT and
' CheckCount carry state across the method: OUTCNT counts the lines written in this call and is
' then added to the running CheckCount. When no line has been written, the output file is deleted,
' so an empty result leaves no file behind.
Imports System.Data.Odbc
Imports System.IO.Directory
Imports System.IO
Partial Public Class PelneniaTransferCsvExporter
    ''' <summary>
    ''' Returns True only after every row is written and the file is closed. Any failure inside the
    ''' Try is rethrown with an "ExportCsv " prefix, so callers see an exception rather than False.
    ''' pPATH is overwritten, not appended to. If the StreamWriter cannot be created, that exception
    ''' escapes before the Try, unwrapped, and neither OUTCNT nor CheckCount is touched.
    ''' </summary>
    Public Function ExportCsv(ByVal pPATH As String, ByVal g年度 As String, ByVal gHCD As Integer) As Boolean
        Dim reader As OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim wrstr As String = ""
        ' Tracks whether sw still needs closing, so the Finally block closes it only when the Try
        ' was left before the normal close.
        Dim wFILEOPEN As Boolean = False
        Dim i As Integer
        '**************************************************
        '* データ取得
        '**************************************************
        SQLSTR = "select "
        ' The aliases given here are the names the row loop reads with reader("tb1_..."), so a
        ' column added or renamed in the SELECT must be matched there; the CSV field order follows
        ' the loop, not this list.
        SQLSTR = SQLSTR & " tb1.NENDO As tb1_NENDO"
        SQLSTR = SQLSTR & ",tb1.TUKI As tb1_TUKI"
        SQLSTR = SQLSTR & ",tb1.TCD As tb1_TCD"
        SQLSTR = SQLSTR & ",tb1.HCD As tb1_HCD"
        SQLSTR = SQLSTR & ",tb1.DIV As tb1_DIV"
        ' The T columns come in 15 groups numbered 1 to 15, each with suffixes 1 to 7, giving 105
        ' columns from T11 to T157.
        SQLSTR = SQLSTR & ",tb1.T11 As tb1_T11"
        SQLSTR = SQLSTR & ",tb1.T12 As tb1_T12"
        SQLSTR = SQLSTR & ",tb1.T13 As tb1_T13"
        SQLSTR = SQLSTR & ",tb1.T14 As tb1_T14"
        SQLSTR = SQLSTR & ",tb1.T15 As tb1_T15"
        SQLSTR = SQLSTR & ",tb1.T16 As tb1_T16"
        SQLSTR = SQLSTR & ",tb1.T17 As tb1_T17"
        SQLSTR = SQLSTR & ",tb1.T21 As tb1_T21"
        SQLSTR = SQLSTR & ",tb1.T22 As tb1_T22"
        SQLSTR = SQLSTR & ",tb1.T23 As tb1_T23"
        SQLSTR = SQLSTR & ",tb1.T24 As tb1_T24"
        SQLSTR = SQLSTR & ",tb1.T25 As tb1_T25"
        SQLSTR = SQLSTR & ",tb1.T26 As tb1_T26"
        SQLSTR = SQLSTR & ",tb1.T27 As tb1_T27"
        SQLSTR = SQLSTR & ",tb1.T31 As tb1_T31"
        SQLSTR = SQLSTR & ",tb1.T32 As tb1_T32"
        SQLSTR = SQLSTR & ",tb1.T33 As tb1_T33"
        SQLSTR = SQLSTR & ",tb1.T34 As tb1_T34"
        SQLSTR = SQLSTR & ",tb1.T35 As tb1_T35"
        SQLSTR = SQLSTR & ",tb1.T36 As tb1_T36"
        SQLSTR = SQLSTR & ",tb1.T37 As tb1_T37"
        SQLSTR = SQLSTR & ",tb1.T41 As tb1_T41"
        SQLSTR = SQLSTR & ",tb1.T42 As tb1_T42"
        SQLSTR = SQLSTR & ",tb1.T43 As tb1_T43"
        SQLSTR = SQLSTR & ",tb1.T44 As tb1_T44"
        SQLSTR = SQLSTR & ",tb1.T45 As tb1_T45"
        SQLSTR = SQLSTR & ",tb1.T46 As tb1_T46"
        SQLSTR = SQLSTR & ",tb1.T47 As tb1_T47"
        SQLSTR = SQLSTR & ",tb1.T51 As tb1_T51"
        SQLSTR = SQLSTR & ",tb1.T52 As tb1_T52"
        SQLSTR = SQLSTR & ",tb1.T53 As tb1_T53"
        SQLSTR = SQLSTR & ",tb1.T54 As tb1_T54"
        SQLSTR = SQLSTR & ",tb1.T55 As tb1_T55"
        SQLSTR = SQLSTR & ",tb1.T56 As tb1_T56"
        SQLSTR = SQLSTR & ",tb1.T57 As tb1_T57"
        SQLSTR = SQLSTR & ",tb1.T61 As tb1_T61"
        SQLSTR = SQLSTR & ",tb1.T62 As tb1_T62"
        SQLSTR = SQLSTR & ",tb1.T63 As tb1_T63"
        SQLSTR = SQLSTR & ",tb1.T64 As tb1_T64"
        SQLSTR = SQLSTR & ",tb1.T65 As tb1_T65"
        SQLSTR = SQLSTR & ",tb1.T66 As tb1_T66"
        SQLSTR = SQLSTR & ",tb1.T67 As tb1_T67"
        SQLSTR = SQLSTR & ",tb1.T71 As tb1_T71"
        SQLSTR = SQLSTR & ",tb1.T72 As tb1_T72"
        SQLSTR = SQLSTR & ",tb1.T73 As tb1_T73"
        SQLSTR = SQLSTR & ",tb1.T74 As tb1_T74"
        SQLSTR = SQLSTR & ",tb1.T75 As tb1_T75"
        SQLSTR = SQLSTR & ",tb1.T76 As tb1_T76"
        SQLSTR = SQLSTR & ",tb1.T77 As tb1_T77"
        SQLSTR = SQLSTR & ",tb1.T81 As tb1_T81"
        SQLSTR = SQLSTR & ",tb1.T82 As tb1_T82"
        SQLSTR = SQLSTR & ",tb1.T83 As tb1_T83"
        SQLSTR = SQLSTR & ",tb1.T84 As tb1_T84"
        SQLSTR = SQLSTR & ",tb1.T85 As tb1_T85"
        SQLSTR = SQLSTR & ",tb1.T86 As tb1_T86"
        SQLSTR = SQLSTR & ",tb1.T87 As tb1_T87"
        SQLSTR = SQLSTR & ",tb1.T91 As tb1_T91"
        SQLSTR = SQLSTR & ",tb1.T92 As tb1_T92"
        SQLSTR = SQLSTR & ",tb1.T93 As tb1_T93"
        SQLSTR = SQLSTR & ",tb1.T94 As tb1_T94"
        SQLSTR = SQLSTR & ",tb1.T95 As tb1_T95"
        SQLSTR = SQLSTR & ",tb1.T96 As tb1_T96"
        SQLSTR = SQLSTR & ",tb1.T97 As tb1_T97"
        SQLSTR = SQLSTR & ",tb1.T101 As tb1_T101"
        SQLSTR = SQLSTR & ",tb1.T102 As tb1_T102"
        SQLSTR = SQLSTR & ",tb1.T103 As tb1_T103"
        SQLSTR = SQLSTR & ",tb1.T104 As tb1_T104"
        SQLSTR = SQLSTR & ",tb1.T105 As tb1_T105"
        SQLSTR = SQLSTR & ",tb1.T106 As tb1_T106"
        SQLSTR = SQLSTR & ",tb1.T107 As tb1_T107"
        SQLSTR = SQLSTR & ",tb1.T111 As tb1_T111"
        SQLSTR = SQLSTR & ",tb1.T112 As tb1_T112"
        SQLSTR = SQLSTR & ",tb1.T113 As tb1_T113"
        SQLSTR = SQLSTR & ",tb1.T114 As tb1_T114"
        SQLSTR = SQLSTR & ",tb1.T115 As tb1_T115"
        SQLSTR = SQLSTR & ",tb1.T116 As tb1_T116"
        SQLSTR = SQLSTR & ",tb1.T117 As tb1_T117"
        SQLSTR = SQLSTR & ",tb1.T121 As tb1_T121"
        SQLSTR = SQLSTR & ",tb1.T122 As tb1_T122"
        SQLSTR = SQLSTR & ",tb1.T123 As tb1_T123"
        SQLSTR = SQLSTR & ",tb1.T124 As tb1_T124"
        SQLSTR = SQLSTR & ",tb1.T125 As tb1_T125"
        SQLSTR = SQLSTR & ",tb1.T126 As tb1_T126"
        SQLSTR = SQLSTR & ",tb1.T127 As tb1_T127"
        SQLSTR = SQLSTR & ",tb1.T131 As tb1_T131"
        SQLSTR = SQLSTR & ",tb1.T132 As tb1_T132"
        SQLSTR = SQLSTR & ",tb1.T133 As tb1_T133"
        SQLSTR = SQLSTR & ",tb1.T134 As tb1_T134"
        SQLSTR = SQLSTR & ",tb1.T135 As tb1_T135"
        SQLSTR = SQLSTR & ",tb1.T136 As tb1_T136"
        SQLSTR = SQLSTR & ",tb1.T137 As tb1_T137"
        SQLSTR = SQLSTR & ",tb1.T141 As tb1_T141"
        SQLSTR = SQLSTR & ",tb1.T142 As tb1_T142"
        SQLSTR = SQLSTR & ",tb1.T143 As tb1_T143"
        SQLSTR = SQLSTR & ",tb1.T144 As tb1_T144"
        SQLSTR = SQLSTR & ",tb1.T145 As tb1_T145"
        SQLSTR = SQLSTR & ",tb1.T146 As tb1_T146"
        SQLSTR = SQLSTR & ",tb1.T147 As tb1_T147"
        SQLSTR = SQLSTR & ",tb1.T151 As tb1_T151"
        SQLSTR = SQLSTR & ",tb1.T152 As tb1_T152"
        SQLSTR = SQLSTR & ",tb1.T153 As tb1_T153"
        SQLSTR = SQLSTR & ",tb1.T154 As tb1_T154"
        SQLSTR = SQLSTR & ",tb1.T155 As tb1_T155"
        SQLSTR = SQLSTR & ",tb1.T156 As tb1_T156"
        SQLSTR = SQLSTR & ",tb1.T157 As tb1_T157"
        ' CHK01 to CHK30 use two-digit suffixes, which the loop rebuilds with i.ToString("00").
        SQLSTR = SQLSTR & ",tb1.CHK01 As tb1_CHK01"
        SQLSTR = SQLSTR & ",tb1.CHK02 As tb1_CHK02"
        SQLSTR = SQLSTR & ",tb1.CHK03 As tb1_CHK03"
        SQLSTR = SQLSTR & ",tb1.CHK04 As tb1_CHK04"
        SQLSTR = SQLSTR & ",tb1.CHK05 As tb1_CHK05"
        SQLSTR = SQLSTR & ",tb1.CHK06 As tb1_CHK06"
        SQLSTR = SQLSTR & ",tb1.CHK07 As tb1_CHK07"
        SQLSTR = SQLSTR & ",tb1.CHK08 As tb1_CHK08"
        SQLSTR = SQLSTR & ",tb1.CHK09 As tb1_CHK09"
        SQLSTR = SQLSTR & ",tb1.CHK10 As tb1_CHK10"
        SQLSTR = SQLSTR & ",tb1.CHK11 As tb1_CHK11"
        SQLSTR = SQLSTR & ",tb1.CHK12 As tb1_CHK12"
        SQLSTR = SQLSTR & ",tb1.CHK13 As tb1_CHK13"
        SQLSTR = SQLSTR & ",tb1.CHK14 As tb1_CHK14"
        SQLSTR = SQLSTR & ",tb1.CHK15 As tb1_CHK15"
        SQLSTR = SQLSTR & ",tb1.CHK16 As tb1_CHK16"
        SQLSTR = SQLSTR & ",tb1.CHK17 As tb1_CHK17"
        SQLSTR = SQLSTR & ",tb1.CHK18 As tb1_CHK18"
        SQLSTR = SQLSTR & ",tb1.CHK19 As tb1_CHK19"
        SQLSTR = SQLSTR & ",tb1.CHK20 As tb1_CHK20"
        SQLSTR = SQLSTR & ",tb1.CHK21 As tb1_CHK21"
        SQLSTR = SQLSTR & ",tb1.CHK22 As tb1_CHK22"
        SQLSTR = SQLSTR & ",tb1.CHK23 As tb1_CHK23"
        SQLSTR = SQLSTR & ",tb1.CHK24 As tb1_CHK24"
        SQLSTR = SQLSTR & ",tb1.CHK25 As tb1_CHK25"
        SQLSTR = SQLSTR & ",tb1.CHK26 As tb1_CHK26"
        SQLSTR = SQLSTR & ",tb1.CHK27 As tb1_CHK27"
        SQLSTR = SQLSTR & ",tb1.CHK28 As tb1_CHK28"
        SQLSTR = SQLSTR & ",tb1.CHK29 As tb1_CHK29"
        SQLSTR = SQLSTR & ",tb1.CHK30 As tb1_CHK30"
        SQLSTR = SQLSTR & ",tb1.SEL As tb1_SEL"
        SQLSTR = SQLSTR & ",tb1.CDATE As tb1_CDATE"
        SQLSTR = SQLSTR & " from 高介合算 As tb1 "

        ' The year is embedded as a quoted literal with each single quote doubled, so a value such
        ' as O'X becomes 'O''X'. HCD is an Integer inserted as plain digits via CStr, so it needs
        ' no quoting.
        SQLSTR = SQLSTR & "  where tb1.NENDO='" & g年度.Replace("'", "''") & "' AND tb1.HCD=" & CStr(gHCD)
        'ORDER BY キー２項目、ブレーク等の為の必要なKEY項目、データkey項目を記載する
        SQLSTR = SQLSTR & " ORDER BY NENDO,TUKI,TCD,HCD,DIV"
        '**************************************************
        '* ファイル出力
        '**************************************************
        ExportCsv = False
        Dim sw As StreamWriter = Nothing
        ' Code page 932 is the Windows Japanese Shift_JIS encoding; on .NET Core and later it is
        ' available only after the code pages encoding provider has been registered.
        Dim wjsjis As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)             '文字コードを指定する
        '== 書き込むファイル名を指定して、StreamWriter型のインスタンスを取得 ==
        sw = New StreamWriter(pPATH, False, wjsjis)
        wFILEOPEN = True
        Try
            ' OUTCNT is reset on every call because the Finally block uses it both to decide on
            ' deletion and to add to CheckCount.
            OUTCNT = 0
            ' The reader is assigned inside the Try so that the Finally block can close it even
            ' when formatting a row throws.
            reader = Database.ExecuteSql2(SQLSTR, -1)
            ' With no rows the loop is skipped, OUTCNT stays 0, and the Finally block deletes the
            ' file that was just created.
            If reader.HasRows Then
                '*** LOOP *****************************************************************************
                Do Until reader.Read <> True
                    ' Each pass builds one complete line in wrstr from the current row; the loop
                    ' continues while reader.Read returns True.
                    wrstr = ""
                    ' NENDO and TUKI are parsed as dates and written as quoted eight-digit
                    ' year-month-day strings. A value that DateTime.Parse cannot read raises an
                    ' exception, which ends the export through the Catch.
                    wrstr = wrstr & """" & DateTime.Parse(reader("tb1_NENDO")).ToString("yyyyMMdd") & """"
                    wrstr = wrstr & ",""" & DateTime.Parse(reader("tb1_TUKI")).ToString("yyyyMMdd") & """"
                    ' TCD is written as returned, without quotes or padding.
                    wrstr = wrstr & "," & reader("tb1_TCD")
                    ' HCD and DIV pass through Val, which yields a Double, and are then
                    ' zero-padded: an HCD of 7 becomes 007 and a DIV of 3 becomes 03. A fractional
                    ' value is rounded, so 12.6 gives 013, and a wider value such as 1234 keeps
                    ' all its digits.
                    wrstr = wrstr & "," & Val(reader("tb1_HCD")).ToString("000")
                    wrstr = wrstr & "," & Val(reader("tb1_DIV")).ToString("00")
                    ' The 105 T values follow unquoted and unformatted, in the same order as the
                    ' SELECT list, each preceded by a comma.
                    wrstr = wrstr & "," & reader("tb1_T11")
                    wrstr = wrstr & "," & reader("tb1_T12")
                    wrstr = wrstr & "," & reader("tb1_T13")
                    wrstr = wrstr & "," & reader("tb1_T14")
                    wrstr = wrstr & "," & reader("tb1_T15")
                    wrstr = wrstr & "," & reader("tb1_T16")
                    wrstr = wrstr & "," & reader("tb1_T17")
                    wrstr = wrstr & "," & reader("tb1_T21")
                    wrstr = wrstr & "," & reader("tb1_T22")
                    wrstr = wrstr & "," & reader("tb1_T23")
                    wrstr = wrstr & "," & reader("tb1_T24")
                    wrstr = wrstr & "," & reader("tb1_T25")
                    wrstr = wrstr & "," & reader("tb1_T26")
                    wrstr = wrstr & "," & reader("tb1_T27")
                    wrstr = wrstr & "," & reader("tb1_T31")
                    wrstr = wrstr & "," & reader("tb1_T32")
                    wrstr = wrstr & "," & reader("tb1_T33")
                    wrstr = wrstr & "," & reader("tb1_T34")
                    wrstr = wrstr & "," & reader("tb1_T35")
                    wrstr = wrstr & "," & reader("tb1_T36")
                    wrstr = wrstr & "," & reader("tb1_T37")
                    wrstr = wrstr & "," & reader("tb1_T41")
                    wrstr = wrstr & "," & reader("tb1_T42")
                    wrstr = wrstr & "," & reader("tb1_T43")
                    wrstr = wrstr & "," & reader("tb1_T44")
                    wrstr = wrstr & "," & reader("tb1_T45")
                    wrstr = wrstr & "," & reader("tb1_T46")
                    wrstr = wrstr & "," & reader("tb1_T47")
                    wrstr = wrstr & "," & reader("tb1_T51")
                    wrstr = wrstr & "," & reader("tb1_T52")
                    wrstr = wrstr & "," & reader("tb1_T53")
                    wrstr = wrstr & "," & reader("tb1_T54")
                    wrstr = wrstr & "," & reader("tb1_T55")
                    wrstr = wrstr & "," & reader("tb1_T56")
                    wrstr = wrstr & "," & reader("tb1_T57")
                    wrstr = wrstr & "," & reader("tb1_T61")
                    wrstr = wrstr & "," & reader("tb1_T62")
                    wrstr = wrstr & "," & reader("tb1_T63")
                    wrstr = wrstr & "," & reader("tb1_T64")
                    wrstr = wrstr & "," & reader("tb1_T65")
                    wrstr = wrstr & "," & reader("tb1_T66")
                    wrstr = wrstr & "," & reader("tb1_T67")
                    wrstr = wrstr & "," & reader("tb1_T71")
                    wrstr = wrstr & "," & reader("tb1_T72")
                    wrstr = wrstr & "," & reader("tb1_T73")
                    wrstr = wrstr & "," & reader("tb1_T74")
                    wrstr = wrstr & "," & reader("tb1_T75")
                    wrstr = wrstr & "," & reader("tb1_T76")
                    wrstr = wrstr & "," & reader("tb1_T77")
                    wrstr = wrstr & "," & reader("tb1_T81")
                    wrstr = wrstr & "," & reader("tb1_T82")
                    wrstr = wrstr & "," & reader("tb1_T83")
                    wrstr = wrstr & "," & reader("tb1_T84")
                    wrstr = wrstr & "," & reader("tb1_T85")
                    wrstr = wrstr & "," & reader("tb1_T86")
                    wrstr = wrstr & "," & reader("tb1_T87")
                    wrstr = wrstr & "," & reader("tb1_T91")
                    wrstr = wrstr & "," & reader("tb1_T92")
                    wrstr = wrstr & "," & reader("tb1_T93")
                    wrstr = wrstr & "," & reader("tb1_T94")
                    wrstr = wrstr & "," & reader("tb1_T95")
                    wrstr = wrstr & "," & reader("tb1_T96")
                    wrstr = wrstr & "," & reader("tb1_T97")
                    wrstr = wrstr & "," & reader("tb1_T101")
                    wrstr = wrstr & "," & reader("tb1_T102")
                    wrstr = wrstr & "," & reader("tb1_T103")
                    wrstr = wrstr & "," & reader("tb1_T104")
                    wrstr = wrstr & "," & reader("tb1_T105")
                    wrstr = wrstr & "," & reader("tb1_T106")
                    wrstr = wrstr & "," & reader("tb1_T107")
                    wrstr = wrstr & "," & reader("tb1_T111")
                    wrstr = wrstr & "," & reader("tb1_T112")
                    wrstr = wrstr & "," & reader("tb1_T113")
                    wrstr = wrstr & "," & reader("tb1_T114")
                    wrstr = wrstr & "," & reader("tb1_T115")
                    wrstr = wrstr & "," & reader("tb1_T116")
                    wrstr = wrstr & "," & reader("tb1_T117")
                    wrstr = wrstr & "," & reader("tb1_T121")
                    wrstr = wrstr & "," & reader("tb1_T122")
                    wrstr = wrstr & "," & reader("tb1_T123")
                    wrstr = wrstr & "," & reader("tb1_T124")
                    wrstr = wrstr & "," & reader("tb1_T125")
                    wrstr = wrstr & "," & reader("tb1_T126")
                    wrstr = wrstr & "," & reader("tb1_T127")
                    wrstr = wrstr & "," & reader("tb1_T131")
                    wrstr = wrstr & "," & reader("tb1_T132")
                    wrstr = wrstr & "," & reader("tb1_T133")
                    wrstr = wrstr & "," & reader("tb1_T134")
                    wrstr = wrstr & "," & reader("tb1_T135")
                    wrstr = wrstr & "," & reader("tb1_T136")
                    wrstr = wrstr & "," & reader("tb1_T137")
                    wrstr = wrstr & "," & reader("tb1_T141")
                    wrstr = wrstr & "," & reader("tb1_T142")
                    wrstr = wrstr & "," & reader("tb1_T143")
                    wrstr = wrstr & "," & reader("tb1_T144")
                    wrstr = wrstr & "," & reader("tb1_T145")
                    wrstr = wrstr & "," & reader("tb1_T146")
                    wrstr = wrstr & "," & reader("tb1_T147")
                    wrstr = wrstr & "," & reader("tb1_T151")
                    wrstr = wrstr & "," & reader("tb1_T152")
                    wrstr = wrstr & "," & reader("tb1_T153")
                    wrstr = wrstr & "," & reader("tb1_T154")
                    wrstr = wrstr & "," & reader("tb1_T155")
                    wrstr = wrstr & "," & reader("tb1_T156")
                    wrstr = wrstr & "," & reader("tb1_T157")
                    ' Each CHK column is looked up by a name built from the loop counter: i = 5
                    ' gives tb1_CHK05.
                    For i = 1 To 30
                        ' A null yields an empty field, so the number of commas stays the same
                        ' whatever the column holds.
                        If IsDBNull(reader("tb1_CHK" & i.ToString("00"))) = True Then
                            wrstr = wrstr & ","
                        ElseIf reader("tb1_CHK" & i.ToString("00")).Equals("") Then
                            wrstr = wrstr & ","
                        Else
                            ' Any other value is wrapped in double quotes exactly as returned.
                            wrstr = wrstr & ",""" & reader("tb1_CHK" & i.ToString("00")) & """"
                        End If
                    Next
                    ' SEL is written unquoted, like the T values.
                    wrstr = wrstr & "," & reader("tb1_SEL")
                    ' CDATE is formatted like NENDO and TUKI, but unlike them it accepts null and
                    ' emits an empty field instead of throwing.
                    If IsDBNull(reader("tb1_CDATE")) = True Then
                        wrstr = wrstr & ","
                    Else
                        wrstr = wrstr & ",""" & DateTime.Parse(reader("tb1_CDATE")).ToString("yyyyMMdd") & """"
                    End If
                    '1レコード出力
                    sw.WriteLine(TrimTrailingComma(wrstr))
                    ' OUTCNT counts only lines already handed to the writer, so after a failure it
                    ' holds the number of rows written before the error.
                    OUTCNT = OUTCNT + 1
                Loop
            End If
            ' Closing here flushes the buffered lines before success is reported.
            sw.Close()
            ' Clearing the flag keeps the Finally block from closing sw a second time.
            wFILEOPEN = False
            ' The return value is set only after the close succeeds, so an error while flushing
            ' still goes to the Catch with the result left False.
            ExportCsv = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the message gains the method
            ' name so the caller can tell where the export failed.
            Throw New Exception("ExportCsv " & ex.Message, ex)
        Finally
            ' reader is still Nothing here if ExecuteSql2 threw before returning.
            If reader IsNot Nothing Then
                reader.Close()
            End If
            ' wFILEOPEN is still True only when the Try was left by an exception before the normal
            ' close.
            If wFILEOPEN = True Then
                sw.Close()
            End If
            ' The file is removed whenever no line was written, whether the query returned nothing
            ' or an error struck before the first row. A partly written file from a later failure
            ' is kept.
            If OUTCNT = 0 And IO.File.Exists(pPATH) = True Then
                IO.File.Delete(pPATH)
            Else
                ' CheckCount accumulates across calls, including the partial count when an
                ' exception occurred after some rows were written. When OUTCNT is 0 and the file
                ' is absent, this branch adds 0.
                CheckCount = CheckCount + OUTCNT
            End If
        End Try
    End Function

End Class

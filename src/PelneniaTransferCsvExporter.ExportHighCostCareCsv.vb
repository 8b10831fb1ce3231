' Writes one fiscal year's rows of the 高額療養 table for a single HCD to a Shift JIS CSV file, one
' line per row, ordered by NENDO, TUKI, TCD, HCD and DIV. ExportHighCostCareCsv builds the SELECT,
' reads it through Database.ExecuteSql2, formats each row into a line and writes it with a
' StreamWriter after passing it through TrimTrailingComma. It relies on two class fields: OUTCNT
' counts lines written by this call, and CheckCount accumulates those counts across calls. When no
' line was written the output file is deleted rather than counted, and any failure inside the Try
' is rethrown with the prefix "AKI007AOT".
Imports System.Data.SqlTypes
Imports System.IO
Imports System.Data.Odbc
Imports System.Data.SqlClient


Partial Public Class PelneniaTransferCsvExporter


    ''' <summary>
    ''' 高額療養データCSV出力
    ''' </summary>
    ''' <param name="pPATH"></param>
    ''' <param name="g年度"></param>
    ''' <param name="gHCD"></param>
    ''' <returns></returns>
    Public Function ExportHighCostCareCsv(ByVal pPATH As String _
                , ByVal g年度 As String, ByVal gHCD As Integer) As Boolean
        ' rtn stays False unless every row is written and the file closed. blnSQL records whether
        ' sw is still open, so the Finally block knows whether it must close it.
        Dim rtn As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim CSV As String = ""
        Dim blnSQL As Boolean = False

        ' Each column gets a tb1_ alias, and the read loop looks fields up by those alias names.
        ' Renaming or adding a column here needs a matching dr("tb1_...") lookup below. The T
        ' columns follow the pattern T<group><1..7> for groups 1 to 15, giving 105 amount columns,
        ' followed by CHK01 to CHK30, SEL and CDATE.
        SQL = "select "
        SQL = SQL & " tb1.NENDO As tb1_NENDO"
        SQL = SQL & ",tb1.TUKI As tb1_TUKI"
        SQL = SQL & ",tb1.TCD As tb1_TCD"
        SQL = SQL & ",tb1.HCD As tb1_HCD"
        SQL = SQL & ",tb1.DIV As tb1_DIV"
        SQL = SQL & ",tb1.T11 As tb1_T11"
        SQL = SQL & ",tb1.T12 As tb1_T12"
        SQL = SQL & ",tb1.T13 As tb1_T13"
        SQL = SQL & ",tb1.T14 As tb1_T14"
        SQL = SQL & ",tb1.T15 As tb1_T15"
        SQL = SQL & ",tb1.T16 As tb1_T16"
        SQL = SQL & ",tb1.T17 As tb1_T17"
        SQL = SQL & ",tb1.T21 As tb1_T21"
        SQL = SQL & ",tb1.T22 As tb1_T22"
        SQL = SQL & ",tb1.T23 As tb1_T23"
        SQL = SQL & ",tb1.T24 As tb1_T24"
        SQL = SQL & ",tb1.T25 As tb1_T25"
        SQL = SQL & ",tb1.T26 As tb1_T26"
        SQL = SQL & ",tb1.T27 As tb1_T27"
        SQL = SQL & ",tb1.T31 As tb1_T31"
        SQL = SQL & ",tb1.T32 As tb1_T32"
        SQL = SQL & ",tb1.T33 As tb1_T33"
        SQL = SQL & ",tb1.T34 As tb1_T34"
        SQL = SQL & ",tb1.T35 As tb1_T35"
        SQL = SQL & ",tb1.T36 As tb1_T36"
        SQL = SQL & ",tb1.T37 As tb1_T37"
        SQL = SQL & ",tb1.T41 As tb1_T41"
        SQL = SQL & ",tb1.T42 As tb1_T42"
        SQL = SQL & ",tb1.T43 As tb1_T43"
        SQL = SQL & ",tb1.T44 As tb1_T44"
        SQL = SQL & ",tb1.T45 As tb1_T45"
        SQL = SQL & ",tb1.T46 As tb1_T46"
        SQL = SQL & ",tb1.T47 As tb1_T47"
        SQL = SQL & ",tb1.T51 As tb1_T51"
        SQL = SQL & ",tb1.T52 As tb1_T52"
        SQL = SQL & ",tb1.T53 As tb1_T53"
        SQL = SQL & ",tb1.T54 As tb1_T54"
        SQL = SQL & ",tb1.T55 As tb1_T55"
        SQL = SQL & ",tb1.T56 As tb1_T56"
        SQL = SQL & ",tb1.T57 As tb1_T57"
        SQL = SQL & ",tb1.T61 As tb1_T61"
        SQL = SQL & ",tb1.T62 As tb1_T62"
        SQL = SQL & ",tb1.T63 As tb1_T63"
        SQL = SQL & ",tb1.T64 As tb1_T64"
        SQL = SQL & ",tb1.T65 As tb1_T65"
        SQL = SQL & ",tb1.T66 As tb1_T66"
        SQL = SQL & ",tb1.T67 As tb1_T67"
        SQL = SQL & ",tb1.T71 As tb1_T71"
        SQL = SQL & ",tb1.T72 As tb1_T72"
        SQL = SQL & ",tb1.T73 As tb1_T73"
        SQL = SQL & ",tb1.T74 As tb1_T74"
        SQL = SQL & ",tb1.T75 As tb1_T75"
        SQL = SQL & ",tb1.T76 As tb1_T76"
        SQL = SQL & ",tb1.T77 As tb1_T77"
        SQL = SQL & ",tb1.T81 As tb1_T81"
        SQL = SQL & ",tb1.T82 As tb1_T82"
        SQL = SQL & ",tb1.T83 As tb1_T83"
        SQL = SQL & ",tb1.T84 As tb1_T84"
        SQL = SQL & ",tb1.T85 As tb1_T85"
        SQL = SQL & ",tb1.T86 As tb1_T86"
        SQL = SQL & ",tb1.T87 As tb1_T87"
        SQL = SQL & ",tb1.T91 As tb1_T91"
        SQL = SQL & ",tb1.T92 As tb1_T92"
        SQL = SQL & ",tb1.T93 As tb1_T93"
        SQL = SQL & ",tb1.T94 As tb1_T94"
        SQL = SQL & ",tb1.T95 As tb1_T95"
        SQL = SQL & ",tb1.T96 As tb1_T96"
        SQL = SQL & ",tb1.T97 As tb1_T97"
        SQL = SQL & ",tb1.T101 As tb1_T101"
        SQL = SQL & ",tb1.T102 As tb1_T102"
        SQL = SQL & ",tb1.T103 As tb1_T103"
        SQL = SQL & ",tb1.T104 As tb1_T104"
        SQL = SQL & ",tb1.T105 As tb1_T105"
        SQL = SQL & ",tb1.T106 As tb1_T106"
        SQL = SQL & ",tb1.T107 As tb1_T107"
        SQL = SQL & ",tb1.T111 As tb1_T111"
        SQL = SQL & ",tb1.T112 As tb1_T112"
        SQL = SQL & ",tb1.T113 As tb1_T113"
        SQL = SQL & ",tb1.T114 As tb1_T114"
        SQL = SQL & ",tb1.T115 As tb1_T115"
        SQL = SQL & ",tb1.T116 As tb1_T116"
        SQL = SQL & ",tb1.T117 As tb1_T117"
        SQL = SQL & ",tb1.T121 As tb1_T121"
        SQL = SQL & ",tb1.T122 As tb1_T122"
        SQL = SQL & ",tb1.T123 As tb1_T123"
        SQL = SQL & ",tb1.T124 As tb1_T124"
        SQL = SQL & ",tb1.T125 As tb1_T125"
        SQL = SQL & ",tb1.T126 As tb1_T126"
        SQL = SQL & ",tb1.T127 As tb1_T127"
        SQL = SQL & ",tb1.T131 As tb1_T131"
        SQL = SQL & ",tb1.T132 As tb1_T132"
        SQL = SQL & ",tb1.T133 As tb1_T133"
        SQL = SQL & ",tb1.T134 As tb1_T134"
        SQL = SQL & ",tb1.T135 As tb1_T135"
        SQL = SQL & ",tb1.T136 As tb1_T136"
        SQL = SQL & ",tb1.T137 As tb1_T137"
        SQL = SQL & ",tb1.T141 As tb1_T141"
        SQL = SQL & ",tb1.T142 As tb1_T142"
        SQL = SQL & ",tb1.T143 As tb1_T143"
        SQL = SQL & ",tb1.T144 As tb1_T144"
        SQL = SQL & ",tb1.T145 As tb1_T145"
        SQL = SQL & ",tb1.T146 As tb1_T146"
        SQL = SQL & ",tb1.T147 As tb1_T147"
        SQL = SQL & ",tb1.T151 As tb1_T151"
        SQL = SQL & ",tb1.T152 As tb1_T152"
        SQL = SQL & ",tb1.T153 As tb1_T153"
        SQL = SQL & ",tb1.T154 As tb1_T154"
        SQL = SQL & ",tb1.T155 As tb1_T155"
        SQL = SQL & ",tb1.T156 As tb1_T156"
        SQL = SQL & ",tb1.T157 As tb1_T157"
        SQL = SQL & ",tb1.CHK01 As tb1_CHK01"
        SQL = SQL & ",tb1.CHK02 As tb1_CHK02"
        SQL = SQL & ",tb1.CHK03 As tb1_CHK03"
        SQL = SQL & ",tb1.CHK04 As tb1_CHK04"
        SQL = SQL & ",tb1.CHK05 As tb1_CHK05"
        SQL = SQL & ",tb1.CHK06 As tb1_CHK06"
        SQL = SQL & ",tb1.CHK07 As tb1_CHK07"
        SQL = SQL & ",tb1.CHK08 As tb1_CHK08"
        SQL = SQL & ",tb1.CHK09 As tb1_CHK09"
        SQL = SQL & ",tb1.CHK10 As tb1_CHK10"
        SQL = SQL & ",tb1.CHK11 As tb1_CHK11"
        SQL = SQL & ",tb1.CHK12 As tb1_CHK12"
        SQL = SQL & ",tb1.CHK13 As tb1_CHK13"
        SQL = SQL & ",tb1.CHK14 As tb1_CHK14"
        SQL = SQL & ",tb1.CHK15 As tb1_CHK15"
        SQL = SQL & ",tb1.CHK16 As tb1_CHK16"
        SQL = SQL & ",tb1.CHK17 As tb1_CHK17"
        SQL = SQL & ",tb1.CHK18 As tb1_CHK18"
        SQL = SQL & ",tb1.CHK19 As tb1_CHK19"
        SQL = SQL & ",tb1.CHK20 As tb1_CHK20"
        SQL = SQL & ",tb1.CHK21 As tb1_CHK21"
        SQL = SQL & ",tb1.CHK22 As tb1_CHK22"
        SQL = SQL & ",tb1.CHK23 As tb1_CHK23"
        SQL = SQL & ",tb1.CHK24 As tb1_CHK24"
        SQL = SQL & ",tb1.CHK25 As tb1_CHK25"
        SQL = SQL & ",tb1.CHK26 As tb1_CHK26"
        SQL = SQL & ",tb1.CHK27 As tb1_CHK27"
        SQL = SQL & ",tb1.CHK28 As tb1_CHK28"
        SQL = SQL & ",tb1.CHK29 As tb1_CHK29"
        SQL = SQL & ",tb1.CHK30 As tb1_CHK30"
        SQL = SQL & ",tb1.SEL As tb1_SEL"
        SQL = SQL & ",tb1.CDATE As tb1_CDATE"
        SQL = SQL & " from 高額療養 As tb1 "
        ' The year is placed inside a quoted SQL literal with each single quote doubled, so a
        ' quote in g年度 stays part of the value. gHCD is an Integer and is appended as a bare
        ' number.
        SQL = SQL & "  where tb1.NENDO='" & g年度.Replace("'", "''") & "' AND tb1.HCD=" & gHCD
        ' This ordering fixes the line order of the CSV.
        SQL = SQL & " ORDER BY NENDO,TUKI,TCD,HCD,DIV"

        rtn = False

        'CSV出力対象項目書込み
        Dim sw As StreamWriter
        ' Code page 932 is Shift JIS. Passing False for append overwrites any existing file at
        ' pPATH. The writer is opened before the Try, so an error opening the file propagates
        ' without the AKI007AOT prefix and without the Finally cleanup.
        Dim myEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(932) '65001:UTF-8 932:SHIFT JIS
        sw = New StreamWriter(pPATH, False, myEncoding)

        blnSQL = True
        Try
            ' OUTCNT is reset for each call because the Finally block uses it to decide between
            ' deleting the file and adding to CheckCount.
            OUTCNT = 0
            dr = Database.ExecuteSql2(SQL, -1)
            ' With no rows, the loop is skipped and an empty file is closed. The Finally block
            ' then deletes that file because OUTCNT is still 0.
            If dr.HasRows Then
                Do While dr.Read
                    CSV = ""
                    ' NENDO and TUKI go through Date.Parse, so their stored text must parse as a
                    ' date. A value that does not parse throws, which ends the export through the
                    ' Catch. Both are written quoted in yyyyMMdd form.
                    CSV = CSV & """" & Date.Parse(dr("tb1_NENDO")).ToString("yyyyMMdd") & """"
                    CSV = CSV & ",""" & Date.Parse(dr("tb1_TUKI")).ToString("yyyyMMdd") & """"
                    ' TCD, like the T columns and SEL, is written unquoted exactly as the reader
                    ' returns it.
                    CSV = CSV & "," & dr("tb1_TCD")
                    ' Val converts the value to a number before zero-padding. An HCD of 7 becomes
                    ' "007" and a DIV of 3 becomes "03". Values wider than the pattern, such as an
                    ' HCD of 1234, keep all their digits.
                    CSV = CSV & "," & Val(dr("tb1_HCD")).ToString("000")
                    CSV = CSV & "," & Val(dr("tb1_DIV")).ToString("00")
                    ' The 105 T values are appended in the same order as the SELECT list: groups 1
                    ' to 15, each with suffixes 1 to 7. A consumer of the file depends on this
                    ' column position.
                    CSV = CSV & "," & dr("tb1_T11")
                    CSV = CSV & "," & dr("tb1_T12")
                    CSV = CSV & "," & dr("tb1_T13")
                    CSV = CSV & "," & dr("tb1_T14")
                    CSV = CSV & "," & dr("tb1_T15")
                    CSV = CSV & "," & dr("tb1_T16")
                    CSV = CSV & "," & dr("tb1_T17")
                    CSV = CSV & "," & dr("tb1_T21")
                    CSV = CSV & "," & dr("tb1_T22")
                    CSV = CSV & "," & dr("tb1_T23")
                    CSV = CSV & "," & dr("tb1_T24")
                    CSV = CSV & "," & dr("tb1_T25")
                    CSV = CSV & "," & dr("tb1_T26")
                    CSV = CSV & "," & dr("tb1_T27")
                    CSV = CSV & "," & dr("tb1_T31")
                    CSV = CSV & "," & dr("tb1_T32")
                    CSV = CSV & "," & dr("tb1_T33")
                    CSV = CSV & "," & dr("tb1_T34")
                    CSV = CSV & "," & dr("tb1_T35")
                    CSV = CSV & "," & dr("tb1_T36")
                    CSV = CSV & "," & dr("tb1_T37")

                    CSV = CSV & "," & dr("tb1_T41")
                    CSV = CSV & "," & dr("tb1_T42")
                    CSV = CSV & "," & dr("tb1_T43")
                    CSV = CSV & "," & dr("tb1_T44")
                    CSV = CSV & "," & dr("tb1_T45")
                    CSV = CSV & "," & dr("tb1_T46")
                    CSV = CSV & "," & dr("tb1_T47")
                    CSV = CSV & "," & dr("tb1_T51")
                    CSV = CSV & "," & dr("tb1_T52")
                    CSV = CSV & "," & dr("tb1_T53")
                    CSV = CSV & "," & dr("tb1_T54")
                    CSV = CSV & "," & dr("tb1_T55")
                    CSV = CSV & "," & dr("tb1_T56")
                    CSV = CSV & "," & dr("tb1_T57")
                    CSV = CSV & "," & dr("tb1_T61")
                    CSV = CSV & "," & dr("tb1_T62")
                    CSV = CSV & "," & dr("tb1_T63")
                    CSV = CSV & "," & dr("tb1_T64")
                    CSV = CSV & "," & dr("tb1_T65")
                    CSV = CSV & "," & dr("tb1_T66")
                    CSV = CSV & "," & dr("tb1_T67")
                    CSV = CSV & "," & dr("tb1_T71")
                    CSV = CSV & "," & dr("tb1_T72")
                    CSV = CSV & "," & dr("tb1_T73")
                    CSV = CSV & "," & dr("tb1_T74")
                    CSV = CSV & "," & dr("tb1_T75")
                    CSV = CSV & "," & dr("tb1_T76")
                    CSV = CSV & "," & dr("tb1_T77")
                    CSV = CSV & "," & dr("tb1_T81")
                    CSV = CSV & "," & dr("tb1_T82")
                    CSV = CSV & "," & dr("tb1_T83")
                    CSV = CSV & "," & dr("tb1_T84")
                    CSV = CSV & "," & dr("tb1_T85")
                    CSV = CSV & "," & dr("tb1_T86")
                    CSV = CSV & "," & dr("tb1_T87")
                    CSV = CSV & "," & dr("tb1_T91")
                    CSV = CSV & "," & dr("tb1_T92")
                    CSV = CSV & "," & dr("tb1_T93")
                    CSV = CSV & "," & dr("tb1_T94")
                    CSV = CSV & "," & dr("tb1_T95")
                    CSV = CSV & "," & dr("tb1_T96")
                    CSV = CSV & "," & dr("tb1_T97")
                    CSV = CSV & "," & dr("tb1_T101")
                    CSV = CSV & "," & dr("tb1_T102")
                    CSV = CSV & "," & dr("tb1_T103")
                    CSV = CSV & "," & dr("tb1_T104")
                    CSV = CSV & "," & dr("tb1_T105")
                    CSV = CSV & "," & dr("tb1_T106")
                    CSV = CSV & "," & dr("tb1_T107")
                    CSV = CSV & "," & dr("tb1_T111")
                    CSV = CSV & "," & dr("tb1_T112")
                    CSV = CSV & "," & dr("tb1_T113")
                    CSV = CSV & "," & dr("tb1_T114")
                    CSV = CSV & "," & dr("tb1_T115")
                    CSV = CSV & "," & dr("tb1_T116")
                    CSV = CSV & "," & dr("tb1_T117")
                    CSV = CSV & "," & dr("tb1_T121")
                    CSV = CSV & "," & dr("tb1_T122")
                    CSV = CSV & "," & dr("tb1_T123")
                    CSV = CSV & "," & dr("tb1_T124")
                    CSV = CSV & "," & dr("tb1_T125")
                    CSV = CSV & "," & dr("tb1_T126")
                    CSV = CSV & "," & dr("tb1_T127")
                    CSV = CSV & "," & dr("tb1_T131")
                    CSV = CSV & "," & dr("tb1_T132")
                    CSV = CSV & "," & dr("tb1_T133")
                    CSV = CSV & "," & dr("tb1_T134")
                    CSV = CSV & "," & dr("tb1_T135")
                    CSV = CSV & "," & dr("tb1_T136")
                    CSV = CSV & "," & dr("tb1_T137")
                    CSV = CSV & "," & dr("tb1_T141")
                    CSV = CSV & "," & dr("tb1_T142")
                    CSV = CSV & "," & dr("tb1_T143")
                    CSV = CSV & "," & dr("tb1_T144")
                    CSV = CSV & "," & dr("tb1_T145")
                    CSV = CSV & "," & dr("tb1_T146")
                    CSV = CSV & "," & dr("tb1_T147")
                    CSV = CSV & "," & dr("tb1_T151")
                    CSV = CSV & "," & dr("tb1_T152")
                    CSV = CSV & "," & dr("tb1_T153")
                    CSV = CSV & "," & dr("tb1_T154")
                    CSV = CSV & "," & dr("tb1_T155")
                    CSV = CSV & "," & dr("tb1_T156")
                    CSV = CSV & "," & dr("tb1_T157")

                    ' The CHK column name is built from i.ToString("00"), so i = 5 reads
                    ' tb1_CHK05. A DBNull value or an empty string becomes an empty field (a bare
                    ' comma), and any other value is wrapped in double quotes. The Equals("") test
                    ' is true only when the field is a string equal to "".
                    Dim i As Integer
                    For i = 1 To 30
                        If IsDBNull(dr("tb1_CHK" & i.ToString("00"))) Then
                            CSV = CSV & ","
                        ElseIf dr("tb1_CHK" & i.ToString("00")).Equals("") Then
                            CSV = CSV & ","
                        Else
                            CSV = CSV & ",""" & dr("tb1_CHK" & i.ToString("00")) & """"
                        End If
                    Next

                    ' CDATE follows the same rule as the CHK columns for nulls: DBNull gives an
                    ' empty field. Otherwise it is parsed and written quoted as yyyyMMdd, matching
                    ' NENDO and TUKI.
                    CSV = CSV & "," & dr("tb1_SEL")
                    If IsDBNull(dr("tb1_CDATE")) Then
                        CSV = CSV & ","
                    Else
                        CSV = CSV & ",""" & Date.Parse(dr("tb1_CDATE")).ToString("yyyyMMdd") & """"
                    End If

                    ' OUTCNT counts only lines actually written. If a row fails part way, the rows
                    ' written before it are still counted.
                    sw.WriteLine(TrimTrailingComma(CSV))
                    OUTCNT += 1
                Loop
            End If

            ' The file is closed and flushed here, on the success path, before the Finally block
            ' may delete it. Clearing blnSQL stops the Finally block from closing it a second
            ' time.
            sw.Close()
            blnSQL = False
            rtn = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the AKI007AOT prefix marks the
            ' message as coming from this export. Because the exception propagates, rtn is never
            ' returned on this path.
            Throw New Exception("AKI007AOT " & ex.Message, ex)
        Finally
            ' The reader is closed on both success and failure.
            If dr IsNot Nothing Then
                dr.Close()
            End If
            ' blnSQL is still True only when the Try failed before the success-path close. This
            ' close releases the file handle so it can be deleted or reopened.
            If blnSQL = True Then
                sw.Close()
            End If

            ' When nothing was written, the file is removed, so an export with no rows leaves no
            ' file. Otherwise the lines written are added to CheckCount. This includes a failed
            ' export that wrote some rows, whose partial file is kept. If OUTCNT is 0 and the file
            ' is already gone, the Else branch adds 0.
            If OUTCNT = 0 And File.Exists(pPATH) Then
                File.Delete(pPATH)
            Else
                CheckCount += OUTCNT
            End If
        End Try

        ' True only when every row was written and the file was closed without error.
        Return rtn
    End Function


End Class

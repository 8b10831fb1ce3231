' Four export routines each run one ODBC query, turn each result row into a comma-separated line
' and write it to the file at pPATH in code page 932. Each one resets the class-level OUTCNT
' counter, builds one line per row, passes it through TrimTrailingComma and writes it. In Finally
' it closes the reader and the writer, then deletes the file when OUTCNT is zero or else adds
' OUTCNT to CheckCount. OUTCNT and CheckCount are shared by all four routines, so calls must not
' overlap. Any error is rethrown with the routine name prefixed to its message.
Option Explicit On
Imports System.Data.Odbc
Partial Public Class PelneniaTransferCsvExporter

    ''' <summary>
    ''' Writes one line for each row of 番号表 with NO=1. Every line is the same: g年度 as quoted
    ''' yyyyMMdd, then gTCD, then gHCD padded to three digits.
    ''' </summary>
    Public Function AKICNTLOT(ByVal pPATH As String _
                              , ByVal g年度 As String _
                              , ByVal gTCD As Integer _
                              , ByVal gHCD As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sqlSt As String = ""
        Dim strOUT As String = ""
        Dim IsOPEN As Boolean = False

        ' The query only decides how many lines are written, because none of its columns are read.
        sqlSt = "select * "
        sqlSt += " from 番号表 As tb1 "
        sqlSt += "  where tb1.NO=1 "

        AKICNTLOT = False
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' The writer is created before Try, so if the path cannot be opened the Finally block
        ' never runs and the error is not wrapped.
        Dim sw As New System.IO.StreamWriter(pPATH, False, enc)
        IsOPEN = True
        Try
            ' Finally reads OUTCNT to choose between deleting the file and adding to CheckCount,
            ' so it must be reset before any row is read.
            OUTCNT = 0
            dr = Database.ExecuteSql2(sqlSt, -1)
            If dr.HasRows Then
                While dr.Read()
                    strOUT = ""
                    ' Date.Parse uses the current culture, so g年度 must be a date string in that
                    ' format or the row fails and the whole call throws.
                    strOUT = strOUT & """" & Date.Parse(g年度).ToString("yyyyMMdd") & """"
                    strOUT = strOUT & "," & gTCD
                    ' Val turns the value into a Double and "000" left-pads it, so 7 becomes "007"
                    ' while 1234 stays "1234".
                    strOUT = strOUT & "," & Val(gHCD).ToString("000")
                    sw.WriteLine(TrimTrailingComma(strOUT))
                    OUTCNT += 1
                End While
            End If
            ' Closing here flushes the file, and clearing IsOPEN stops Finally from closing the
            ' writer a second time.
            sw.Close()
            IsOPEN = False
            AKICNTLOT = True
        Catch ex As Exception
            ' The original exception is kept as InnerException and only the message gains the
            ' routine name.
            Throw New Exception("AKICNTLOT " & ex.Message, ex)
        Finally
            ' Finally also runs after a failure partway through, so rows already written stay in
            ' the file and are still counted.
            If dr IsNot Nothing Then dr.Close()
            If IsOPEN Then sw.Close()
            ' ファイル削除
            If OUTCNT = 0 And System.IO.File.Exists(pPATH) Then
                ' With no rows the file created by the StreamWriter is removed, so an empty export
                ' leaves no file behind.
                System.IO.File.Delete(pPATH)
            Else
                ' CheckCount is never reset here, so it builds up across successive export calls.
                CheckCount += OUTCNT
            End If
        End Try
    End Function

    ''' <summary>
    ''' Exports the ALL_WK rows for year g年度 and HCD gHCD in key order, with 5 key fields, 30
    ''' numeric fields and 30 text fields per line.
    ''' </summary>
    Public Function AKWK010OT(ByVal pPATH As String _
                              , ByVal g年度 As String _
                              , ByVal gHCD As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sqlSt As String = ""
        Dim strOUT As String = ""
        Dim IsOPEN As Boolean = False

        sqlSt = "SELECT "
        sqlSt += " tb1.NENDO As tb1_NENDO"
        sqlSt += ",tb1.TUKI As tb1_TUKI"
        sqlSt += ",tb1.TCD As tb1_TCD"
        sqlSt += ",tb1.HCD As tb1_HCD"
        sqlSt += ",tb1.DIV As tb1_DIV"

        ' Builds aliased column names from the index, so i=7 gives tb1.SUUJI07 AS tb1_SUUJI07. The
        ' row loop reads the same aliases back.
        For i As Integer = 1 To 30
            sqlSt += ",tb1.SUUJI" & i.ToString("00") & " AS tb1_SUUJI" & i.ToString("00")
        Next
        For i As Integer = 1 To 30
            sqlSt += ",tb1.MOJI" & i.ToString("00") & " AS tb1_MOJI" & i.ToString("00")
        Next

        sqlSt += " FROM ALL_WK As tb1 "
        ' Doubling single quotes keeps g年度 inside its string literal. gHCD is an Integer, so it is
        ' inserted without quotes.
        sqlSt += "  WHERE tb1.NENDO='" & Replace(g年度, "'", "''") & "' AND tb1.HCD=" & gHCD
        sqlSt += " ORDER BY NENDO,TUKI,TCD,HCD,DIV"

        AKWK010OT = False
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        Dim sw As New System.IO.StreamWriter(pPATH, False, enc)
        IsOPEN = True
        Try
            OUTCNT = 0
            dr = Database.ExecuteSql2(sqlSt, -1)
            If dr.HasRows Then
                While dr.Read()
                    strOUT = ""
                    ' A NULL NENDO becomes an empty quoted field (""), and any other value is
                    ' parsed and reformatted as quoted yyyyMMdd.
                    If IsDBNull(dr("tb1_NENDO")) Then
                        strOUT += """"""
                    Else
                        strOUT = strOUT & """" & Date.Parse(dr("tb1_NENDO")).ToString("yyyyMMdd") & """"
                    End If
                    If IsDBNull(dr("tb1_TUKI")) Then
                        strOUT += ",""" & """"
                    Else
                        strOUT = strOUT & ",""" & Date.Parse(dr("tb1_TUKI")).ToString("yyyyMMdd") & """"
                    End If
                    ' TCD is written exactly as stored, with no quoting or padding.
                    strOUT += "," & dr("tb1_TCD")
                    strOUT = strOUT & "," & Val(dr("tb1_HCD")).ToString("000")
                    ' DIV is padded to two digits here, so 3 becomes "03".
                    strOUT = strOUT & "," & Val(dr("tb1_DIV")).ToString("00")
                    For i As Integer = 1 To 30
                        ' Val returns 0 for text with no leading number, so each SUUJI field
                        ' always becomes a number.
                        strOUT += "," & Val(dr("tb1_SUUJI" & i.ToString("00")))
                    Next
                    For i As Integer = 1 To 30
                        ' NULL and empty MOJI values both give a bare empty field. Other text is
                        ' wrapped in double quotes as it stands.
                        If IsDBNull(dr("tb1_MOJI" & i.ToString("00"))) Then
                            strOUT += ","
                        ElseIf dr("tb1_MOJI" & i.ToString("00")).Equals("") Then
                            strOUT += ","
                        Else
                            strOUT += ",""" & dr("tb1_MOJI" & i.ToString("00")) & """"
                        End If
                    Next
                    sw.WriteLine(TrimTrailingComma(strOUT))
                    OUTCNT += 1
                End While
            End If
            sw.Close()
            IsOPEN = False
            AKWK010OT = True
        Catch ex As Exception
            Throw New Exception("AKWK010OT " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Close()
            If IsOPEN Then sw.Close()
            ' ファイル削除
            If OUTCNT = 0 And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                CheckCount += OUTCNT
            End If
        End Try
    End Function

    ''' <summary>
    ''' Exports 地単有無表 rows for gHCD from two groups: DIV=1 rows whose TUKI lies between g開始月 and
    ''' g終了月, and DIV=2 rows whose NENDO equals g年度.
    ''' </summary>
    Public Function AMST010OT(ByVal pPATH As String _
                              , ByVal g開始月 As String _
                              , ByVal g終了月 As String _
                              , ByVal g年度 As String _
                              , ByVal gHCD As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sqlSt As String = ""
        Dim strOUT As String = ""
        Dim IsOPEN As Boolean = False

        sqlSt = "SELECT "
        sqlSt += " tb1.NENDO As tb1_NENDO"
        sqlSt += ",tb1.TUKI As tb1_TUKI"
        sqlSt += ",tb1.TCD As tb1_TCD"
        sqlSt += ",tb1.HCD As tb1_HCD"
        sqlSt += ",tb1.DIV As tb1_DIV"

        ' FLG01, FLG02 and FLG03 take 10, 60 and 20 columns. The suffix is appended to the group
        ' name, so FLG02 with i=5 gives FLG0205.
        For i As Integer = 1 To 10
            sqlSt += ",tb1.FLG01" & i.ToString("00") & " AS tb1_FLG01" & i.ToString("00")
        Next
        For i As Integer = 1 To 60
            sqlSt += ",tb1.FLG02" & i.ToString("00") & " AS tb1_FLG02" & i.ToString("00")
        Next
        For i As Integer = 1 To 20
            sqlSt += ",tb1.FLG03" & i.ToString("00") & " AS tb1_FLG03" & i.ToString("00")
        Next
        sqlSt += ",tb1.TOTAL01 As tb1_TOTAL01"
        sqlSt += ",tb1.TOTAL02 As tb1_TOTAL02"
        sqlSt += ",tb1.TOTAL03 As tb1_TOTAL03"
        ' FLG1 is 1 when NENDO is NULL and 2 otherwise. Ordering by it first puts the rows with no
        ' year ahead of all the others.
        sqlSt += ",CASE tb1.NENDO Is NULL WHEN TRUE THEN 1 ELSE 2 END AS FLG1"
        sqlSt += ",CASE tb1.TUKI  Is NULL WHEN TRUE THEN 1 ELSE 2 END AS FLG2"

        sqlSt += " FROM 地単有無表 As tb1 "
        ' BETWEEN includes both ends, so rows in the start month and in the end month are both
        ' exported.
        sqlSt += " WHERE (tb1.DIV=1 AND tb1.TUKI between '" & Replace(g開始月, "'", "''") & "' AND '" & Replace(g終了月, "'", "''") & "' AND tb1.HCD=" & gHCD & ")"
        sqlSt += "    OR (tb1.DIV=2 AND tb1.NENDO='" & Replace(g年度, "'", "''") & "' AND tb1.HCD=" & gHCD & ")"
        sqlSt += " ORDER BY FLG1,NENDO,TUKI,TCD,HCD,DIV"

        AMST010OT = False
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        Dim sw As New System.IO.StreamWriter(pPATH, False, enc)
        IsOPEN = True
        Try
            OUTCNT = 0
            dr = Database.ExecuteSql2(sqlSt, -1)
            If dr.HasRows Then
                While dr.Read()
                    strOUT = ""
                    ' A NULL date is written as eight spaces in quotes, the same width as
                    ' yyyyMMdd. AKWK010OT writes an empty field instead.
                    If IsDBNull(dr("tb1_NENDO")) Then
                        strOUT += """        """
                    Else
                        strOUT = strOUT & """" & Date.Parse(dr("tb1_NENDO")).ToString("yyyyMMdd") & """"
                    End If
                    If IsDBNull(dr("tb1_TUKI")) Then
                        strOUT += ",""" & "        """
                    Else
                        strOUT = strOUT & ",""" & Date.Parse(dr("tb1_TUKI")).ToString("yyyyMMdd") & """"
                    End If
                    strOUT += "," & dr("tb1_TCD")
                    strOUT = strOUT & "," & Val(dr("tb1_HCD")).ToString("000")
                    ' DIV is written as one digit here, unlike the two-digit DIV in AKWK010OT.
                    strOUT = strOUT & "," & Val(dr("tb1_DIV")).ToString("0")
                    For i As Integer = 1 To 10
                        ' A NULL or empty flag becomes 0. Any other value goes through Val and
                        ' "0", which rounds to a whole number, so 2.6 becomes 3.
                        If IsDBNull(dr("tb1_FLG01" & i.ToString("00"))) Then
                            strOUT += ",0"
                        ElseIf dr("tb1_FLG01" & i.ToString("00")).Equals("") Then
                            strOUT += ",0"
                        Else
                            strOUT = strOUT & "," & Val(dr("tb1_FLG01" & i.ToString("00"))).ToString("0")
                        End If
                    Next
                    For i As Integer = 1 To 60
                        If IsDBNull(dr("tb1_FLG02" & i.ToString("00"))) Then
                            strOUT += ",0"
                        ElseIf dr("tb1_FLG02" & i.ToString("00")).Equals("") Then
                            strOUT += ",0"
                        Else
                            strOUT = strOUT & "," & Val(dr("tb1_FLG02" & i.ToString("00"))).ToString("0")
                        End If
                    Next
                    For i As Integer = 1 To 20
                        If IsDBNull(dr("tb1_FLG03" & i.ToString("00"))) Then
                            strOUT += ",0"
                        ElseIf dr("tb1_FLG03" & i.ToString("00")).Equals("") Then
                            strOUT += ",0"
                        Else
                            strOUT = strOUT & "," & Val(dr("tb1_FLG03" & i.ToString("00"))).ToString("0")
                        End If
                    Next
                    ' Totals are padded to at least two digits, so 5 becomes "05" and 123 stays
                    ' "123".
                    strOUT = strOUT & "," & Val(dr("tb1_TOTAL01")).ToString("00")
                    strOUT = strOUT & "," & Val(dr("tb1_TOTAL02")).ToString("00")
                    strOUT = strOUT & "," & Val(dr("tb1_TOTAL03")).ToString("00")
                    sw.WriteLine(TrimTrailingComma(strOUT))
                    OUTCNT += 1
                End While
            End If
            sw.Close()
            IsOPEN = False
            AMST010OT = True
        Catch ex As Exception
            Throw New Exception("AMST010OT " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Close()
            If IsOPEN Then sw.Close()
            ' ファイル削除
            If OUTCNT = 0 And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                CheckCount += OUTCNT
            End If
        End Try
    End Function

    ''' <summary>
    ''' Exports 地単状況F rows for gHCD: DIV 'G' rows with TUKI in the month range and DIV 'N' rows for
    ''' year g年度. Rows with a NULL NENDO come first.
    ''' </summary>
    Public Function AMST020OT(ByVal pPATH As String _
                              , ByVal g開始月 As String _
                              , ByVal g終了月 As String _
                              , ByVal g年度 As String _
                              , ByVal gHCD As Integer) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sqlSt As String = ""
        Dim strOUT As String = ""
        Dim IsOPEN As Boolean = False

        sqlSt = "Select "
        sqlSt += " tb1.NENDO As tb1_NENDO"
        sqlSt += ", tb1.TUKI As tb1_TUKI"
        sqlSt += ", tb1.TCD As tb1_TCD"
        sqlSt += ", tb1.HCD As tb1_HCD"
        sqlSt += ", tb1.DIV As tb1_DIV"
        sqlSt += ", tb1.前処理F As tb1_前処理F"
        sqlSt += ", tb1.画面F As tb1_画面F"
        sqlSt += ", tb1.更新F As tb1_更新F"
        sqlSt += ", tb1.印刷F As tb1_印刷F"
        sqlSt += ", tb1.完了F As tb1_完了F"
        sqlSt += ",CASE tb1.NENDO Is NULL WHEN TRUE THEN 1 ELSE 2 END AS FLG1"
        sqlSt += ",CASE tb1.TUKI  Is NULL WHEN TRUE THEN 1 ELSE 2 END AS FLG2"
        sqlSt += " from 地単状況F As tb1 "
        sqlSt += " WHERE (tb1.DIV='G' AND tb1.TUKI between '" & Replace(g開始月, "'", "''") & "' AND '" & Replace(g終了月, "'", "''") & "' AND tb1.HCD=" & gHCD & ")"
        sqlSt += "    OR (tb1.DIV='N' AND tb1.NENDO='" & Replace(g年度, "'", "''") & "' AND tb1.HCD=" & gHCD & ")"
        sqlSt += " ORDER BY FLG1,NENDO,TUKI,TCD,HCD,DIV"

        AMST020OT = False
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        Dim sw As New System.IO.StreamWriter(pPATH, False, enc)
        IsOPEN = True
        Try
            OUTCNT = 0
            dr = Database.ExecuteSql2(sqlSt, -1)
            If dr.HasRows Then
                While dr.Read()
                    strOUT = ""
                    If IsDBNull(dr("tb1_NENDO")) Then
                        strOUT += """        """
                    Else
                        strOUT = strOUT & """" & Date.Parse(dr("tb1_NENDO")).ToString("yyyyMMdd") & """"
                    End If
                    If IsDBNull(dr("tb1_TUKI")) Then
                        ' As in AMST010OT, a NULL month is written as eight spaces in quotes.
                        strOUT += ",""        """
                    Else
                        strOUT = strOUT & ",""" & Date.Parse(dr("tb1_TUKI")).ToString("yyyyMMdd") & """"
                    End If
                    strOUT += "," & dr("tb1_TCD")
                    strOUT = strOUT & "," & Val(dr("tb1_HCD")).ToString("000")
                    ' Here DIV is text, so it is quoted when present and left as a bare empty
                    ' field when NULL or empty.
                    If IsDBNull(dr("tb1_DIV")) Then
                        strOUT += ","
                    ElseIf dr("tb1_DIV").Equals("") Then
                        strOUT += ","
                    Else
                        strOUT += ",""" & dr("tb1_DIV") & """"
                    End If
                    ' The five status columns are appended as stored, without quoting or number
                    ' formatting.
                    strOUT += "," & dr("tb1_前処理F")
                    strOUT += "," & dr("tb1_画面F")
                    strOUT += "," & dr("tb1_更新F")
                    strOUT += "," & dr("tb1_印刷F")
                    strOUT += "," & dr("tb1_完了F")
                    sw.WriteLine(TrimTrailingComma(strOUT))
                    OUTCNT += 1
                End While
            End If
            sw.Close()
            IsOPEN = False
            AMST020OT = True
        Catch ex As Exception
            Throw New Exception("AMST020OT " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Close()
            If IsOPEN Then sw.Close()
            ' ファイル削除
            If OUTCNT = 0 And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                CheckCount += OUTCNT
            End If
        End Try
    End Function

End Class

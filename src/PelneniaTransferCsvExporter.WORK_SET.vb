Partial Public Class PelneniaTransferCsvExporter

    ''' <summary>
    ''' ワーク作成
    ''' Empties the work tables before a file is read, so TFPD読込 and AKICNTLIN put the first
    ''' record in row 0 and the read counters start from zero. Nothing is written to the database.
    ''' </summary>
    Public Function WORK_SET() As Boolean

        WORK_SET = False

        Try
            RecordCount = 0
            CheckCount = 0
            OUTCNT = 0

            SortWork = Nothing
            SortWorkDisplay = Nothing
            TfpdData = Nothing
            ALL_WK = Nothing
            GETUC0_AK = Nothing
            GETUC02_AK = Nothing
            GETUC03_AK = Nothing
            GETUC04_AK = Nothing
            GETUC05_AK = Nothing

            WORK_SET = True

        Catch ex As Exception
            Throw New Exception("WORK_SET " & ex.Message, ex)
        End Try

    End Function

End Class

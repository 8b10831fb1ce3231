' Renumbers the SEQ of every 表Ｙ分解F row whose Y306 is non-zero and copies seven values into it from
' the matching 算出表B row. One query joins the two tables and reads the rows in DIV, then NO order,
' and the update is built and run for each row while the reader is still open. For each row, the
' column taken from 算出表B depends on that row's NO. The method returns True once all rows are
' written, and it rethrows any failure with its own name as a prefix.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports System.Math

Partial Public Class ClsKousin更新

    '変表Y更新
    Public Function 変表Y更新() As Boolean
        ' Declared outside the Try so the Finally block can dispose the reader whether or not the
        ' query or an update throws.
        Dim dr As OdbcDataReader = Nothing

        ' This stays False until the loop completes, and every failure path throws instead, so
        ' callers see True or an exception.
        Dim ret As Boolean = False
        Dim sSQL As String = ""

        ' The select list brings the key columns and current Y values of tb1, plus four column
        ' groups of tb2 for the Y columns and three groups for the YS columns. Each group has nine
        ' columns, one for each NO value from 1 to 9, and each column is aliased with a table
        ' prefix so the reader can tell the two sources apart.
        sSQL = "select "
        sSQL &= " tb1.NENDO as tb1_NENDO"
        sSQL &= ",tb1.TCD as tb1_TCD"
        sSQL &= ",tb1.HCD as tb1_HCD"
        sSQL &= ",tb1.DIV as tb1_DIV"
        sSQL &= ",tb1.NO as tb1_NO"
        sSQL &= ",tb1.SEQ as tb1_SEQ"
        sSQL &= ",tb1.Y307 as tb1_Y307"
        sSQL &= ",tb1.Y308 as tb1_Y308"
        sSQL &= ",tb1.Y311 as tb1_Y311"
        sSQL &= ",tb1.Y312 as tb1_Y312"
        sSQL &= ",tb1.YS307 as tb1_YS307"
        sSQL &= ",tb1.YS308 as tb1_YS308"
        sSQL &= ",tb1.YS311 as tb1_YS311"

        sSQL &= ",tb2.T21 as tb2_T21"
        sSQL &= ",tb2.T31 as tb2_T31"
        sSQL &= ",tb2.T41 as tb2_T41"
        sSQL &= ",tb2.T51 as tb2_T51"
        sSQL &= ",tb2.T61 as tb2_T61"
        sSQL &= ",tb2.T71 as tb2_T71"
        sSQL &= ",tb2.T81 as tb2_T81"
        sSQL &= ",tb2.T91 as tb2_T91"
        sSQL &= ",tb2.T101 as tb2_T101"

        sSQL &= ",tb2.T22 as tb2_T22"
        sSQL &= ",tb2.T32 as tb2_T32"
        sSQL &= ",tb2.T42 as tb2_T42"
        sSQL &= ",tb2.T52 as tb2_T52"
        sSQL &= ",tb2.T62 as tb2_T62"
        sSQL &= ",tb2.T72 as tb2_T72"
        sSQL &= ",tb2.T82 as tb2_T82"
        sSQL &= ",tb2.T92 as tb2_T92"
        sSQL &= ",tb2.T102 as tb2_T102"

        sSQL &= ",tb2.T24 as tb2_T24"
        sSQL &= ",tb2.T34 as tb2_T34"
        sSQL &= ",tb2.T44 as tb2_T44"
        sSQL &= ",tb2.T54 as tb2_T54"
        sSQL &= ",tb2.T64 as tb2_T64"
        sSQL &= ",tb2.T74 as tb2_T74"
        sSQL &= ",tb2.T84 as tb2_T84"
        sSQL &= ",tb2.T94 as tb2_T94"
        sSQL &= ",tb2.T104 as tb2_T104"

        sSQL &= ",tb2.T25 as tb2_T25"
        sSQL &= ",tb2.T35 as tb2_T35"
        sSQL &= ",tb2.T45 as tb2_T45"
        sSQL &= ",tb2.T55 as tb2_T55"
        sSQL &= ",tb2.T65 as tb2_T65"
        sSQL &= ",tb2.T75 as tb2_T75"
        sSQL &= ",tb2.T85 as tb2_T85"
        sSQL &= ",tb2.T95 as tb2_T95"
        sSQL &= ",tb2.T105 as tb2_T105"

        sSQL &= ",tb2.T221 as tb2_T221"
        sSQL &= ",tb2.T231 as tb2_T231"
        sSQL &= ",tb2.T241 as tb2_T241"
        sSQL &= ",tb2.T251 as tb2_T251"
        sSQL &= ",tb2.T261 as tb2_T261"
        sSQL &= ",tb2.T271 as tb2_T271"
        sSQL &= ",tb2.T281 as tb2_T281"
        sSQL &= ",tb2.T291 as tb2_T291"
        sSQL &= ",tb2.T301 as tb2_T301"

        sSQL &= ",tb2.T222 as tb2_T222"
        sSQL &= ",tb2.T232 as tb2_T232"
        sSQL &= ",tb2.T242 as tb2_T242"
        sSQL &= ",tb2.T252 as tb2_T252"
        sSQL &= ",tb2.T262 as tb2_T262"
        sSQL &= ",tb2.T272 as tb2_T272"
        sSQL &= ",tb2.T282 as tb2_T282"
        sSQL &= ",tb2.T292 as tb2_T292"
        sSQL &= ",tb2.T302 as tb2_T302"

        sSQL &= ",tb2.T224 as tb2_T224"
        sSQL &= ",tb2.T234 as tb2_T234"
        sSQL &= ",tb2.T244 as tb2_T244"
        sSQL &= ",tb2.T254 as tb2_T254"
        sSQL &= ",tb2.T264 as tb2_T264"
        sSQL &= ",tb2.T274 as tb2_T274"
        sSQL &= ",tb2.T284 as tb2_T284"
        sSQL &= ",tb2.T294 as tb2_T294"
        sSQL &= ",tb2.T304 as tb2_T304"


        sSQL &= " from 表Ｙ分解F as tb1"
        ' The join matches on year, TCD, HCD and DIV but not on NO, so every NO row of a group
        ' reads the same 算出表B row and picks its own column from it.
        sSQL &= " inner join 算出表B as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.DIV =  tb2.DIV"

        sSQL &= " where "
        ' Only rows with a non-zero Y306 are renumbered, so rows with a zero Y306 keep their
        ' existing SEQ and do not count toward the numbering.
        sSQL &= " tb1.Y306<>0 "
        ' This ordering is required by the loop, which numbers SEQ by detecting a change of DIV,
        ' so the rows of each DIV must arrive together and in NO order.
        sSQL &= " order by tb1.DIV , tb1.NO"

        sSQL &= ";"

        Try
            dr = _database.ExecuteSql2(sSQL, -1)

            Dim uSQL As String

            ' These hold the DIV seen on the previous row and the SEQ just given out. If the first
            ' row has DIV 0, the else branch still yields 0+1=1, so the starting values give
            ' correct numbering either way.
            Dim wDIV As Decimal = 0
            Dim wNO As Decimal = 0

            If dr.HasRows Then
                Do While dr.Read()
                    ' A new DIV restarts the count at 1, and the same DIV increments it. For
                    ' example, DIV 3 with NO values 2, 5 and 7 gets SEQ 1, 2 and 3.
                    If wDIV <> dr("tb1_DIV") Then
                        wDIV = dr("tb1_DIV")
                        wNO = 1
                    Else
                        wNO += 1
                    End If

                    ' DIV is rewritten with the value it already holds, so in effect only SEQ and
                    ' the seven Y/YS columns change.
                    uSQL = "UPDATE 表Ｙ分解F SET "
                    uSQL &= " DIV =  " & wDIV
                    uSQL &= ",SEQ =  " & wNO
                    ' Each NO from 1 to 9 selects the column whose leading digits are NO+1, and
                    ' any other NO writes 0. For example, NO 3 takes T41 for Y307, T42 for Y308,
                    ' T44 for Y311 and T45 for Y312.
                    uSQL += ",Y307 =  " & If(dr("tb1_NO") = 1, dr("tb2_T21"),
                                             If(dr("tb1_NO") = 2, dr("tb2_T31"),
                                             If(dr("tb1_NO") = 3, dr("tb2_T41"),
                                             If(dr("tb1_NO") = 4, dr("tb2_T51"),
                                             If(dr("tb1_NO") = 5, dr("tb2_T61"),
                                             If(dr("tb1_NO") = 6, dr("tb2_T71"),
                                             If(dr("tb1_NO") = 7, dr("tb2_T81"),
                                             If(dr("tb1_NO") = 8, dr("tb2_T91"),
                                             If(dr("tb1_NO") = 9, dr("tb2_T101"), 0)))))))))
                    uSQL += ",Y308 =  " & If(dr("tb1_NO") = 1, dr("tb2_T22"),
                                             If(dr("tb1_NO") = 2, dr("tb2_T32"),
                                             If(dr("tb1_NO") = 3, dr("tb2_T42"),
                                             If(dr("tb1_NO") = 4, dr("tb2_T52"),
                                             If(dr("tb1_NO") = 5, dr("tb2_T62"),
                                             If(dr("tb1_NO") = 6, dr("tb2_T72"),
                                             If(dr("tb1_NO") = 7, dr("tb2_T82"),
                                             If(dr("tb1_NO") = 8, dr("tb2_T92"),
                                             If(dr("tb1_NO") = 9, dr("tb2_T102"), 0)))))))))
                    uSQL += ",Y311 =  " & If(dr("tb1_NO") = 1, dr("tb2_T24"),
                                             If(dr("tb1_NO") = 2, dr("tb2_T34"),
                                             If(dr("tb1_NO") = 3, dr("tb2_T44"),
                                             If(dr("tb1_NO") = 4, dr("tb2_T54"),
                                             If(dr("tb1_NO") = 5, dr("tb2_T64"),
                                             If(dr("tb1_NO") = 6, dr("tb2_T74"),
                                             If(dr("tb1_NO") = 7, dr("tb2_T84"),
                                             If(dr("tb1_NO") = 8, dr("tb2_T94"),
                                             If(dr("tb1_NO") = 9, dr("tb2_T104"), 0)))))))))
                    uSQL += ",Y312 =  " & If(dr("tb1_NO") = 1, dr("tb2_T25"),
                                             If(dr("tb1_NO") = 2, dr("tb2_T35"),
                                             If(dr("tb1_NO") = 3, dr("tb2_T45"),
                                             If(dr("tb1_NO") = 4, dr("tb2_T55"),
                                             If(dr("tb1_NO") = 5, dr("tb2_T65"),
                                             If(dr("tb1_NO") = 6, dr("tb2_T75"),
                                             If(dr("tb1_NO") = 7, dr("tb2_T85"),
                                             If(dr("tb1_NO") = 8, dr("tb2_T95"),
                                             If(dr("tb1_NO") = 9, dr("tb2_T105"), 0)))))))))
                    ' The YS columns use the same scheme offset by 20, so the leading digits are
                    ' NO+21. For example, NO 3 takes T241, T242 and T244 for YS307, YS308 and
                    ' YS311.
                    uSQL += ",YS307 =  " & If(dr("tb1_NO") = 1, dr("tb2_T221"),
                                             If(dr("tb1_NO") = 2, dr("tb2_T231"),
                                             If(dr("tb1_NO") = 3, dr("tb2_T241"),
                                             If(dr("tb1_NO") = 4, dr("tb2_T251"),
                                             If(dr("tb1_NO") = 5, dr("tb2_T261"),
                                             If(dr("tb1_NO") = 6, dr("tb2_T271"),
                                             If(dr("tb1_NO") = 7, dr("tb2_T281"),
                                             If(dr("tb1_NO") = 8, dr("tb2_T291"),
                                             If(dr("tb1_NO") = 9, dr("tb2_T301"), 0)))))))))
                    uSQL += ",YS308 =  " & If(dr("tb1_NO") = 1, dr("tb2_T222"),
                                             If(dr("tb1_NO") = 2, dr("tb2_T232"),
                                             If(dr("tb1_NO") = 3, dr("tb2_T242"),
                                             If(dr("tb1_NO") = 4, dr("tb2_T252"),
                                             If(dr("tb1_NO") = 5, dr("tb2_T262"),
                                             If(dr("tb1_NO") = 6, dr("tb2_T272"),
                                             If(dr("tb1_NO") = 7, dr("tb2_T282"),
                                             If(dr("tb1_NO") = 8, dr("tb2_T292"),
                                             If(dr("tb1_NO") = 9, dr("tb2_T302"), 0)))))))))
                    uSQL += ",YS311 =  " & If(dr("tb1_NO") = 1, dr("tb2_T224"),
                                             If(dr("tb1_NO") = 2, dr("tb2_T234"),
                                             If(dr("tb1_NO") = 3, dr("tb2_T244"),
                                             If(dr("tb1_NO") = 4, dr("tb2_T254"),
                                             If(dr("tb1_NO") = 5, dr("tb2_T264"),
                                             If(dr("tb1_NO") = 6, dr("tb2_T274"),
                                             If(dr("tb1_NO") = 7, dr("tb2_T284"),
                                             If(dr("tb1_NO") = 8, dr("tb2_T294"),
                                             If(dr("tb1_NO") = 9, dr("tb2_T304"), 0)))))))))

                    ' The row is identified by year, TCD, HCD, NO and DIV. Only the year is
                    ' quoted, with its apostrophes doubled, while the other keys and all assigned
                    ' values are concatenated as their plain string form.
                    uSQL += " where NENDO = '" & dr("tb1_NENDO").ToString().Replace("'", "''") & " ' and TCD = " & dr("tb1_TCD") & " and HCD = " & dr("tb1_HCD") & " and NO = " & dr("tb1_NO") & " and DIV = " & dr("tb1_DIV") & ";"
                    ' Each update is issued on its own as its row is read, so the rows written
                    ' before a failing update remain applied when the exception propagates.
                    _database.ExecuteSql(uSQL, -1)
                Loop
            End If

            ret = True

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message is prefixed
            ' with the method name.
            Throw New Exception("変表Y更新 " & ex.Message, ex)
        Finally
            ' The reader is disposed here on both success and failure, and the check guards the
            ' case where ExecuteSql2 threw before a reader was assigned.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return ret

    End Function

End Class

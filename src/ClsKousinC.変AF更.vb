' Recalculates the derived amounts of 様式AF rows for the current fiscal year and prefecture and
' writes them back, either for one insurer or for every insurer whose master row is selected. Each
' row is read, its two blocks of amounts are subtotalled, and the block with the smaller total is
' copied into the result columns. A lookup from 様式X1 and 様式AFTBL01 yields a capped extra amount,
' and a weighted annual figure (3/12 of the first block, 9/12 of the second) is written to A051.
' One UPDATE keyed by PKSEQ is issued per row while the reader is still being read.
Imports System.Data.Odbc

Partial Public Class ClsKousinC

    '【クラスのメンバー】

#Region "変AF更  : 様式AF過誤・変更入力"
    ''' <summary>
    ''' 様式AFのレコードを変更します
    ''' </summary>
    Public Function 変AF更(ByVal gikbn1 As Integer) As Boolean
        Dim drS As OdbcDataReader = Nothing
        ' Set to True only after every row has been processed; a failure throws instead, so the
        ' function never returns False.
        Dim flag As Boolean = False

        Dim strsql As String

        ' Looked-up table amount; it stays 0 when A102 is not positive.
        Dim iに半 As Decimal '内本体月額（半期分）
        ' The smaller of the table amount and A102 in thousands; it is added to A051.
        Dim iそれ以外 As Decimal 'それ以外の額

        '２段組の取り扱い
        Dim A001_1 As Decimal
        Dim A002_1 As Decimal
        Dim A003_1 As Decimal
        Dim A004_1 As Decimal
        Dim A005_1 As Decimal
        Dim A007_1 As Decimal
        Dim A008_1 As Decimal
        Dim A009_1 As Decimal
        Dim A011_1 As Decimal
        Dim A012_1 As Decimal
        Dim A013_1 As Decimal
        Dim A014_1 As Decimal
        Dim A015_1 As Decimal
        Dim A016_1 As Decimal
        Dim A017_1 As Decimal
        Dim A018_1 As Decimal
        Dim A019_1 As Decimal
        Dim A020_1 As Decimal
        Dim A021_1 As Decimal
        Dim A025_1 As Decimal
        '２段組の取り扱い
        Dim A001_2 As Decimal
        Dim A002_2 As Decimal
        Dim A003_2 As Decimal
        Dim A004_2 As Decimal
        Dim A005_2 As Decimal
        Dim A007_2 As Decimal
        Dim A008_2 As Decimal
        Dim A009_2 As Decimal
        Dim A011_2 As Decimal
        Dim A012_2 As Decimal
        Dim A013_2 As Decimal
        Dim A014_2 As Decimal
        Dim A015_2 As Decimal
        Dim A016_2 As Decimal
        Dim A017_2 As Decimal
        Dim A018_2 As Decimal
        Dim A019_2 As Decimal
        Dim A020_2 As Decimal
        Dim A021_2 As Decimal
        Dim A025_2 As Decimal
        '２段組の取り扱い
        Dim A001_12 As Decimal
        Dim A002_12 As Decimal

        '合計の小さい方の組
        Dim A041_1 As Decimal
        Dim A042_1 As Decimal
        Dim A043_1 As Decimal
        Dim A044_1 As Decimal
        Dim A045_1 As Decimal
        Dim A046_1 As Decimal
        Dim A047_1 As Decimal
        Dim A048_1 As Decimal
        Dim A049_1 As Decimal
        Dim A050_1 As Decimal
        '合計の小さい方の組
        Dim A091_2 As Decimal
        Dim A092_2 As Decimal
        Dim A093_2 As Decimal
        Dim A094_2 As Decimal
        Dim A095_2 As Decimal
        Dim A096_2 As Decimal
        Dim A097_2 As Decimal
        Dim A098_2 As Decimal
        Dim A099_2 As Decimal
        Dim A100_2 As Decimal

        Dim A102_1 As Decimal

        Dim dNENDO As Date
        Dim dTCD, dHCD As Decimal
        Dim iTBL01 As Decimal

        strsql = "select "
        strsql = strsql & " tb1.PKSEQ as tb1_PKSEQ"
        strsql = strsql & ",tb1.年度 as tb1_年度"
        strsql = strsql & ",tb1.都道府県番号 as tb1_都道府県番号"
        strsql = strsql & ",tb1.保険者番号 as tb1_保険者番号"
        strsql = strsql & ",tb1.A001 as tb1_A001"
        strsql = strsql & ",tb1.A002 as tb1_A002"
        strsql = strsql & ",tb1.A021 as tb1_A021"
        strsql = strsql & ",tb1.入力フラグ2 as tb1_入力フラグ2"
        strsql = strsql & ",tb1.A022 as tb1_A022"
        strsql = strsql & ",tb1.A023 as tb1_A023"
        strsql = strsql & ",tb1.A024 as tb1_A024"
        strsql = strsql & ",tb1.A025 as tb1_A025"
        strsql = strsql & ",tb1.A026 as tb1_A026"
        strsql = strsql & ",tb1.A027 as tb1_A027"
        strsql = strsql & ",tb1.A029 as tb1_A029"
        strsql = strsql & ",tb1.A030 as tb1_A030"
        strsql = strsql & ",tb1.A028 as tb1_A028"
        strsql = strsql & ",tb1.A031 as tb1_A031"
        strsql = strsql & ",tb1.A032 as tb1_A032"
        strsql = strsql & ",tb1.A033 as tb1_A033"
        strsql = strsql & ",tb1.A034 as tb1_A034"
        strsql = strsql & ",tb1.A035 as tb1_A035"
        strsql = strsql & ",tb1.A036 as tb1_A036"
        strsql = strsql & ",tb1.A037 as tb1_A037"
        strsql = strsql & ",tb1.A039 as tb1_A039"
        strsql = strsql & ",tb1.A040 as tb1_A040"
        strsql = strsql & ",tb1.A038 as tb1_A038"
        strsql = strsql & ",tb1.A041 as tb1_A041"
        strsql = strsql & ",tb1.A042 as tb1_A042"
        strsql = strsql & ",tb1.A043 as tb1_A043"
        strsql = strsql & ",tb1.A044 as tb1_A044"
        strsql = strsql & ",tb1.A045 as tb1_A045"
        strsql = strsql & ",tb1.A046 as tb1_A046"
        strsql = strsql & ",tb1.A047 as tb1_A047"
        strsql = strsql & ",tb1.A049 as tb1_A049"
        strsql = strsql & ",tb1.A050 as tb1_A050"
        strsql = strsql & ",tb1.A048 as tb1_A048"
        strsql = strsql & ",tb1.A071 as tb1_A071"
        strsql = strsql & ",tb1.A072 as tb1_A072"
        strsql = strsql & ",tb1.A073 as tb1_A073"
        strsql = strsql & ",tb1.A074 as tb1_A074"
        strsql = strsql & ",tb1.A075 as tb1_A075"
        strsql = strsql & ",tb1.A076 as tb1_A076"
        strsql = strsql & ",tb1.A077 as tb1_A077"
        strsql = strsql & ",tb1.A079 as tb1_A079"
        strsql = strsql & ",tb1.A080 as tb1_A080"
        strsql = strsql & ",tb1.A078 as tb1_A078"
        strsql = strsql & ",tb1.A081 as tb1_A081"
        strsql = strsql & ",tb1.A082 as tb1_A082"
        strsql = strsql & ",tb1.A083 as tb1_A083"
        strsql = strsql & ",tb1.A084 as tb1_A084"
        strsql = strsql & ",tb1.A085 as tb1_A085"
        strsql = strsql & ",tb1.A086 as tb1_A086"
        strsql = strsql & ",tb1.A087 as tb1_A087"
        strsql = strsql & ",tb1.A089 as tb1_A089"
        strsql = strsql & ",tb1.A090 as tb1_A090"
        strsql = strsql & ",tb1.A088 as tb1_A088"
        strsql = strsql & ",tb1.A091 as tb1_A091"
        strsql = strsql & ",tb1.A092 as tb1_A092"
        strsql = strsql & ",tb1.A093 as tb1_A093"
        strsql = strsql & ",tb1.A094 as tb1_A094"
        strsql = strsql & ",tb1.A095 as tb1_A095"
        strsql = strsql & ",tb1.A096 as tb1_A096"
        strsql = strsql & ",tb1.A097 as tb1_A097"
        strsql = strsql & ",tb1.A099 as tb1_A099"
        strsql = strsql & ",tb1.A100 as tb1_A100"
        strsql = strsql & ",tb1.A098 as tb1_A098"
        strsql = strsql & ",tb1.A101 as tb1_A101"
        strsql = strsql & ",tb1.A102 as tb1_A102"
        strsql = strsql & ",tb1.A103 as tb1_A103"
        strsql = strsql & ",tb1.A104 as tb1_A104"
        strsql = strsql & ",tb1.A051 as tb1_A051"
        strsql = strsql & ",tb1.入力フラグ as tb1_入力フラグ"
        strsql = strsql & ",tb1.省令8条 as tb1_省令8条"
        strsql = strsql & " from 様式AF as tb1"
        ' gikbn1 is embedded as a literal: 0 restricts to InsurerNumber, 1 takes every insurer
        ' whose 保険者マスタ SEL is 1, and any other value matches no row, so the method then returns
        ' True without changing anything.
        strsql = strsql & "  where tb1.年度 =  '" & FiscalYear & "' " _
                                             & " and  tb1.都道府県番号 =  " & PrefectureNumber.ToString & " " _
                                            & " and  (( " & gikbn1.ToString & " = 0  and  tb1.保険者番号 =  " & InsurerNumber.ToString & ")  " _
                                              & "or  ( " & gikbn1.ToString & "= 1  and   (select SEL from 保険者マスタ where  TCD = tb1.都道府県番号  and  HCD = tb1.保険者番号)  = 1)) "

        Try
            ' Every value read below goes into a Decimal, so a NULL in any used column makes the
            ' conversion throw, and the Catch block reports it.
            drS = _database.ExecuteSql2(strsql) 'SELECTを実行

            If drS.HasRows() Then '返された行があれば
                While drS.Read
                    dNENDO = drS("tb1_年度")
                    dTCD = drS("tb1_都道府県番号")
                    dHCD = drS("tb1_保険者番号")

                    '２段組の取り扱い　ここから

                    A001_1 = drS("tb1_A001")
                    A002_1 = drS("tb1_A002")
                    ' A021 and A022, not A001/A002, are the first two items of the left-hand
                    ' group; these are what feed the comparison and the UPDATE.
                    A001_12 = drS("tb1_A021")
                    A002_12 = drS("tb1_A022")
                    A003_1 = drS("tb1_A023")
                    A004_1 = drS("tb1_A026")
                    A007_1 = drS("tb1_A029")
                    A008_1 = drS("tb1_A030")
                    A011_1 = drS("tb1_A024")
                    A012_1 = drS("tb1_A027")

                    ' Subtotals of the first block's left-hand group; they are written back as
                    ' A025 (A023+A024) and A028 (A026+A027+A029+A030).
                    A005_1 = A003_1 + A011_1
                    A009_1 = A004_1 + A012_1 + A007_1 + A008_1

                    A013_1 = drS("tb1_A031")
                    A014_1 = drS("tb1_A032")
                    A015_1 = drS("tb1_A033")
                    A016_1 = drS("tb1_A034")
                    A017_1 = drS("tb1_A036")
                    A018_1 = drS("tb1_A037")
                    A019_1 = drS("tb1_A039")
                    A020_1 = drS("tb1_A040")

                    ' Right-hand subtotals; they are written as A035 (A033+A034) and A038
                    ' (A036+A037+A039+A040), so the stored A035/A038 values are never read.
                    A021_1 = A015_1 + A016_1
                    A025_1 = A017_1 + A018_1 + A019_1 + A020_1

                    ' The second block uses the same layout 50 columns higher (A071–A090), with
                    ' its totals going to A075, A078, A085 and A088.
                    A001_2 = drS("tb1_A071")
                    A002_2 = drS("tb1_A072")
                    A003_2 = drS("tb1_A073")
                    A004_2 = drS("tb1_A076")
                    A007_2 = drS("tb1_A079")
                    A008_2 = drS("tb1_A080")
                    A011_2 = drS("tb1_A074")
                    A012_2 = drS("tb1_A077")

                    A005_2 = A003_2 + A011_2
                    A009_2 = A004_2 + A012_2 + A007_2 + A008_2

                    A013_2 = drS("tb1_A081")
                    A014_2 = drS("tb1_A082")
                    A015_2 = drS("tb1_A083")
                    A016_2 = drS("tb1_A084")
                    A017_2 = drS("tb1_A086")
                    A018_2 = drS("tb1_A087")
                    A019_2 = drS("tb1_A089")
                    A020_2 = drS("tb1_A090")

                    A021_2 = A015_2 + A016_2
                    A025_2 = A017_2 + A018_2 + A019_2 + A020_2

                    '並べ替え
                    If (A001_12 + A002_12 + A005_1 + A009_1) > (A013_1 + A014_1 + A021_1 + A025_1) Then
                        ' The left total (A021+A022+A025+A028) is larger, so the right group from
                        ' A031–A040 is the smaller one and is copied to A041–A050. Example: left
                        ' 500 and right 400 copies the right group.
                        A041_1 = A013_1
                        A042_1 = A014_1
                        A043_1 = A015_1
                        A044_1 = A016_1
                        A046_1 = A017_1
                        A047_1 = A018_1
                        A049_1 = A019_1
                        A050_1 = A020_1
                    Else
                        ' The left group is copied when its total is smaller or equal; a tie of
                        ' 400 to 400 keeps the left group.
                        A041_1 = A001_12
                        A042_1 = A002_12
                        A043_1 = A003_1
                        A044_1 = A011_1
                        A046_1 = A004_1
                        A047_1 = A012_1
                        A049_1 = A007_1
                        A050_1 = A008_1
                    End If
                    ' The two totals are rebuilt from the copied components rather than copied, so
                    ' A045 and A048 always match the chosen group.
                    A045_1 = A043_1 + A044_1
                    A048_1 = A046_1 + A047_1 + A049_1 + A050_1

                    ' The same choice for the second block, into A091–A100.
                    If (A001_2 + A002_2 + A005_2 + A009_2) > (A013_2 + A014_2 + A021_2 + A025_2) Then
                        A091_2 = A013_2
                        A092_2 = A014_2
                        A093_2 = A015_2
                        A094_2 = A016_2
                        A096_2 = A017_2
                        A097_2 = A018_2
                        A099_2 = A019_2
                        A100_2 = A020_2
                    Else
                        A091_2 = A001_2
                        A092_2 = A002_2
                        A093_2 = A003_2
                        A094_2 = A011_2
                        A096_2 = A004_2
                        A097_2 = A012_2
                        A099_2 = A007_2
                        A100_2 = A008_2
                    End If
                    A095_2 = A093_2 + A094_2
                    A098_2 = A096_2 + A097_2 + A099_2 + A100_2

                    '(２段組の取り扱い　ここまで) 

                    iTBL01 = Refer2("様式X1", "X024", _
                    "年度 = '" & dNENDO & "'" & _
                    " And 都道府県番号 = " & dTCD & _
                    " And 保険者番号 = " & dHCD, "")

                    ' A102 chooses whether the half-period table is consulted; the X024 value
                    ' found above is stored as A101 regardless.
                    A102_1 = drS("tb1_A102")

                    If A102_1 > 0 Then
                        ' Picks the TBL01 amount from the 様式AFTBL01 row for this year whose SH–EH
                        ' range contains the X024 value.
                        iに半 = Refer2("様式AFTBL01", "TBL01", _
                        iTBL01 & " >= SH And " & iTBL01 & " <= EH And NENDO = '" & dNENDO & "'", "")
                        '半期用

                    Else
                        iに半 = 0
                    End If

                    ' iそれ以外 becomes min(A102/1000 rounded, iに半). Example: A102 = 250000 gives 250;
                    ' with iに半 = 180 the result is 180, with 300 it is 250. A102 = 0 gives 0, and
                    ' a negative A102 passes its rounded negative value through.
                    If _commonHelper.Round(A102_1 / 1000, 0, enmRoundType.ROUND_OFF) >= iに半 Then
                        iそれ以外 = iに半
                    Else
                        iそれ以外 = _commonHelper.Round(A102_1 / 1000, 0, enmRoundType.ROUND_OFF)
                    End If

                    ' Every recomputed column is rewritten, including those unchanged from the
                    ' read, so the stored subtotals and chosen groups stay consistent with their
                    ' components.
                    strsql = "UPDATE 様式AF SET "
                    strsql = strsql & " A021 =  " & A001_12
                    strsql = strsql & ",A022 =  " & A002_12
                    strsql = strsql & ",A023 =  " & A003_1
                    strsql = strsql & ",A024 =  " & A011_1
                    strsql = strsql & ",A025 =  " & A005_1
                    strsql = strsql & ",A026 =  " & A004_1
                    strsql = strsql & ",A027 =  " & A012_1
                    strsql = strsql & ",A029 =  " & A007_1
                    strsql = strsql & ",A030 =  " & A008_1
                    strsql = strsql & ",A028 =  " & A009_1

                    strsql = strsql & ",A035 =  " & A021_1
                    strsql = strsql & ",A038 =  " & A025_1
                    strsql = strsql & ",A041 =  " & A041_1
                    strsql = strsql & ",A042 =  " & A042_1
                    strsql = strsql & ",A043 =  " & A043_1
                    strsql = strsql & ",A044 =  " & A044_1
                    strsql = strsql & ",A045 =  " & A045_1
                    strsql = strsql & ",A046 =  " & A046_1
                    strsql = strsql & ",A047 =  " & A047_1
                    strsql = strsql & ",A049 =  " & A049_1
                    strsql = strsql & ",A050 =  " & A050_1
                    strsql = strsql & ",A048 =  " & A048_1

                    strsql = strsql & ",A071 =  " & A001_2
                    strsql = strsql & ",A072 =  " & A002_2
                    strsql = strsql & ",A073 =  " & A003_2
                    strsql = strsql & ",A074 =  " & A011_2
                    strsql = strsql & ",A075 =  " & A005_2
                    strsql = strsql & ",A076 =  " & A004_2
                    strsql = strsql & ",A077 =  " & A012_2
                    strsql = strsql & ",A079 =  " & A007_2
                    strsql = strsql & ",A080 =  " & A008_2
                    strsql = strsql & ",A078 =  " & A009_2

                    strsql = strsql & ",A085 =  " & A021_2
                    strsql = strsql & ",A088 =  " & A025_2

                    strsql = strsql & ",A091 =  " & A091_2
                    strsql = strsql & ",A092 =  " & A092_2
                    strsql = strsql & ",A093 =  " & A093_2
                    strsql = strsql & ",A094 =  " & A094_2
                    strsql = strsql & ",A095 =  " & A095_2
                    strsql = strsql & ",A096 =  " & A096_2
                    strsql = strsql & ",A097 =  " & A097_2
                    strsql = strsql & ",A099 =  " & A099_2
                    strsql = strsql & ",A100 =  " & A100_2
                    strsql = strsql & ",A098 =  " & A098_2

                    ' When 入力フラグ is 1, A051 keeps its stored value; otherwise it is recalculated.
                    If drS("tb1_入力フラグ") <> 1 Then
                        ' The first block's chosen total is weighted 3/12 and the second's 9/12,
                        ' converted to thousands, rounded, and then iそれ以外 is added. Example:
                        ' 1,200,000 and 2,400,000 give 300,000 + 1,800,000 = 2,100,000, which
                        ' becomes 2100 plus iそれ以外.
                        strsql = strsql & ",A051 =  " & _commonHelper.Round(
                    (((A041_1 + A042_1 + A045_1 + A048_1) * 3 / 12) +
                    ((A091_2 + A092_2 + A095_2 + A098_2) * 9 / 12)) / 1000, 0, enmRoundType.ROUND_OFF) + iそれ以外
                    Else
                        strsql = strsql & ",A051 =  " & drS("tb1_A051")
                    End If


                    ' The lookup inputs and the capped amount are stored as A101, A103 and A104
                    ' alongside the result they produced.
                    strsql = strsql & ",A101 =  " & iTBL01
                    strsql = strsql & ",A103 =  " & iに半
                    strsql = strsql & ",A104 =  " & iそれ以外

                    ' The 変更 text from 算定省令 for this year, prefecture and insurer is embedded as a
                    ' quoted literal; doubling single quotes keeps an apostrophe in the text from
                    ' ending the literal.
                    strsql = strsql & ",省令8条 =  '" & Replace(Refer("算定省令", "変更", _
                    "NENDO = '" & dNENDO & "'" & _
                    " And TCD = " & dTCD & _
                    " And HCD = " & dHCD, ""), "'", "''") & "'"


                    ' PKSEQ identifies exactly the row just read, so each UPDATE touches one
                    ' record.
                    strsql = strsql & " where PKSEQ = " & drS("tb1_PKSEQ") & ";"

                    ' Runs inside the read loop, so each row is written before the next one is
                    ' fetched; rows already written keep their changes if a later row throws.
                    _database.ExecuteSql(strsql)


                End While

            End If
            ' Also reached when the query returns no rows, so "nothing to update" counts as
            ' success.
            flag = True

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException for callers.
            Throw New Exception("変AF更 " & ex.Message, ex)

        Finally
            ' The reader is disposed on success and on failure alike; it stays Nothing only if
            ' ExecuteSql2 itself threw.
            If drS IsNot Nothing Then
                drS.Dispose()
            End If

        End Try

        ' Only True can reach here, because every failure path rethrows.
        Return flag

    End Function
#End Region

End Class

' Recalculates the subtotal and total columns of rows in table JISY07001 for the current fiscal
' year and prefecture, then writes them back into the same table. One SELECT picks the rows, and
' each row is rewritten by its own UPDATE keyed on PKSEQ while the reader is still advancing.
' J1021/J1031 and J2021/J2031 come from Refer2 expressions over JISY092 and JISY0922 for the same
' NENDO, TCD and HCD. J1201/J1205 and J2201/J2205 are sums of item columns already in the row. The
' totals J1211, J1215, J2211 and J2215 combine both sources, so both must be computed first.
' FiscalYear, PrefectureNumber, InsurerNumber and _database are class state and must be set before
' the call.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Math
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Partial Public Class ClsKousinJ : Inherits Cls_table


#Region "事業計画書:収支予算書 更新処理"

    '---------------------------------------------------------------------------
    'メソッド名 :J06003更51
    '機能       :第２号様式更新　処理
    '戻り値     :True:成功 False:失敗
    '機能説明   :データの更新を行う
    '---------------------------------------------------------------------------
    Public Function J06003更51(ByVal gikbn1 As Integer) As Boolean

        ' Set to True only after the loop has finished without error; because the Catch rethrows,
        ' the caller in practice either gets True or an exception, never False.
        Dim retchk As Boolean = False
        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 got as far as
        ' returning a reader before something failed.
        Dim idr As Odbc.OdbcDataReader = Nothing
        'SQL文
        Dim mySQL As String = ""

        'KEYデータの取得
        mySQL = "select "
        ' Every column is aliased with a tb1_ prefix, and the reads below look columns up by these
        ' alias strings, so a column renamed here must also be renamed in every idr("tb1_...")
        ' lookup or the lookup fails at run time.
        mySQL += " tb1.PKSEQ as tb1_PKSEQ"
        mySQL += ",tb1.NENDO as tb1_NENDO"
        mySQL += ",tb1.TUKI as tb1_TUKI"
        mySQL += ",tb1.TCD as tb1_TCD"
        mySQL += ",tb1.HCD as tb1_HCD"
        mySQL += ",tb1.DIV as tb1_DIV"
        mySQL += ",tb1.CHKKEY as tb1_CHKKEY"
        mySQL += ",tb1.J1021 as tb1_J1021"
        mySQL += ",tb1.J1031 as tb1_J1031"
        ' The J1001xx, J1041xx and J1045xx groups each run from 01 to 15, and the J2 groups below
        ' run only from 01 to 09; the sums further down rely on exactly these ranges.
        mySQL += ",tb1.J100101 as tb1_J100101"
        mySQL += ",tb1.J100102 as tb1_J100102"
        mySQL += ",tb1.J100103 as tb1_J100103"
        mySQL += ",tb1.J100104 as tb1_J100104"
        mySQL += ",tb1.J100105 as tb1_J100105"
        mySQL += ",tb1.J100106 as tb1_J100106"
        mySQL += ",tb1.J100107 as tb1_J100107"
        mySQL += ",tb1.J100108 as tb1_J100108"
        mySQL += ",tb1.J100109 as tb1_J100109"
        mySQL += ",tb1.J100110 as tb1_J100110"
        mySQL += ",tb1.J100111 as tb1_J100111"
        mySQL += ",tb1.J100112 as tb1_J100112"
        mySQL += ",tb1.J100113 as tb1_J100113"
        mySQL += ",tb1.J100114 as tb1_J100114"
        mySQL += ",tb1.J100115 as tb1_J100115"
        mySQL += ",tb1.J100201 as tb1_J100201"
        mySQL += ",tb1.J100202 as tb1_J100202"
        mySQL += ",tb1.J100203 as tb1_J100203"
        mySQL += ",tb1.J100204 as tb1_J100204"
        mySQL += ",tb1.J100205 as tb1_J100205"
        mySQL += ",tb1.J100206 as tb1_J100206"
        mySQL += ",tb1.J100207 as tb1_J100207"
        mySQL += ",tb1.J100208 as tb1_J100208"
        mySQL += ",tb1.J100209 as tb1_J100209"
        mySQL += ",tb1.J100210 as tb1_J100210"
        mySQL += ",tb1.J100211 as tb1_J100211"
        mySQL += ",tb1.J100212 as tb1_J100212"
        mySQL += ",tb1.J100213 as tb1_J100213"
        mySQL += ",tb1.J100214 as tb1_J100214"
        mySQL += ",tb1.J100215 as tb1_J100215"
        mySQL += ",tb1.J100301 as tb1_J100301"
        mySQL += ",tb1.J100302 as tb1_J100302"
        mySQL += ",tb1.J100303 as tb1_J100303"
        mySQL += ",tb1.J100304 as tb1_J100304"
        mySQL += ",tb1.J100305 as tb1_J100305"
        mySQL += ",tb1.J100306 as tb1_J100306"
        mySQL += ",tb1.J100307 as tb1_J100307"
        mySQL += ",tb1.J100308 as tb1_J100308"
        mySQL += ",tb1.J100309 as tb1_J100309"
        mySQL += ",tb1.J100310 as tb1_J100310"
        mySQL += ",tb1.J100311 as tb1_J100311"
        mySQL += ",tb1.J100312 as tb1_J100312"
        mySQL += ",tb1.J100313 as tb1_J100313"
        mySQL += ",tb1.J100314 as tb1_J100314"
        mySQL += ",tb1.J100315 as tb1_J100315"
        mySQL += ",tb1.J100401 as tb1_J100401"
        mySQL += ",tb1.J100402 as tb1_J100402"
        mySQL += ",tb1.J100403 as tb1_J100403"
        mySQL += ",tb1.J100404 as tb1_J100404"
        mySQL += ",tb1.J100405 as tb1_J100405"
        mySQL += ",tb1.J100406 as tb1_J100406"
        mySQL += ",tb1.J100407 as tb1_J100407"
        mySQL += ",tb1.J100408 as tb1_J100408"
        mySQL += ",tb1.J100409 as tb1_J100409"
        mySQL += ",tb1.J100410 as tb1_J100410"
        mySQL += ",tb1.J100411 as tb1_J100411"
        mySQL += ",tb1.J100412 as tb1_J100412"
        mySQL += ",tb1.J100413 as tb1_J100413"
        mySQL += ",tb1.J100414 as tb1_J100414"
        mySQL += ",tb1.J100415 as tb1_J100415"
        mySQL += ",tb1.J104001 as tb1_J104001"
        mySQL += ",tb1.J104002 as tb1_J104002"
        mySQL += ",tb1.J104003 as tb1_J104003"
        mySQL += ",tb1.J104004 as tb1_J104004"
        mySQL += ",tb1.J104005 as tb1_J104005"
        mySQL += ",tb1.J104006 as tb1_J104006"
        mySQL += ",tb1.J104007 as tb1_J104007"
        mySQL += ",tb1.J104008 as tb1_J104008"
        mySQL += ",tb1.J104009 as tb1_J104009"
        mySQL += ",tb1.J104010 as tb1_J104010"
        mySQL += ",tb1.J104011 as tb1_J104011"
        mySQL += ",tb1.J104012 as tb1_J104012"
        mySQL += ",tb1.J104013 as tb1_J104013"
        mySQL += ",tb1.J104014 as tb1_J104014"
        mySQL += ",tb1.J104015 as tb1_J104015"
        mySQL += ",tb1.J104101 as tb1_J104101"
        mySQL += ",tb1.J104102 as tb1_J104102"
        mySQL += ",tb1.J104103 as tb1_J104103"
        mySQL += ",tb1.J104104 as tb1_J104104"
        mySQL += ",tb1.J104105 as tb1_J104105"
        mySQL += ",tb1.J104106 as tb1_J104106"
        mySQL += ",tb1.J104107 as tb1_J104107"
        mySQL += ",tb1.J104108 as tb1_J104108"
        mySQL += ",tb1.J104109 as tb1_J104109"
        mySQL += ",tb1.J104110 as tb1_J104110"
        mySQL += ",tb1.J104111 as tb1_J104111"
        mySQL += ",tb1.J104112 as tb1_J104112"
        mySQL += ",tb1.J104113 as tb1_J104113"
        mySQL += ",tb1.J104114 as tb1_J104114"
        mySQL += ",tb1.J104115 as tb1_J104115"
        mySQL += ",tb1.J104401 as tb1_J104401"
        mySQL += ",tb1.J104402 as tb1_J104402"
        mySQL += ",tb1.J104403 as tb1_J104403"
        mySQL += ",tb1.J104404 as tb1_J104404"
        mySQL += ",tb1.J104405 as tb1_J104405"
        mySQL += ",tb1.J104406 as tb1_J104406"
        mySQL += ",tb1.J104407 as tb1_J104407"
        mySQL += ",tb1.J104408 as tb1_J104408"
        mySQL += ",tb1.J104409 as tb1_J104409"
        mySQL += ",tb1.J104410 as tb1_J104410"
        mySQL += ",tb1.J104411 as tb1_J104411"
        mySQL += ",tb1.J104412 as tb1_J104412"
        mySQL += ",tb1.J104413 as tb1_J104413"
        mySQL += ",tb1.J104414 as tb1_J104414"
        mySQL += ",tb1.J104415 as tb1_J104415"

        mySQL += ",tb1.J104501 as tb1_J104501"
        mySQL += ",tb1.J104502 as tb1_J104502"
        mySQL += ",tb1.J104503 as tb1_J104503"
        mySQL += ",tb1.J104504 as tb1_J104504"
        mySQL += ",tb1.J104505 as tb1_J104505"
        mySQL += ",tb1.J104506 as tb1_J104506"
        mySQL += ",tb1.J104507 as tb1_J104507"
        mySQL += ",tb1.J104508 as tb1_J104508"
        mySQL += ",tb1.J104509 as tb1_J104509"
        mySQL += ",tb1.J104510 as tb1_J104510"
        mySQL += ",tb1.J104511 as tb1_J104511"
        mySQL += ",tb1.J104512 as tb1_J104512"
        mySQL += ",tb1.J104513 as tb1_J104513"
        mySQL += ",tb1.J104514 as tb1_J104514"
        mySQL += ",tb1.J104515 as tb1_J104515"

        ' The current stored totals are selected as well, but the loop recomputes each of them
        ' from scratch instead of adjusting the stored value.
        mySQL += ",tb1.J1201 as tb1_J1201"
        mySQL += ",tb1.J1205 as tb1_J1205"
        mySQL += ",tb1.J1211 as tb1_J1211"
        mySQL += ",tb1.J1215 as tb1_J1215"
        ' The J2 columns mirror the J1 section above, with nine item columns per group instead of
        ' fifteen and JISY0922 in place of JISY092 as the Refer2 source.
        mySQL += ",tb1.J2021 as tb1_J2021"
        mySQL += ",tb1.J2031 as tb1_J2031"
        mySQL += ",tb1.J200101 as tb1_J200101"
        mySQL += ",tb1.J200102 as tb1_J200102"
        mySQL += ",tb1.J200103 as tb1_J200103"
        mySQL += ",tb1.J200104 as tb1_J200104"
        mySQL += ",tb1.J200105 as tb1_J200105"
        mySQL += ",tb1.J200106 as tb1_J200106"
        mySQL += ",tb1.J200107 as tb1_J200107"
        mySQL += ",tb1.J200108 as tb1_J200108"
        mySQL += ",tb1.J200109 as tb1_J200109"
        mySQL += ",tb1.J200201 as tb1_J200201"
        mySQL += ",tb1.J200202 as tb1_J200202"
        mySQL += ",tb1.J200203 as tb1_J200203"
        mySQL += ",tb1.J200204 as tb1_J200204"
        mySQL += ",tb1.J200205 as tb1_J200205"
        mySQL += ",tb1.J200206 as tb1_J200206"
        mySQL += ",tb1.J200207 as tb1_J200207"
        mySQL += ",tb1.J200208 as tb1_J200208"
        mySQL += ",tb1.J200209 as tb1_J200209"
        mySQL += ",tb1.J200301 as tb1_J200301"
        mySQL += ",tb1.J200302 as tb1_J200302"
        mySQL += ",tb1.J200303 as tb1_J200303"
        mySQL += ",tb1.J200304 as tb1_J200304"
        mySQL += ",tb1.J200305 as tb1_J200305"
        mySQL += ",tb1.J200306 as tb1_J200306"
        mySQL += ",tb1.J200307 as tb1_J200307"
        mySQL += ",tb1.J200308 as tb1_J200308"
        mySQL += ",tb1.J200309 as tb1_J200309"
        mySQL += ",tb1.J200401 as tb1_J200401"
        mySQL += ",tb1.J200402 as tb1_J200402"
        mySQL += ",tb1.J200403 as tb1_J200403"
        mySQL += ",tb1.J200404 as tb1_J200404"
        mySQL += ",tb1.J200405 as tb1_J200405"
        mySQL += ",tb1.J200406 as tb1_J200406"
        mySQL += ",tb1.J200407 as tb1_J200407"
        mySQL += ",tb1.J200408 as tb1_J200408"
        mySQL += ",tb1.J200409 as tb1_J200409"
        mySQL += ",tb1.J204001 as tb1_J204001"
        mySQL += ",tb1.J204002 as tb1_J204002"
        mySQL += ",tb1.J204003 as tb1_J204003"
        mySQL += ",tb1.J204004 as tb1_J204004"
        mySQL += ",tb1.J204005 as tb1_J204005"
        mySQL += ",tb1.J204006 as tb1_J204006"
        mySQL += ",tb1.J204007 as tb1_J204007"
        mySQL += ",tb1.J204008 as tb1_J204008"
        mySQL += ",tb1.J204009 as tb1_J204009"
        mySQL += ",tb1.J204101 as tb1_J204101"
        mySQL += ",tb1.J204102 as tb1_J204102"
        mySQL += ",tb1.J204103 as tb1_J204103"
        mySQL += ",tb1.J204104 as tb1_J204104"
        mySQL += ",tb1.J204105 as tb1_J204105"
        mySQL += ",tb1.J204106 as tb1_J204106"
        mySQL += ",tb1.J204107 as tb1_J204107"
        mySQL += ",tb1.J204108 as tb1_J204108"
        mySQL += ",tb1.J204109 as tb1_J204109"
        mySQL += ",tb1.J204401 as tb1_J204401"
        mySQL += ",tb1.J204402 as tb1_J204402"
        mySQL += ",tb1.J204403 as tb1_J204403"
        mySQL += ",tb1.J204404 as tb1_J204404"
        mySQL += ",tb1.J204405 as tb1_J204405"
        mySQL += ",tb1.J204406 as tb1_J204406"
        mySQL += ",tb1.J204407 as tb1_J204407"
        mySQL += ",tb1.J204408 as tb1_J204408"
        mySQL += ",tb1.J204409 as tb1_J204409"
        mySQL += ",tb1.J204501 as tb1_J204501"
        mySQL += ",tb1.J204502 as tb1_J204502"
        mySQL += ",tb1.J204503 as tb1_J204503"
        mySQL += ",tb1.J204504 as tb1_J204504"
        mySQL += ",tb1.J204505 as tb1_J204505"
        mySQL += ",tb1.J204506 as tb1_J204506"
        mySQL += ",tb1.J204507 as tb1_J204507"
        mySQL += ",tb1.J204508 as tb1_J204508"
        mySQL += ",tb1.J204509 as tb1_J204509"
        mySQL += ",tb1.J2201 as tb1_J2201"
        mySQL += ",tb1.J2205 as tb1_J2205"
        mySQL += ",tb1.J2211 as tb1_J2211"
        mySQL += ",tb1.J2215 as tb1_J2215"

        ' Rows are read from the same table that the UPDATE inside the loop writes to.
        mySQL += " from JISY07001 as tb1"

        ' With gikbn1 = 0 only the row whose HCD equals InsurerNumber passes. With gikbn1 = 1,
        ' every HCD passes whose 保険者マスタ row for the same TCD and HCD has SEL = 1. Any other value
        ' makes both branches false, so nothing is selected and the method still returns True. The
        ' subquery is compared as a single value, so 保険者マスタ should hold at most one row per TCD
        ' and HCD. The unquoted 001, 299 and 02 are numeric literals, so HCD is limited to 1
        ' through 299 and DIV to 2.
        mySQL += "  where tb1.NENDO =  '" & FiscalYear & "' " _
            & " and  tb1.TCD =  " & PrefectureNumber.ToString() & " " _
            & " and  ((tb1.HCD =  " & InsurerNumber.ToString() & "  and   " & gikbn1.ToString() & " = 0) or ( (select SEL from 保険者マスタ where " _
            & " TCD = tb1.TCD " _
            & " and  HCD = tb1.HCD) " _
            & " = 1 " _
            & " and   " & gikbn1.ToString() & "= 1)) " _
            & " and  tb1.HCD between 001 and 299 " _
            & " and  tb1.DIV = 02 "

        Try

            ' ExecuteSql2 hands back an open ODBC reader over the selected rows; it stays open
            ' while the per-row updates run.
            idr = _database.ExecuteSql2(mySQL)

            ' With no matching rows the loop is skipped and the method falls through to success,
            ' so an empty selection is not an error.
            If idr.HasRows Then
                Dim NENDO As Date
                ' Each column is assigned through an implicit conversion to String or Decimal; a
                ' NULL column cannot be converted and throws, which ends the loop and reaches the
                ' Catch.
                While idr.Read
                    ' The two Refer2 calls that follow pass JISY092, an arithmetic expression over
                    ' its J00xx columns, and a condition built from this row's NENDO, TCD and HCD.
                    ' The Decimal result becomes J1021 and J1031, which feed both J1211 and J1215.
                    NENDO = idr("tb1_NENDO")

                    'J0011-J0015+J0071-J0075+J0171-J0175
                    Dim J1021 As Decimal = Refer2("JISY092", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & idr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & idr("tb1_TCD") & " And " & "HCD" & " = " & idr("tb1_HCD"), "")
                    'J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165
                    Dim J1031 As Decimal = Refer2("JISY092", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & idr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & idr("tb1_TCD") & " And " & "HCD" & " = " & idr("tb1_HCD"), "")
                    Dim J100101 As String
                    Dim J100102 As String
                    Dim J100103 As String
                    Dim J100104 As String
                    Dim J100105 As String
                    Dim J100106 As String
                    Dim J100107 As String
                    Dim J100108 As String
                    Dim J100109 As String
                    Dim J100110 As String
                    Dim J100111 As String
                    Dim J100112 As String
                    Dim J100113 As String
                    Dim J100114 As String
                    Dim J100115 As String
                    J100101 = idr("tb1_J100101")
                    J100102 = idr("tb1_J100102")
                    J100103 = idr("tb1_J100103")
                    J100104 = idr("tb1_J100104")
                    J100105 = idr("tb1_J100105")
                    J100106 = idr("tb1_J100106")
                    J100107 = idr("tb1_J100107")
                    J100108 = idr("tb1_J100108")
                    J100109 = idr("tb1_J100109")
                    J100110 = idr("tb1_J100110")
                    J100111 = idr("tb1_J100111")
                    J100112 = idr("tb1_J100112")
                    J100113 = idr("tb1_J100113")
                    J100114 = idr("tb1_J100114")
                    J100115 = idr("tb1_J100115")
                    'J104101 + J104102 + J104103 + J104104 + J104105 + J104106 + J104107 + J104108 + J104109 + J104110 +  
                    'J104111 + J104112 + J104113 + J104114 + J104115
                    Dim J104101 As Decimal = idr("tb1_J104101")
                    ' J104101 through J104115 are summed into J1201 below. For example, J104101 =
                    ' 100, J104102 = 50 and thirteen zeros give J1201 = 150, and with J1021 = 30
                    ' and J1031 = 20, J1211 = 30 + 20 + 150 = 200.
                    Dim J104102 As Decimal = idr("tb1_J104102")
                    Dim J104103 As Decimal = idr("tb1_J104103")
                    Dim J104104 As Decimal = idr("tb1_J104104")
                    Dim J104105 As Decimal = idr("tb1_J104105")
                    Dim J104106 As Decimal = idr("tb1_J104106")
                    Dim J104107 As Decimal = idr("tb1_J104107")
                    Dim J104108 As Decimal = idr("tb1_J104108")
                    Dim J104109 As Decimal = idr("tb1_J104109")
                    Dim J104110 As Decimal = idr("tb1_J104110")
                    Dim J104111 As Decimal = idr("tb1_J104111")
                    Dim J104112 As Decimal = idr("tb1_J104112")
                    Dim J104113 As Decimal = idr("tb1_J104113")
                    Dim J104114 As Decimal = idr("tb1_J104114")
                    Dim J104115 As Decimal = idr("tb1_J104115")
                    Dim J104401 As Decimal = idr("tb1_J104401")
                    Dim J104402 As Decimal = idr("tb1_J104402")
                    Dim J104403 As Decimal = idr("tb1_J104403")
                    Dim J104404 As Decimal = idr("tb1_J104404")
                    Dim J104405 As Decimal = idr("tb1_J104405")
                    Dim J104406 As Decimal = idr("tb1_J104406")
                    Dim J104407 As Decimal = idr("tb1_J104407")
                    Dim J104408 As Decimal = idr("tb1_J104408")
                    Dim J104409 As Decimal = idr("tb1_J104409")
                    Dim J104410 As Decimal = idr("tb1_J104410")
                    Dim J104411 As Decimal = idr("tb1_J104411")
                    Dim J104412 As Decimal = idr("tb1_J104412")
                    Dim J104413 As Decimal = idr("tb1_J104413")
                    Dim J104414 As Decimal = idr("tb1_J104414")
                    Dim J104415 As Decimal = idr("tb1_J104415")


                    'J104501 + J104502 + J104503 + J104504 + J104505 + J104506 + J104507 + J104508 + J104509 + J104510 +  
                    'J104511 + J104512 + J104513 + J104514 + J104515
                    Dim J104501 As Decimal = idr("tb1_J104501")
                    ' J104501 through J104515 are summed into J1205 in the same way, and J1215
                    ' adds that sum to the same J1021 and J1031. The 01 and 05 totals therefore
                    ' share their Refer2 part and differ only in which item group is summed.
                    Dim J104502 As Decimal = idr("tb1_J104502")
                    Dim J104503 As Decimal = idr("tb1_J104503")
                    Dim J104504 As Decimal = idr("tb1_J104504")
                    Dim J104505 As Decimal = idr("tb1_J104505")
                    Dim J104506 As Decimal = idr("tb1_J104506")
                    Dim J104507 As Decimal = idr("tb1_J104507")
                    Dim J104508 As Decimal = idr("tb1_J104508")
                    Dim J104509 As Decimal = idr("tb1_J104509")
                    Dim J104510 As Decimal = idr("tb1_J104510")
                    Dim J104511 As Decimal = idr("tb1_J104511")
                    Dim J104512 As Decimal = idr("tb1_J104512")
                    Dim J104513 As Decimal = idr("tb1_J104513")
                    Dim J104514 As Decimal = idr("tb1_J104514")
                    Dim J104515 As Decimal = idr("tb1_J104515")

                    '事業収益 対象期間 本事業 小計
                    'J104101 + J104102 + J104103 + J104104 + J104105 + J104106 + J104107 + J104108 + J104109 + J104110 +  
                    'J104111 + J104112 + J104113 + J104114 + J104115
                    Dim J1201 As Decimal = J104101 + J104102 + J104103 + J104104 + J104105 + J104106 + J104107 + J104108 + J104109 + J104110 +
                    J104111 + J104112 + J104113 + J104114 + J104115
                    'J104501 + J104502 + J104503 + J104504 + J104505 + J104506 + J104507 + J104508 + J104509 + J104510 +  
                    'J104511 + J104512 + J104513 + J104514 + J104515
                    Dim J1205 As Decimal = J104501 + J104502 + J104503 + J104504 + J104505 + J104506 + J104507 + J104508 + J104509 + J104510 +
                    J104511 + J104512 + J104513 + J104514 + J104515
                    'J1021 + J1031 + J1201
                    Dim J1211 As Decimal = J1021 + J1031 + J1201
                    'J1021 + J1031 + J1205
                    Dim J1215 As Decimal = J1021 + J1031 + J1205


                    'J0011-J0015+J0071-J0075+J0171-J0175
                    Dim J2021 As Decimal = Refer2("JISY0922", "J0011-J0015+J0071-J0075+J0171-J0175", "NENDO = '" & idr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & idr("tb1_TCD") & " And " & "HCD" & " = " & idr("tb1_HCD"), "")
                    'J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165
                    Dim J2031 As Decimal = Refer2("JISY0922", "J0031-J0035+J0051-J0055+J0091-J0095+J0111-J0115+J0161-J0165", "NENDO = '" & idr("tb1_NENDO") & "'" & " And " & "TCD" & " = " & idr("tb1_TCD") & " And " & "HCD" & " = " & idr("tb1_HCD"), "")
                    ' J2021 and J2031 above are computed the same way as J1021 and J1031, with the
                    ' same expressions and row condition but read from JISY0922, so the J2 totals
                    ' take their Refer2 part from that table.
                    Dim J200101 As String
                    Dim J200102 As String
                    Dim J200103 As String
                    Dim J200104 As String
                    Dim J200105 As String
                    Dim J200106 As String
                    Dim J200107 As String
                    Dim J200108 As String
                    Dim J200109 As String
                    J200101 = idr("tb1_J200101")
                    J200102 = idr("tb1_J200102")
                    J200103 = idr("tb1_J200103")
                    J200104 = idr("tb1_J200104")
                    J200105 = idr("tb1_J200105")
                    J200106 = idr("tb1_J200106")
                    J200107 = idr("tb1_J200107")
                    J200108 = idr("tb1_J200108")
                    J200109 = idr("tb1_J200109")
                    'J204101 + J204102 + J204103 + J204104 + J204105 + J204106 + J204107 + J204108 + J204109
                    Dim J204101 As Decimal = idr("tb1_J204101")
                    ' J204101 through J204109 are summed into J2201. For example, J204101 = 40,
                    ' J204109 = 10 and seven zeros give J2201 = 50, and with J2021 = 5 and J2031 =
                    ' 15, J2211 = 5 + 15 + 50 = 70.
                    Dim J204102 As Decimal = idr("tb1_J204102")
                    Dim J204103 As Decimal = idr("tb1_J204103")
                    Dim J204104 As Decimal = idr("tb1_J204104")
                    Dim J204105 As Decimal = idr("tb1_J204105")
                    Dim J204106 As Decimal = idr("tb1_J204106")
                    Dim J204107 As Decimal = idr("tb1_J204107")
                    Dim J204108 As Decimal = idr("tb1_J204108")
                    Dim J204109 As Decimal = idr("tb1_J204109")
                    Dim J204401 As Decimal = idr("tb1_J204401")
                    Dim J204402 As Decimal = idr("tb1_J204402")
                    Dim J204403 As Decimal = idr("tb1_J204403")
                    Dim J204404 As Decimal = idr("tb1_J204404")
                    Dim J204405 As Decimal = idr("tb1_J204405")
                    Dim J204406 As Decimal = idr("tb1_J204406")
                    Dim J204407 As Decimal = idr("tb1_J204407")
                    Dim J204408 As Decimal = idr("tb1_J204408")
                    Dim J204409 As Decimal = idr("tb1_J204409")

                    'J204501 + J204502 + J204503 + J204504 + J204505 + J204506 + J204507 + J204508 + J204509
                    Dim J204501 As Decimal = idr("tb1_J204501")
                    ' J204501 through J204509 are summed into J2205, and J2215 adds that sum to
                    ' J2021 and J2031, matching the J1205 and J1215 pattern above.
                    Dim J204502 As Decimal = idr("tb1_J204502")
                    Dim J204503 As Decimal = idr("tb1_J204503")
                    Dim J204504 As Decimal = idr("tb1_J204504")
                    Dim J204505 As Decimal = idr("tb1_J204505")
                    Dim J204506 As Decimal = idr("tb1_J204506")
                    Dim J204507 As Decimal = idr("tb1_J204507")
                    Dim J204508 As Decimal = idr("tb1_J204508")
                    Dim J204509 As Decimal = idr("tb1_J204509")

                    '事業収益 対象期間 本事業 小計
                    'J204101 + J204102 + J204103 + J204104 + J204105 + J204106 + J204107 + J204108 + J204109
                    Dim J2201 As Decimal = J204101 + J204102 + J204103 + J204104 + J204105 + J204106 + J204107 + J204108 + J204109
                    'J204501 + J204502 + J204503 + J204504 + J204505 + J204506 + J204507 + J204508 + J204509
                    Dim J2205 As Decimal = J204501 + J204502 + J204503 + J204504 + J204505 + J204506 + J204507 + J204508 + J204509
                    'J2021 + J2031 + J2201
                    Dim J2211 As Decimal = J2021 + J2031 + J2201
                    'J2021 + J2031 + J2205
                    Dim J2215 As Decimal = J2021 + J2031 + J2205

                    'SQL文
                    mySQL = "UPDATE JISY07001 SET "

                    '単独・補助を計算
                    mySQL += " J1021 =  " & J1021
                    ' Each value is put into the SQL text as a literal. Only the twelve computed
                    ' columns are set, so NENDO, TCD, HCD and DIV keep the values the SELECT
                    ' filtered on.
                    mySQL += ",J1031 =  " & J1031
                    mySQL += ",J1201 =  " & J1201
                    mySQL += ",J1205 =  " & J1205
                    mySQL += ",J1211 =  " & J1211
                    mySQL += ",J1215 =  " & J1215
                    mySQL += ",J2021 =  " & J2021
                    mySQL += ",J2031 =  " & J2031
                    mySQL += ",J2201 =  " & J2201
                    mySQL += ",J2205 =  " & J2205
                    mySQL += ",J2211 =  " & J2211
                    mySQL += ",J2215 =  " & J2215

                    ' PKSEQ taken from the current reader row makes each UPDATE touch only the row
                    ' whose values were just read and summed.
                    mySQL += " where PKSEQ = " & idr("tb1_PKSEQ") & ";"

                    '更新処理
                    _database.ExecuteSql(mySQL)

                End While
            End If
            ' Reached only when the loop has run over every selected row, including the case of no
            ' rows at all.
            retchk = True
        Catch ex As Exception
            ' The method name is put in front of the message, and the original exception is kept
            ' as InnerException, so a failure in Refer2, a conversion or an UPDATE can be traced
            ' to this routine.
            Throw New Exception("J06003更51 " & ex.Message, ex)
        Finally
            ' Disposing in Finally closes the reader whether the loop completed or threw; if
            ' ExecuteSql2 itself failed, idr is still Nothing and nothing is disposed.
            If idr IsNot Nothing Then
                idr.Dispose()
            End If
        End Try
        ' Returns True after a completed pass; on failure the rethrow in the Catch means this line
        ' is never reached.
        Return retchk
    End Function


#End Region

End Class

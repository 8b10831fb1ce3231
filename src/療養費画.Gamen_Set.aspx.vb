' Copies one current row of an ODBC data reader into the page's text boxes and labels, then
' records the row's update-check value for later requests. Each numeric column named tb1_RK plus
' digits is shown with thousands separators, and a database null is shown as "0". After the boxes
' are filled, their text is parsed back to compare InputBox301 with RK73, so the assignments must
' stay ahead of that check. The method ends by putting "" and the row's tb1_UPDCHK into
' _updateCheckFlags and storing that array in Session("UpdChk"). The caller must already have
' called Read so a row is current.
Imports System.Data.Odbc
Imports System.Math
Imports System.Data.SqlClient

Partial Public Class 療養費画
    Inherits System.Web.UI.Page

    '2023/02/16 ADD START ------------------------------------------
    Private Function Gamen_Set(Rd As OdbcDataReader) As Boolean

        ' Every line below follows one pattern: show "0" for DBNull, otherwise format with
        ' "###,###,###,##0". The "#" placeholders drop leading zeros and the final "0" keeps one
        ' digit, so 1234567 becomes "1,234,567", 0 becomes "0" and -5000 becomes "-5,000". Any
        ' fraction is rounded away, so 1234.4 shows as "1,234". IIf always evaluates both
        ' branches, so the format call runs even for a null value and its result is discarded. IIf
        ' returns Object, so the assignment to Text relies on implicit conversion and compiles
        ' only with Option Strict off. Rd("name") throws IndexOutOfRangeException if the result
        ' set lacks that column.
        KeyRow1Col1Box.Text = IIf(IsDBNull(Rd("tb1_RK11")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK11")), "0")
        KeyRow1Col2Box.Text = IIf(IsDBNull(Rd("tb1_RK12")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK12")), "0")
        KeyRow1Col3Box.Text = IIf(IsDBNull(Rd("tb1_RK13")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK13")), "0")
        KeyRow1Col4Box.Text = IIf(IsDBNull(Rd("tb1_RK14")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK14")), "0")
        KeyRow1Col5Box.Text = IIf(IsDBNull(Rd("tb1_RK15")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK15")), "0")
        ' The grid boxes map column digits as row then column, so tb1_RK23 goes to KeyRow2Col3Box.
        ' Rows 1 through 5 each have columns 1 through 5, giving 25 boxes.
        KeyRow2Col1Box.Text = IIf(IsDBNull(Rd("tb1_RK21")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK21")), "0")
        KeyRow2Col2Box.Text = IIf(IsDBNull(Rd("tb1_RK22")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK22")), "0")
        KeyRow2Col3Box.Text = IIf(IsDBNull(Rd("tb1_RK23")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK23")), "0")
        KeyRow2Col4Box.Text = IIf(IsDBNull(Rd("tb1_RK24")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK24")), "0")
        KeyRow2Col5Box.Text = IIf(IsDBNull(Rd("tb1_RK25")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK25")), "0")
        KeyRow3Col1Box.Text = IIf(IsDBNull(Rd("tb1_RK31")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK31")), "0")
        KeyRow3Col2Box.Text = IIf(IsDBNull(Rd("tb1_RK32")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK32")), "0")
        KeyRow3Col3Box.Text = IIf(IsDBNull(Rd("tb1_RK33")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK33")), "0")
        KeyRow3Col4Box.Text = IIf(IsDBNull(Rd("tb1_RK34")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK34")), "0")
        KeyRow3Col5Box.Text = IIf(IsDBNull(Rd("tb1_RK35")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK35")), "0")
        KeyRow4Col1Box.Text = IIf(IsDBNull(Rd("tb1_RK41")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK41")), "0")
        KeyRow4Col2Box.Text = IIf(IsDBNull(Rd("tb1_RK42")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK42")), "0")
        KeyRow4Col3Box.Text = IIf(IsDBNull(Rd("tb1_RK43")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK43")), "0")
        KeyRow4Col4Box.Text = IIf(IsDBNull(Rd("tb1_RK44")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK44")), "0")
        KeyRow4Col5Box.Text = IIf(IsDBNull(Rd("tb1_RK45")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK45")), "0")
        KeyRow5Col1Box.Text = IIf(IsDBNull(Rd("tb1_RK51")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK51")), "0")
        KeyRow5Col2Box.Text = IIf(IsDBNull(Rd("tb1_RK52")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK52")), "0")
        KeyRow5Col3Box.Text = IIf(IsDBNull(Rd("tb1_RK53")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK53")), "0")
        KeyRow5Col4Box.Text = IIf(IsDBNull(Rd("tb1_RK54")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK54")), "0")
        KeyRow5Col5Box.Text = IIf(IsDBNull(Rd("tb1_RK55")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK55")), "0")
        ' From row 6 onward, the controls are named RK plus the same digits instead of
        ' KeyRowNColMBox, so tb1_RK64 fills RK64.
        RK61.Text = IIf(IsDBNull(Rd("tb1_RK61")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK61")), "0")
        RK62.Text = IIf(IsDBNull(Rd("tb1_RK62")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK62")), "0")
        RK63.Text = IIf(IsDBNull(Rd("tb1_RK63")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK63")), "0")
        RK64.Text = IIf(IsDBNull(Rd("tb1_RK64")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK64")), "0")
        RK65.Text = IIf(IsDBNull(Rd("tb1_RK65")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK65")), "0")
        RK71.Text = IIf(IsDBNull(Rd("tb1_RK71")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK71")), "0")
        RK72.Text = IIf(IsDBNull(Rd("tb1_RK72")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK72")), "0")
        RK73.Text = IIf(IsDBNull(Rd("tb1_RK73")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK73")), "0")
        RK74.Text = IIf(IsDBNull(Rd("tb1_RK74")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK74")), "0")
        RK75.Text = IIf(IsDBNull(Rd("tb1_RK75")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK75")), "0")
        ' Numbering jumps from the 7x group to the 11x group, so no tb1_RK8x through tb1_RK10x
        ' column is read here.
        RK111.Text = IIf(IsDBNull(Rd("tb1_RK111")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK111")), "0")
        RK112.Text = IIf(IsDBNull(Rd("tb1_RK112")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK112")), "0")
        RK113.Text = IIf(IsDBNull(Rd("tb1_RK113")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK113")), "0")
        RK114.Text = IIf(IsDBNull(Rd("tb1_RK114")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK114")), "0")
        RK115.Text = IIf(IsDBNull(Rd("tb1_RK115")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK115")), "0")
        RK121.Text = IIf(IsDBNull(Rd("tb1_RK121")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK121")), "0")
        RK122.Text = IIf(IsDBNull(Rd("tb1_RK122")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK122")), "0")
        RK123.Text = IIf(IsDBNull(Rd("tb1_RK123")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK123")), "0")
        RK124.Text = IIf(IsDBNull(Rd("tb1_RK124")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK124")), "0")
        RK125.Text = IIf(IsDBNull(Rd("tb1_RK125")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK125")), "0")
        RK131.Text = IIf(IsDBNull(Rd("tb1_RK131")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK131")), "0")
        RK132.Text = IIf(IsDBNull(Rd("tb1_RK132")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK132")), "0")
        RK133.Text = IIf(IsDBNull(Rd("tb1_RK133")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK133")), "0")
        RK134.Text = IIf(IsDBNull(Rd("tb1_RK134")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK134")), "0")
        RK135.Text = IIf(IsDBNull(Rd("tb1_RK135")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK135")), "0")
        RK141.Text = IIf(IsDBNull(Rd("tb1_RK141")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK141")), "0")
        RK142.Text = IIf(IsDBNull(Rd("tb1_RK142")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK142")), "0")
        RK143.Text = IIf(IsDBNull(Rd("tb1_RK143")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK143")), "0")
        RK144.Text = IIf(IsDBNull(Rd("tb1_RK144")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK144")), "0")
        RK145.Text = IIf(IsDBNull(Rd("tb1_RK145")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK145")), "0")
        RK151.Text = IIf(IsDBNull(Rd("tb1_RK151")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK151")), "0")
        RK152.Text = IIf(IsDBNull(Rd("tb1_RK152")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK152")), "0")
        RK153.Text = IIf(IsDBNull(Rd("tb1_RK153")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK153")), "0")
        ' The control prefix changes to Input partway through the 15x group: tb1_RK153 still goes
        ' to RK153, while tb1_RK154 and tb1_RK155 go to Input154 and Input155.
        Input154.Text = IIf(IsDBNull(Rd("tb1_RK154")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK154")), "0")
        Input155.Text = IIf(IsDBNull(Rd("tb1_RK155")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK155")), "0")
        Input161.Text = IIf(IsDBNull(Rd("tb1_RK161")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK161")), "0")
        Input162.Text = IIf(IsDBNull(Rd("tb1_RK162")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK162")), "0")
        Input163.Text = IIf(IsDBNull(Rd("tb1_RK163")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK163")), "0")
        Input164.Text = IIf(IsDBNull(Rd("tb1_RK164")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK164")), "0")
        Input165.Text = IIf(IsDBNull(Rd("tb1_RK165")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK165")), "0")
        Input171.Text = IIf(IsDBNull(Rd("tb1_RK171")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK171")), "0")
        Input172.Text = IIf(IsDBNull(Rd("tb1_RK172")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK172")), "0")
        Input173.Text = IIf(IsDBNull(Rd("tb1_RK173")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK173")), "0")
        Input174.Text = IIf(IsDBNull(Rd("tb1_RK174")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK174")), "0")
        Input175.Text = IIf(IsDBNull(Rd("tb1_RK175")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK175")), "0")
        ' Numbering jumps again, from the 17x group to the 21x group. The Input prefix continues
        ' through the 24x group.
        Input211.Text = IIf(IsDBNull(Rd("tb1_RK211")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK211")), "0")
        Input212.Text = IIf(IsDBNull(Rd("tb1_RK212")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK212")), "0")
        Input213.Text = IIf(IsDBNull(Rd("tb1_RK213")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK213")), "0")
        Input214.Text = IIf(IsDBNull(Rd("tb1_RK214")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK214")), "0")
        Input215.Text = IIf(IsDBNull(Rd("tb1_RK215")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK215")), "0")
        Input221.Text = IIf(IsDBNull(Rd("tb1_RK221")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK221")), "0")
        Input222.Text = IIf(IsDBNull(Rd("tb1_RK222")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK222")), "0")
        Input223.Text = IIf(IsDBNull(Rd("tb1_RK223")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK223")), "0")
        Input224.Text = IIf(IsDBNull(Rd("tb1_RK224")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK224")), "0")
        Input225.Text = IIf(IsDBNull(Rd("tb1_RK225")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK225")), "0")
        Input231.Text = IIf(IsDBNull(Rd("tb1_RK231")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK231")), "0")
        Input232.Text = IIf(IsDBNull(Rd("tb1_RK232")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK232")), "0")
        Input233.Text = IIf(IsDBNull(Rd("tb1_RK233")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK233")), "0")
        Input234.Text = IIf(IsDBNull(Rd("tb1_RK234")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK234")), "0")
        Input235.Text = IIf(IsDBNull(Rd("tb1_RK235")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK235")), "0")
        Input241.Text = IIf(IsDBNull(Rd("tb1_RK241")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK241")), "0")
        Input242.Text = IIf(IsDBNull(Rd("tb1_RK242")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK242")), "0")
        Input243.Text = IIf(IsDBNull(Rd("tb1_RK243")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK243")), "0")
        Input244.Text = IIf(IsDBNull(Rd("tb1_RK244")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK244")), "0")
        Input245.Text = IIf(IsDBNull(Rd("tb1_RK245")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK245")), "0")
        ' From the 25x group on, the prefix is InputBox. The digits still match the column name,
        ' so tb1_RK251 fills InputBox251.
        InputBox251.Text = IIf(IsDBNull(Rd("tb1_RK251")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK251")), "0")
        InputBox252.Text = IIf(IsDBNull(Rd("tb1_RK252")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK252")), "0")
        InputBox253.Text = IIf(IsDBNull(Rd("tb1_RK253")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK253")), "0")
        InputBox254.Text = IIf(IsDBNull(Rd("tb1_RK254")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK254")), "0")
        InputBox255.Text = IIf(IsDBNull(Rd("tb1_RK255")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK255")), "0")
        InputBox261.Text = IIf(IsDBNull(Rd("tb1_RK261")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK261")), "0")
        InputBox262.Text = IIf(IsDBNull(Rd("tb1_RK262")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK262")), "0")
        InputBox263.Text = IIf(IsDBNull(Rd("tb1_RK263")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK263")), "0")
        InputBox264.Text = IIf(IsDBNull(Rd("tb1_RK264")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK264")), "0")
        InputBox265.Text = IIf(IsDBNull(Rd("tb1_RK265")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK265")), "0")
        InputBox271.Text = IIf(IsDBNull(Rd("tb1_RK271")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK271")), "0")
        InputBox272.Text = IIf(IsDBNull(Rd("tb1_RK272")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK272")), "0")
        InputBox273.Text = IIf(IsDBNull(Rd("tb1_RK273")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK273")), "0")
        InputBox274.Text = IIf(IsDBNull(Rd("tb1_RK274")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK274")), "0")
        InputBox275.Text = IIf(IsDBNull(Rd("tb1_RK275")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK275")), "0")
        ' InputBox301 holds the formatted text that the check below parses with Decimal.Parse. Its
        ' default number style accepts the group separators just added, so "20,220,401" parses
        ' back to 20220401. RK73 is parsed the same way. A fraction would already have been
        ' rounded away, so the comparison uses the displayed whole numbers. Because VB "And" does
        ' not short-circuit, both Parse calls run even when gdiv is not 0. Decimal.Parse would
        ' throw if either text were not numeric, but the formatting above always produces digits
        ' with separators.
        InputBox301.Text = IIf(IsDBNull(Rd("tb1_RK301")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_RK301")), "0")

        '2022.01.26 ADD START ------------------------------------------
        '２日：委任払い５割給付, 点検マニュアル 2.8(2)3), 2.9(1)2)3)4)
        'InputBox301(事故発生年月日)と#0073(療養の給付を受けた期間)の開始日が違う場合、
        '画面下の確認事項欄に「★ #0073 と #0301 が一致しておりません。」と表示する。
        If gdiv = 0 And Decimal.Parse(InputBox301.Text) <> Decimal.Parse(RK73.Text) Then
            確認2.Text = "★ #0073 と #0301 が一致しておりません。"
        Else
            確認2.Text = ""

        End If
        '2022.01.26 ADD   END ------------------------------------------

        _updateCheckFlags(0) = ""
        ' Slot 0 is cleared and slot 1 receives the raw tb1_UPDCHK value, so _updateCheckFlags
        ' must already hold at least two elements or this throws IndexOutOfRangeException. The
        ' value is stored unformatted and without a DBNull check, unlike the display fields above.
        _updateCheckFlags(1) = Rd("tb1_UPDCHK")
        ' Storing the array under "UpdChk" lets a later request read back the update-check value
        ' that was loaded with this row.
        Session("UpdChk") = _updateCheckFlags

        ' True is the only return path. Any exception from a missing column, a conversion or a
        ' parse propagates to the caller instead of producing False.
        Return True
    End Function
    '2023/02/16 ADD   END ------------------------------------------

End Class

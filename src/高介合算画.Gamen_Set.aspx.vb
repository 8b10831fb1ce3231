' Copies one database row, read through an ODBC data reader, into fifteen repeated blocks of page
' controls, each holding seven numeric text boxes and two check fields. Numeric columns are named
' tb1_T plus the block number plus the position, so block 3 position 5 reads tb1_T35. Check
' columns come in pairs, and block n reads tb1_CHK at 2n-1 and 2n. A null number shows as "0" and
' a null check as an empty string. After the controls are filled, the row's tb1_UPDCHK value is
' kept in session state under "UpdChk" so that a later request in the same session can read it.
Imports System.Data.Odbc
Partial Public Class 高介合算画
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills every control from the reader's current row, so the caller must already have moved the
    ''' reader onto a row. The reader is only read here and is never advanced or closed, so its
    ''' position and disposal stay with the caller. No shown path returns False. A column name the
    ''' reader lacks makes its indexer throw, and that exception, like a failed conversion, reaches
    ''' the caller instead of a False result.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean

        ' The format "{0:###,###,###,##0}" groups digits with the current culture's separator,
        ' prints no decimals and always shows at least one digit. For example 1234567 becomes
        ' "1,234,567", 0 becomes "0" and 12.6 is rounded to "13". IIf is an ordinary function, so
        ' both branches, including the String.Format call, are evaluated even when the column is
        ' null; only the chosen result is assigned.
        Block1Input1.Text = IIf(Not IsDBNull(Rd("tb1_T11")), String.Format("{0:###,###,###,##0}", Rd("tb1_T11")), "0")
        Block1Input2.Text = IIf(Not IsDBNull(Rd("tb1_T12")), String.Format("{0:###,###,###,##0}", Rd("tb1_T12")), "0")
        ' Input4 and Input5 are filled before Input3 here and in every block. Each line touches
        ' only its own control and column, so reordering the lines does not change what is
        ' displayed.
        Block1Input4.Text = IIf(Not IsDBNull(Rd("tb1_T14")), String.Format("{0:###,###,###,##0}", Rd("tb1_T14")), "0")
        Block1Input5.Text = IIf(Not IsDBNull(Rd("tb1_T15")), String.Format("{0:###,###,###,##0}", Rd("tb1_T15")), "0")
        Block1Input3.Text = IIf(Not IsDBNull(Rd("tb1_T13")), String.Format("{0:###,###,###,##0}", Rd("tb1_T13")), "0")
        Block1Input6.Text = IIf(Not IsDBNull(Rd("tb1_T16")), String.Format("{0:###,###,###,##0}", Rd("tb1_T16")), "0")
        Block1Input7.Text = IIf(Not IsDBNull(Rd("tb1_T17")), String.Format("{0:###,###,###,##0}", Rd("tb1_T17")), "0")
        ' A check field gets the raw column value with no number formatting, and an empty string
        ' rather than "0" when the column is null. IIf returns Object, so the value reaches Text
        ' through Visual Basic's implicit conversion. A numeric column would therefore appear in
        ' its plain string form, for example 1 as "1".
        Block1Check1.Text = IIf(Not IsDBNull(Rd("tb1_CHK01")), Rd("tb1_CHK01"), "")
        Block1Check2.Text = IIf(Not IsDBNull(Rd("tb1_CHK02")), Rd("tb1_CHK02"), "")

        ' Block 2 follows the same layout with the block digit 2. Columns tb1_T21 to tb1_T27 feed
        ' its seven inputs. A negative amount such as -4500 is shown as "-4,500", because the
        ' format has no separate negative section and simply puts a minus sign in front.
        Block2Input1.Text = IIf(Not IsDBNull(Rd("tb1_T21")), String.Format("{0:###,###,###,##0}", Rd("tb1_T21")), "0")
        Block2Input2.Text = IIf(Not IsDBNull(Rd("tb1_T22")), String.Format("{0:###,###,###,##0}", Rd("tb1_T22")), "0")
        Block2Input4.Text = IIf(Not IsDBNull(Rd("tb1_T24")), String.Format("{0:###,###,###,##0}", Rd("tb1_T24")), "0")
        Block2Input5.Text = IIf(Not IsDBNull(Rd("tb1_T25")), String.Format("{0:###,###,###,##0}", Rd("tb1_T25")), "0")
        Block2Input3.Text = IIf(Not IsDBNull(Rd("tb1_T23")), String.Format("{0:###,###,###,##0}", Rd("tb1_T23")), "0")
        Block2Input6.Text = IIf(Not IsDBNull(Rd("tb1_T26")), String.Format("{0:###,###,###,##0}", Rd("tb1_T26")), "0")
        Block2Input7.Text = IIf(Not IsDBNull(Rd("tb1_T27")), String.Format("{0:###,###,###,##0}", Rd("tb1_T27")), "0")
        Block2Check1.Text = IIf(Not IsDBNull(Rd("tb1_CHK03")), Rd("tb1_CHK03"), "")
        Block2Check2.Text = IIf(Not IsDBNull(Rd("tb1_CHK04")), Rd("tb1_CHK04"), "")

        ' A value with more digits than the eleven placeholders in the pattern still prints in
        ' full. For example 12345678901234 becomes "12,345,678,901,234", because extra integer
        ' digits are kept and the grouping keeps repeating.
        Block3Input1.Text = IIf(Not IsDBNull(Rd("tb1_T31")), String.Format("{0:###,###,###,##0}", Rd("tb1_T31")), "0")
        Block3Input2.Text = IIf(Not IsDBNull(Rd("tb1_T32")), String.Format("{0:###,###,###,##0}", Rd("tb1_T32")), "0")
        Block3Input4.Text = IIf(Not IsDBNull(Rd("tb1_T34")), String.Format("{0:###,###,###,##0}", Rd("tb1_T34")), "0")
        Block3Input5.Text = IIf(Not IsDBNull(Rd("tb1_T35")), String.Format("{0:###,###,###,##0}", Rd("tb1_T35")), "0")
        Block3Input3.Text = IIf(Not IsDBNull(Rd("tb1_T33")), String.Format("{0:###,###,###,##0}", Rd("tb1_T33")), "0")
        Block3Input6.Text = IIf(Not IsDBNull(Rd("tb1_T36")), String.Format("{0:###,###,###,##0}", Rd("tb1_T36")), "0")
        Block3Input7.Text = IIf(Not IsDBNull(Rd("tb1_T37")), String.Format("{0:###,###,###,##0}", Rd("tb1_T37")), "0")
        Block3Check1.Text = IIf(Not IsDBNull(Rd("tb1_CHK05")), Rd("tb1_CHK05"), "")
        Block3Check2.Text = IIf(Not IsDBNull(Rd("tb1_CHK06")), Rd("tb1_CHK06"), "")

        Block4Input1.Text = IIf(Not IsDBNull(Rd("tb1_T41")), String.Format("{0:###,###,###,##0}", Rd("tb1_T41")), "0")
        Block4Input2.Text = IIf(Not IsDBNull(Rd("tb1_T42")), String.Format("{0:###,###,###,##0}", Rd("tb1_T42")), "0")
        Block4Input4.Text = IIf(Not IsDBNull(Rd("tb1_T44")), String.Format("{0:###,###,###,##0}", Rd("tb1_T44")), "0")
        Block4Input5.Text = IIf(Not IsDBNull(Rd("tb1_T45")), String.Format("{0:###,###,###,##0}", Rd("tb1_T45")), "0")
        Block4Input3.Text = IIf(Not IsDBNull(Rd("tb1_T43")), String.Format("{0:###,###,###,##0}", Rd("tb1_T43")), "0")
        Block4Input6.Text = IIf(Not IsDBNull(Rd("tb1_T46")), String.Format("{0:###,###,###,##0}", Rd("tb1_T46")), "0")
        Block4Input7.Text = IIf(Not IsDBNull(Rd("tb1_T47")), String.Format("{0:###,###,###,##0}", Rd("tb1_T47")), "0")
        Block4Check1.Text = IIf(Not IsDBNull(Rd("tb1_CHK07")), Rd("tb1_CHK07"), "")
        Block4Check2.Text = IIf(Not IsDBNull(Rd("tb1_CHK08")), Rd("tb1_CHK08"), "")

        ' For block 5, 2×5−1 = 9 and 2×5 = 10 give tb1_CHK09 and tb1_CHK10. The check numbers are
        ' written with two digits, padded with a leading zero, as the names are spelled in every
        ' pair.
        Block5Input1.Text = IIf(Not IsDBNull(Rd("tb1_T51")), String.Format("{0:###,###,###,##0}", Rd("tb1_T51")), "0")
        Block5Input2.Text = IIf(Not IsDBNull(Rd("tb1_T52")), String.Format("{0:###,###,###,##0}", Rd("tb1_T52")), "0")
        Block5Input4.Text = IIf(Not IsDBNull(Rd("tb1_T54")), String.Format("{0:###,###,###,##0}", Rd("tb1_T54")), "0")
        Block5Input5.Text = IIf(Not IsDBNull(Rd("tb1_T55")), String.Format("{0:###,###,###,##0}", Rd("tb1_T55")), "0")
        Block5Input3.Text = IIf(Not IsDBNull(Rd("tb1_T53")), String.Format("{0:###,###,###,##0}", Rd("tb1_T53")), "0")
        Block5Input6.Text = IIf(Not IsDBNull(Rd("tb1_T56")), String.Format("{0:###,###,###,##0}", Rd("tb1_T56")), "0")
        Block5Input7.Text = IIf(Not IsDBNull(Rd("tb1_T57")), String.Format("{0:###,###,###,##0}", Rd("tb1_T57")), "0")
        Block5Check1.Text = IIf(Not IsDBNull(Rd("tb1_CHK09")), Rd("tb1_CHK09"), "")
        Block5Check2.Text = IIf(Not IsDBNull(Rd("tb1_CHK10")), Rd("tb1_CHK10"), "")

        Block6Input1.Text = IIf(Not IsDBNull(Rd("tb1_T61")), String.Format("{0:###,###,###,##0}", Rd("tb1_T61")), "0")
        Block6Input2.Text = IIf(Not IsDBNull(Rd("tb1_T62")), String.Format("{0:###,###,###,##0}", Rd("tb1_T62")), "0")
        Block6Input4.Text = IIf(Not IsDBNull(Rd("tb1_T64")), String.Format("{0:###,###,###,##0}", Rd("tb1_T64")), "0")
        Block6Input5.Text = IIf(Not IsDBNull(Rd("tb1_T65")), String.Format("{0:###,###,###,##0}", Rd("tb1_T65")), "0")
        Block6Input3.Text = IIf(Not IsDBNull(Rd("tb1_T63")), String.Format("{0:###,###,###,##0}", Rd("tb1_T63")), "0")
        Block6Input6.Text = IIf(Not IsDBNull(Rd("tb1_T66")), String.Format("{0:###,###,###,##0}", Rd("tb1_T66")), "0")
        Block6Input7.Text = IIf(Not IsDBNull(Rd("tb1_T67")), String.Format("{0:###,###,###,##0}", Rd("tb1_T67")), "0")
        Block6Check1.Text = IIf(Not IsDBNull(Rd("tb1_CHK11")), Rd("tb1_CHK11"), "")
        Block6Check2.Text = IIf(Not IsDBNull(Rd("tb1_CHK12")), Rd("tb1_CHK12"), "")

        Block7Input1.Text = IIf(Not IsDBNull(Rd("tb1_T71")), String.Format("{0:###,###,###,##0}", Rd("tb1_T71")), "0")
        Block7Input2.Text = IIf(Not IsDBNull(Rd("tb1_T72")), String.Format("{0:###,###,###,##0}", Rd("tb1_T72")), "0")
        Block7Input4.Text = IIf(Not IsDBNull(Rd("tb1_T74")), String.Format("{0:###,###,###,##0}", Rd("tb1_T74")), "0")
        Block7Input5.Text = IIf(Not IsDBNull(Rd("tb1_T75")), String.Format("{0:###,###,###,##0}", Rd("tb1_T75")), "0")
        Block7Input3.Text = IIf(Not IsDBNull(Rd("tb1_T73")), String.Format("{0:###,###,###,##0}", Rd("tb1_T73")), "0")
        Block7Input6.Text = IIf(Not IsDBNull(Rd("tb1_T76")), String.Format("{0:###,###,###,##0}", Rd("tb1_T76")), "0")
        Block7Input7.Text = IIf(Not IsDBNull(Rd("tb1_T77")), String.Format("{0:###,###,###,##0}", Rd("tb1_T77")), "0")
        Block7Check1.Text = IIf(Not IsDBNull(Rd("tb1_CHK13")), Rd("tb1_CHK13"), "")
        Block7Check2.Text = IIf(Not IsDBNull(Rd("tb1_CHK14")), Rd("tb1_CHK14"), "")

        Block8Input1.Text = IIf(Not IsDBNull(Rd("tb1_T81")), String.Format("{0:###,###,###,##0}", Rd("tb1_T81")), "0")
        Block8Input2.Text = IIf(Not IsDBNull(Rd("tb1_T82")), String.Format("{0:###,###,###,##0}", Rd("tb1_T82")), "0")
        Block8Input4.Text = IIf(Not IsDBNull(Rd("tb1_T84")), String.Format("{0:###,###,###,##0}", Rd("tb1_T84")), "0")
        Block8Input5.Text = IIf(Not IsDBNull(Rd("tb1_T85")), String.Format("{0:###,###,###,##0}", Rd("tb1_T85")), "0")
        Block8Input3.Text = IIf(Not IsDBNull(Rd("tb1_T83")), String.Format("{0:###,###,###,##0}", Rd("tb1_T83")), "0")
        Block8Input6.Text = IIf(Not IsDBNull(Rd("tb1_T86")), String.Format("{0:###,###,###,##0}", Rd("tb1_T86")), "0")
        Block8Input7.Text = IIf(Not IsDBNull(Rd("tb1_T87")), String.Format("{0:###,###,###,##0}", Rd("tb1_T87")), "0")
        Block8Check1.Text = IIf(Not IsDBNull(Rd("tb1_CHK15")), Rd("tb1_CHK15"), "")
        Block8Check2.Text = IIf(Not IsDBNull(Rd("tb1_CHK16")), Rd("tb1_CHK16"), "")

        ' Block 9 is the last block whose numeric columns have two digits after tb1_T, from
        ' tb1_T91 to tb1_T97.
        Block9Input1.Text = IIf(Not IsDBNull(Rd("tb1_T91")), String.Format("{0:###,###,###,##0}", Rd("tb1_T91")), "0")
        Block9Input2.Text = IIf(Not IsDBNull(Rd("tb1_T92")), String.Format("{0:###,###,###,##0}", Rd("tb1_T92")), "0")
        Block9Input4.Text = IIf(Not IsDBNull(Rd("tb1_T94")), String.Format("{0:###,###,###,##0}", Rd("tb1_T94")), "0")
        Block9Input5.Text = IIf(Not IsDBNull(Rd("tb1_T95")), String.Format("{0:###,###,###,##0}", Rd("tb1_T95")), "0")
        Block9Input3.Text = IIf(Not IsDBNull(Rd("tb1_T93")), String.Format("{0:###,###,###,##0}", Rd("tb1_T93")), "0")
        Block9Input6.Text = IIf(Not IsDBNull(Rd("tb1_T96")), String.Format("{0:###,###,###,##0}", Rd("tb1_T96")), "0")
        Block9Input7.Text = IIf(Not IsDBNull(Rd("tb1_T97")), String.Format("{0:###,###,###,##0}", Rd("tb1_T97")), "0")
        Block9Check1.Text = IIf(Not IsDBNull(Rd("tb1_CHK17")), Rd("tb1_CHK17"), "")
        Block9Check2.Text = IIf(Not IsDBNull(Rd("tb1_CHK18")), Rd("tb1_CHK18"), "")

        ' From block 10 on, the block number takes two digits, so position 2 reads tb1_T102. The
        ' check pair is tb1_CHK19 and tb1_CHK20.
        Block10Input2.Text = IIf(Not IsDBNull(Rd("tb1_T102")), String.Format("{0:###,###,###,##0}", Rd("tb1_T102")), "0")
        Block10Input4.Text = IIf(Not IsDBNull(Rd("tb1_T104")), String.Format("{0:###,###,###,##0}", Rd("tb1_T104")), "0")
        Block10Input5.Text = IIf(Not IsDBNull(Rd("tb1_T105")), String.Format("{0:###,###,###,##0}", Rd("tb1_T105")), "0")
        Block10Input3.Text = IIf(Not IsDBNull(Rd("tb1_T103")), String.Format("{0:###,###,###,##0}", Rd("tb1_T103")), "0")
        Block10Input6.Text = IIf(Not IsDBNull(Rd("tb1_T106")), String.Format("{0:###,###,###,##0}", Rd("tb1_T106")), "0")
        Block10Input7.Text = IIf(Not IsDBNull(Rd("tb1_T107")), String.Format("{0:###,###,###,##0}", Rd("tb1_T107")), "0")
        ' Block10Input1 is filled after the block's other six inputs. The lines are independent,
        ' so this order gives the same screen as the order used in the earlier blocks.
        Block10Input1.Text = IIf(Not IsDBNull(Rd("tb1_T101")), String.Format("{0:###,###,###,##0}", Rd("tb1_T101")), "0")
        Block10Check1.Text = IIf(Not IsDBNull(Rd("tb1_CHK19")), Rd("tb1_CHK19"), "")
        Block10Check2.Text = IIf(Not IsDBNull(Rd("tb1_CHK20")), Rd("tb1_CHK20"), "")

        ' tb1_T111 means block 11, position 1. It cannot be confused with any block 1 column,
        ' because those have only two characters after tb1_T.
        Block11Input1.Text = IIf(Not IsDBNull(Rd("tb1_T111")), String.Format("{0:###,###,###,##0}", Rd("tb1_T111")), "0")
        Block11Input2.Text = IIf(Not IsDBNull(Rd("tb1_T112")), String.Format("{0:###,###,###,##0}", Rd("tb1_T112")), "0")
        Block11Input4.Text = IIf(Not IsDBNull(Rd("tb1_T114")), String.Format("{0:###,###,###,##0}", Rd("tb1_T114")), "0")
        Block11Input5.Text = IIf(Not IsDBNull(Rd("tb1_T115")), String.Format("{0:###,###,###,##0}", Rd("tb1_T115")), "0")
        Block11Input3.Text = IIf(Not IsDBNull(Rd("tb1_T113")), String.Format("{0:###,###,###,##0}", Rd("tb1_T113")), "0")
        Block11Input6.Text = IIf(Not IsDBNull(Rd("tb1_T116")), String.Format("{0:###,###,###,##0}", Rd("tb1_T116")), "0")
        Block11Input7.Text = IIf(Not IsDBNull(Rd("tb1_T117")), String.Format("{0:###,###,###,##0}", Rd("tb1_T117")), "0")
        Block11Check1.Text = IIf(Not IsDBNull(Rd("tb1_CHK21")), Rd("tb1_CHK21"), "")
        Block11Check2.Text = IIf(Not IsDBNull(Rd("tb1_CHK22")), Rd("tb1_CHK22"), "")

        ' Block 12 also fills Input1 last, after positions 2 to 7 read from tb1_T122 to tb1_T127,
        ' and its check pair is tb1_CHK23 and tb1_CHK24.
        Block12Input2.Text = IIf(Not IsDBNull(Rd("tb1_T122")), String.Format("{0:###,###,###,##0}", Rd("tb1_T122")), "0")
        Block12Input4.Text = IIf(Not IsDBNull(Rd("tb1_T124")), String.Format("{0:###,###,###,##0}", Rd("tb1_T124")), "0")
        Block12Input5.Text = IIf(Not IsDBNull(Rd("tb1_T125")), String.Format("{0:###,###,###,##0}", Rd("tb1_T125")), "0")
        Block12Input3.Text = IIf(Not IsDBNull(Rd("tb1_T123")), String.Format("{0:###,###,###,##0}", Rd("tb1_T123")), "0")
        Block12Input6.Text = IIf(Not IsDBNull(Rd("tb1_T126")), String.Format("{0:###,###,###,##0}", Rd("tb1_T126")), "0")
        Block12Input7.Text = IIf(Not IsDBNull(Rd("tb1_T127")), String.Format("{0:###,###,###,##0}", Rd("tb1_T127")), "0")
        Block12Input1.Text = IIf(Not IsDBNull(Rd("tb1_T121")), String.Format("{0:###,###,###,##0}", Rd("tb1_T121")), "0")
        Block12Check1.Text = IIf(Not IsDBNull(Rd("tb1_CHK23")), Rd("tb1_CHK23"), "")
        Block12Check2.Text = IIf(Not IsDBNull(Rd("tb1_CHK24")), Rd("tb1_CHK24"), "")

        Block13Input1.Text = IIf(Not IsDBNull(Rd("tb1_T131")), String.Format("{0:###,###,###,##0}", Rd("tb1_T131")), "0")
        Block13Input2.Text = IIf(Not IsDBNull(Rd("tb1_T132")), String.Format("{0:###,###,###,##0}", Rd("tb1_T132")), "0")
        Block13Input4.Text = IIf(Not IsDBNull(Rd("tb1_T134")), String.Format("{0:###,###,###,##0}", Rd("tb1_T134")), "0")
        Block13Input5.Text = IIf(Not IsDBNull(Rd("tb1_T135")), String.Format("{0:###,###,###,##0}", Rd("tb1_T135")), "0")
        Block13Input3.Text = IIf(Not IsDBNull(Rd("tb1_T133")), String.Format("{0:###,###,###,##0}", Rd("tb1_T133")), "0")
        Block13Input6.Text = IIf(Not IsDBNull(Rd("tb1_T136")), String.Format("{0:###,###,###,##0}", Rd("tb1_T136")), "0")
        Block13Input7.Text = IIf(Not IsDBNull(Rd("tb1_T137")), String.Format("{0:###,###,###,##0}", Rd("tb1_T137")), "0")
        Block13Check1.Text = IIf(Not IsDBNull(Rd("tb1_CHK25")), Rd("tb1_CHK25"), "")
        Block13Check2.Text = IIf(Not IsDBNull(Rd("tb1_CHK26")), Rd("tb1_CHK26"), "")

        ' Block 14 fills Input1 last, as blocks 10 and 12 do. Its numeric columns run from
        ' tb1_T141 to tb1_T147 and its check pair is tb1_CHK27 and tb1_CHK28.
        Block14Input2.Text = IIf(Not IsDBNull(Rd("tb1_T142")), String.Format("{0:###,###,###,##0}", Rd("tb1_T142")), "0")
        Block14Input4.Text = IIf(Not IsDBNull(Rd("tb1_T144")), String.Format("{0:###,###,###,##0}", Rd("tb1_T144")), "0")
        Block14Input5.Text = IIf(Not IsDBNull(Rd("tb1_T145")), String.Format("{0:###,###,###,##0}", Rd("tb1_T145")), "0")
        Block14Input3.Text = IIf(Not IsDBNull(Rd("tb1_T143")), String.Format("{0:###,###,###,##0}", Rd("tb1_T143")), "0")
        Block14Input6.Text = IIf(Not IsDBNull(Rd("tb1_T146")), String.Format("{0:###,###,###,##0}", Rd("tb1_T146")), "0")
        Block14Input7.Text = IIf(Not IsDBNull(Rd("tb1_T147")), String.Format("{0:###,###,###,##0}", Rd("tb1_T147")), "0")
        Block14Input1.Text = IIf(Not IsDBNull(Rd("tb1_T141")), String.Format("{0:###,###,###,##0}", Rd("tb1_T141")), "0")
        Block14Check1.Text = IIf(Not IsDBNull(Rd("tb1_CHK27")), Rd("tb1_CHK27"), "")
        Block14Check2.Text = IIf(Not IsDBNull(Rd("tb1_CHK28")), Rd("tb1_CHK28"), "")

        ' Block 15 is the final block. Its check pair, tb1_CHK29 and tb1_CHK30, ends the numbering
        ' at 2×15 = 30.
        Block15Input1.Text = IIf(Not IsDBNull(Rd("tb1_T151")), String.Format("{0:###,###,###,##0}", Rd("tb1_T151")), "0")
        Block15Input2.Text = IIf(Not IsDBNull(Rd("tb1_T152")), String.Format("{0:###,###,###,##0}", Rd("tb1_T152")), "0")
        Block15Input4.Text = IIf(Not IsDBNull(Rd("tb1_T154")), String.Format("{0:###,###,###,##0}", Rd("tb1_T154")), "0")
        Block15Input5.Text = IIf(Not IsDBNull(Rd("tb1_T155")), String.Format("{0:###,###,###,##0}", Rd("tb1_T155")), "0")
        Block15Input3.Text = IIf(Not IsDBNull(Rd("tb1_T153")), String.Format("{0:###,###,###,##0}", Rd("tb1_T153")), "0")
        Block15Input6.Text = IIf(Not IsDBNull(Rd("tb1_T156")), String.Format("{0:###,###,###,##0}", Rd("tb1_T156")), "0")
        Block15Input7.Text = IIf(Not IsDBNull(Rd("tb1_T157")), String.Format("{0:###,###,###,##0}", Rd("tb1_T157")), "0")
        Block15Check1.Text = IIf(Not IsDBNull(Rd("tb1_CHK29")), Rd("tb1_CHK29"), "")
        Block15Check2.Text = IIf(Not IsDBNull(Rd("tb1_CHK30")), Rd("tb1_CHK30"), "")
        ' Slot 0 of _updateCheckFlags is set to an empty string. Slot 1 receives tb1_UPDCHK
        ' exactly as the reader returns it, with no formatting and without the null replacement
        ' used for the controls above.
        _updateCheckFlags(0) = ""
        _updateCheckFlags(1) = Rd("tb1_UPDCHK")
        ' The array is stored in session under "UpdChk" and replaces whatever was stored there
        ' before. The value read when the page was filled therefore stays available to later
        ' requests in the same session. This line must come after both slots are set.
        Session("UpdChk") = _updateCheckFlags
        ' Returns True whatever values were read, even when every column was null and all controls
        ' show "0" or nothing.
        Return True
    End Function

End Class

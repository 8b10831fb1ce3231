'//端数処理：ClsCommon.Round と同じ処理（第３引数 0:四捨五入 1:切り捨て 2:切り上げ）を共有関数で呼ぶ
Public NotInheritable Class DecimalRounder

    Public Shared Function Round(ByVal pValue As Decimal, ByVal pDigits As Integer, Optional ByVal pRound As Integer = 0) As Decimal
        Return New ClsCommon().Round(pValue, pDigits, pRound)
    End Function

End Class

'//端数処理区分（ClsCommon.Round の第３引数）
Public Enum enmRoundType
    ROUND_OFF = 0       '四捨五入
    ROUND_DOWN = 1      '切り捨て
    ROUND_UP = 2        '切り上げ
End Enum

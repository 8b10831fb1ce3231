''' <summary>
''' 算出MENU opens this page after 算出表C00, C01 and C022 have filled 算出表C. It is 算出表A印 over
''' 算出表C: 算出表C022 sums June of the fiscal year to May of the next, so the heading names those
''' twelve months and the clinic months one month earlier (May to April).
''' </summary>
Public Class 算出表C印
    Inherits 算出表A印

    Protected Overrides Function 表名() As String
        Return "算出表C"
    End Function

    Protected Overrides Function 開始月(ByVal pﾈﾝﾄﾞ As Date) As Date
        Return DateAdd("m", 5, pﾈﾝﾄﾞ)
    End Function
End Class

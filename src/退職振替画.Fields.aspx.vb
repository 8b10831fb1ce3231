' Declares the page's instance fields for the working year-month, startup menu, saved
' income-category codes and texts, and the registration mode.
Partial Public Class 退職振替画
    Inherits System.Web.UI.Page

    Dim yearMonth As Date             '現在作業年月
    Dim gmenu As String            '起動メニュー

    ''' <summary>
    ''' Only categories 2 and 3 keep a numeric code; category 1 keeps just its content text.
    ''' </summary>
    Dim _categoryCode2 As Integer       '取得した所得区分２再取得用
    Dim _categoryCode3 As Integer       '取得した所得区分３再取得用

    Dim _subCategoryCode1 As String    '保持した所得区分１内容用
    Dim _subCategoryCode2 As String    '保持した所得区分２内容用
    Dim _subCategoryCode3 As String    '保持した所得区分３内容用

    Dim _checkKey As String   '登録時使用退避(ADDかUPDATE)

End Class

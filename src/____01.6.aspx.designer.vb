Option Strict On
Option Explicit On

Partial Public Class 実績設定01
    Inherits System.Web.UI.Page

End Class

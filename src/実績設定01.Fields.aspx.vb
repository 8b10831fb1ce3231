' Holds the per-request state of the 実績設定01 page as private fields shared with the class's other
' partial parts; it declares no methods.
Imports System.Web.UI.WebControls

Partial Public Class 実績設定01
    Inherits System.Web.UI.Page
    Private guserid As String                             'ログインユーザーＩＤ
    Private prefectureCode As Integer                     '都道府県番号
    Private insurerNumber As Integer                      '保険者番号
    Private yearMonth As Date                             '入所（異動）年月
    Private fiscalYear As Date                            '年度（１日付）
    ''' <summary>
    ''' Integer fields start at 0 until assigned, so an unset _division reads as the new-entry case.
    ''' </summary>
    Private _division As Integer                          '0:新規 1:複写
    Private gmenu As String                               '0:メニューから遷移
    Private _category1 As Integer                         '事業対象区分（第１号事業名称フラグ）
    Private _category2 As Integer                         '事業対象区分（第２号事業名称フラグ）
    Private _category3 As Integer                         '事業対象区分（その他事業名称フラグ）
    Private _subCategory1 As String                       '削除区分（第１号）
    Private _subCategory2 As String                       '削除区分（第２号）
    Private _subCategory3 As String                       '削除区分（その他）
    Private _checkKey As String                           'キー重複チェック

    ''' <summary>
    ''' Dim at class level gives Private access, matching the fields above.
    ''' </summary>
    Dim _parameters As ClsCommon.Param_Struct             'パラメータークラス
    Dim _selection As ClsCommon.Sel_Struct                'SELECTクラス

End Class

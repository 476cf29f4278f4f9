' Declares the controls and state of a Windows Forms window for entering and printing application
' records (its title constant is 受給資格申請). The window holds buttons, a date picker, labels and a
' register grid. The grid has a check-box column, a button column and text columns. Private fields
' carry the working DataSet, display and decide flags, and application and correction numbers.
' They also hold a school database path and a CSV output folder, both built from clsDefine
' settings, plus two ArrayLists of report IDs and report parameters.
Imports System.Data.SQLite
Imports System.Math
Imports PGT01.Report
Imports PGT01
Imports PGT01.DataBase
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSCRA010001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' VB runs the field initializers, such as the school .db path and the CSV output path, before
    ''' this body. Those paths already hold values when InitializeComponent builds the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form's Dispose still runs if disposing the component
        ' container throws.
        Try
            ' A false disposing means the call came from finalization, so managed objects are left
            ' alone. The container can be Nothing when no designer component needed one.
            If disposing AndAlso components IsNot Nothing Then
                ' Disposing the container releases the non-visual components registered in it.
                ' Controls on the form are released by the base Form instead.
                components.Dispose()
            End If
        Finally
            ' The base call disposes the child controls and the window handle, so it must run
            ' last.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control field is declared WithEvents, so a Handles clause on a handler method attaches
    ''' it as soon as the field is assigned.
    ''' </summary>
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnIns As System.Windows.Forms.Button
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    ''' <summary>
    ''' Holds the certificate date chosen by the user. The field is Nothing until
    ''' InitializeComponent assigns it, like every control here.
    ''' </summary>
    Friend WithEvents dtpCertificateDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblTargetYear As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    Friend WithEvents btnCsvIn As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents btnStore As System.Windows.Forms.Button
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    ''' <summary>
    ''' Register grid whose columns are declared below. Code that reads a cell by index depends on
    ''' the column order set at design time, not on the order of these declarations.
    ''' </summary>
    Friend WithEvents dgvRegister As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    ''' <summary>
    ''' row1 to row4 are labels, not grid rows, despite their names.
    ''' </summary>
    Friend WithEvents row1 As System.Windows.Forms.Label
    Friend WithEvents row2 As System.Windows.Forms.Label
    Friend WithEvents row3 As System.Windows.Forms.Label
    Friend WithEvents row4 As System.Windows.Forms.Label
    ''' <summary>
    ''' Separate button from btnCsvIn, which handles the CSV input direction.
    ''' </summary>
    Friend WithEvents btnRecoverCsvOut As System.Windows.Forms.Button
    ''' <summary>
    ''' The only check-box column. Its cells hold Boolean values, or Nothing for an unset cell.
    ''' </summary>
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewCheckBoxColumn
    ''' <summary>
    ''' The only button column. Clicks on it arrive through the grid's cell events, not through a
    ''' Button.Click handler.
    ''' </summary>
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' The field name 通し番号 is a valid VB identifier, so code uses it exactly as written.
    ''' </summary>
    Friend WithEvents 通し番号 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Column numbers are not in sequence (21, 16, 15, 22, 24 …), so a field's number does not give
    ''' its position in the grid.
    ''' </summary>
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' フォーム名称
    ''' </summary>
    Const FRM_NAME As String = "受給資格申請"

    ''' <summary>
    ''' コード管理分類:学校種別
    ''' </summary>
    Const C_CATEGORY_SCHOOL_SYU As String = "学校種別"

    ''' <summary>
    ''' コード管理分類:所得制限・加算の区分
    ''' </summary>
    Const C_CATEGORY_KASAN_KUBUN As String = "所得制限・加算の区分"

    ''' <summary>
    ''' T_JKSDAITYO_TEISHIテーブル対象
    ''' </summary>
    Const T_JKSDAITYO_TEISHI As String = "T_JKSDAITYO_TEISHI"

    ''' <summary>
    ''' データセット
    ''' </summary>
    Dim dstData As DataSet

    ''' <summary>
    ''' 表示判断フラグ
    ''' </summary>
    Dim bDispFlg As Boolean = True

    ''' <summary>
    ''' 上限額マスタ検索結果
    ''' </summary>
    Dim drGendoMaster() As DataRow

    ''' <summary>
    ''' 学校情報DBファイルフルパス
    ''' </summary>
    Dim strSchoolFile As Object = IO.Path.Combine(clsDefine._strConfDbFolder, String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))


    ''' <summary>
    ''' 出力先のパス
    ''' </summary>
    Dim OutputPath As String = IO.Path.Combine(clsDefine._strConfCsvOutFolder, "01_資格認定申請")

    ''' <summary>
    ''' csvファイル名
    ''' </summary>
    Dim strCSVFileName As String = Nothing

    ''' <summary>
    ''' csvファイルフルパス
    ''' </summary>
    Dim strCSVFullFileName As String = Nothing


    ''' <summary>
    ''' 決定ボタンのフラグ
    ''' </summary>
    Dim intDicideFlg As Integer = 0

    ''' <summary>
    ''' 申請No
    ''' </summary>
    Dim iSinseiNo As Integer = 0

    ''' <summary>
    ''' 訂正No
    ''' </summary>
    Dim iModifyNo As Integer = 0

    ''' <summary>
    ''' 所得制限・加算の区分が加算である場合に表示する借入限度額の計算後の実数を格納する
    ''' </summary>
    Dim strGendogaku As String = Nothing

    ''' <summary>
    ''' dgvのRowId
    ''' </summary>
    Dim RowId As Integer = 0

    ''' <summary>
    ''' レポートID
    ''' </summary>
    Dim arReportID As Object = New ArrayList

    ''' <summary>
    ''' レポートパラメータ
    ''' </summary>
    Dim arReportsParam As Object = New ArrayList

End Class

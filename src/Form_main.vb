' Declares the controls of a tabbed main form as event-bound fields, along with a coordinate
' helper and two Short error flags. The constructor runs InitializeComponent before any control is
' used. Dispose releases the components container before the base Form cleans itself up.
Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Form_main
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control field is declared WithEvents, so methods with a Handles clause subscribe to
    ''' that control's events, and assigning a different control to a field moves those
    ''' subscriptions to the new control.
    ''' </summary>
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Cbo_siriW As System.Windows.Forms.ComboBox
    Friend WithEvents Cmd_siriW As System.Windows.Forms.Button
    Friend WithEvents Fra_TP_LW As System.Windows.Forms.GroupBox
    Friend WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Cmd_help As System.Windows.Forms.Button
    Friend WithEvents Cmd_Cancel As System.Windows.Forms.Button
    Friend WithEvents Cmd_OK As System.Windows.Forms.Button
    Friend WithEvents Cmd_syoki As System.Windows.Forms.Button
    Friend WithEvents SwapEndsCheck As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_tanbu As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ObjDEL As System.Windows.Forms.CheckBox
    Friend WithEvents Opt_ObjDraw As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_Draw4P As System.Windows.Forms.RadioButton
    Friend WithEvents Fra_Type As System.Windows.Forms.GroupBox
    Friend WithEvents Opt_Houdo1 As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_keikaku As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_keba2 As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_keba1 As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_gen3 As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_gen2 As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_gen1 As System.Windows.Forms.RadioButton
    Friend WithEvents Fra_kigou As System.Windows.Forms.GroupBox
    Friend WithEvents Lbl_URL As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents CommonDialog1Open As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Group_DrawWait As System.Windows.Forms.GroupBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Combo_Ti As System.Windows.Forms.ComboBox
    Friend WithEvents Chk_Dire As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_BasePt As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Every Form_main instance creates its own Class_coord through this initializer, which runs
    ''' before the constructor body.
    ''' </summary>
    Dim coord As New Class_coord

    '設定読み込み時(セーブデータが無かった場合)のエラー判定ロジック
    'TPB・TPHを入力する前にラインウエイト設定しようとしてエラーが起こる
    Dim setErr1 As Short
    'TPBよりTPH、TPHよりTPBが大きい場合エラーが起こる
    Dim setErr2 As Short

    ''' <summary>
    ''' Every control field starts as Nothing, so touching a control before InitializeComponent runs
    ''' would raise a NullReferenceException.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' When Disposing is False, the call comes from the finalizer, and components is skipped
        ' because it may already be finalized. The Nothing check covers a form whose container was
        ' never created.
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base Dispose runs on both paths, so the Form's own resources are always released.
        MyBase.Dispose(Disposing)
    End Sub

End Class

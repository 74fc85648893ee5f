Partial Friend Class Form_main
    Inherits System.Windows.Forms.Form
#Region " Windows フォーム デザイナで生成されたコード "

	    Friend WithEvents Cmd_Part As System.Windows.Forms.Button
	Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Keikaku As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Gen3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Keba2 As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Gen2 As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Hodo As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Keba1 As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Gen1 As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Kigo As System.Windows.Forms.PictureBox
    Friend WithEvents SSTab1 As System.Windows.Forms.TabControl
	Friend WithEvents Cmd_Save As System.Windows.Forms.Button
	Friend WithEvents Cmd_Load As System.Windows.Forms.Button
	Friend WithEvents Cmd_henka2 As System.Windows.Forms.Button
	Friend WithEvents Cbo_henka2 As System.Windows.Forms.ComboBox
	Friend WithEvents Chk_henka2 As System.Windows.Forms.CheckBox
    Friend WithEvents Opt_pit As System.Windows.Forms.RadioButton
	Friend WithEvents Opt_bunkatu As System.Windows.Forms.RadioButton
	Friend WithEvents Cbo_pit As System.Windows.Forms.ComboBox
	Friend WithEvents Cbo_bunkatu As System.Windows.Forms.ComboBox
	Friend WithEvents Cmd_pit As System.Windows.Forms.Button
	Friend WithEvents Chk_henka As System.Windows.Forms.CheckBox
	Friend WithEvents Cbo_henka As System.Windows.Forms.ComboBox
	Friend WithEvents Cmd_henka As System.Windows.Forms.Button
	Friend WithEvents Lbl_henka2 As System.Windows.Forms.Label
	Friend WithEvents Lbl_henka As System.Windows.Forms.Label
	Friend WithEvents Fra_Drawtyp As System.Windows.Forms.GroupBox
	Friend WithEvents Chk_tateline As System.Windows.Forms.CheckBox
    Friend WithEvents Opt_haba As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_hiritu As System.Windows.Forms.RadioButton
    Friend WithEvents Cbo_TPB As System.Windows.Forms.ComboBox
    Friend WithEvents Cmd_TPB As System.Windows.Forms.Button
    Friend WithEvents Cbo_TPH As System.Windows.Forms.ComboBox
    Friend WithEvents Cmd_TPH As System.Windows.Forms.Button
    Friend WithEvents Cbo_HWritu As System.Windows.Forms.ComboBox
    Friend WithEvents Opt_habakotei As System.Windows.Forms.RadioButton
    Friend WithEvents Cbo_BWritu As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_TPB As System.Windows.Forms.Label
    Friend WithEvents Lbl_TPH As System.Windows.Forms.Label
    Friend WithEvents Lbl_HWritu As System.Windows.Forms.Label
    Friend WithEvents Lbl_BWritu As System.Windows.Forms.Label
    Friend WithEvents Fra_setkigo As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_kataW As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_siriW As System.Windows.Forms.CheckBox
    Friend WithEvents Cbo_kataW As System.Windows.Forms.ComboBox
    Friend WithEvents Cmd_kataW As System.Windows.Forms.Button
#End Region
End Class

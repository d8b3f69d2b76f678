Imports System.Data
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Services

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MenuPage
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents field is exposed by the compiler as a property, so any method in this class
    ''' with a Handles clause naming the control is attached when the field is assigned and detached
    ''' when it is replaced or set to Nothing. Friend access lets other code in the same assembly
    ''' reach the control directly, and every field stays Nothing until it is assigned.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' The LinkAnnx and lnkAnnexure families share suffixes such as 1 to 8, A and 10 to 14; nothing
    ''' in these declarations ties one to its partner beyond that suffix, so renaming one side keeps
    ''' both fields working but loses the visible pairing.
    ''' </summary>
    Friend WithEvents LinkAnnxA As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkAnnx8 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkAnnx7 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkAnnx6 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkAnnx5 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkAnnx4 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkAnnx2 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkAnnx1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkAnnx3 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkAnnexure8 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lnkAnnexure1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkAnnexure2 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkAnnexure4 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkAnnexure5 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkAnnexure6 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkAnnexure7 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkAnnexureA As System.Windows.Forms.LinkLabel
    ''' <summary>
    ''' A LinkLabel raises LinkClicked rather than only Click when its link area is clicked, so
    ''' handlers for these fields normally subscribe to that event.
    ''' </summary>
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' OpenFileDialog is a component, not a control: it appears only when ShowDialog is called, and
    ''' the caller should read FileName only after ShowDialog returns DialogResult.OK.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lblPwd As System.Windows.Forms.Label
    ''' <summary>
    ''' A TextBox shows its text in clear unless PasswordChar or UseSystemPasswordChar is set, so
    ''' masking of txtPwd, txtUPwd and txtDCPwd depends on that property.
    ''' </summary>
    Friend WithEvents txtPwd As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtXml As System.Windows.Forms.TextBox
    ''' <summary>
    ''' FolderBrowserDialog returns the chosen folder through SelectedPath after ShowDialog returns
    ''' OK; OpenFolder and FolderBrowserDialog1 are separate instances, so each remembers its own
    ''' last selection.
    ''' </summary>
    Friend WithEvents OpenFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnUpload As System.Windows.Forms.Button
    ''' <summary>
    ''' A TabPage is shown only after it is added to a TabControl's TabPages collection, and its
    ''' position in that collection, not its number here, sets the tab order.
    ''' </summary>
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents txtURcpt As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtUPwd As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents lblRcpt As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents txtXMLFold As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblIsValid As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread through the message loop, so its handler
    ''' may touch controls directly; it starts disabled and fires only after Enabled is set to True
    ''' or Start is called, at the default Interval of 100 ms unless changed.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PB2 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Declaration order carries no meaning in VB, so lnkAnnexure3 declared here, apart from the
    ''' other lnkAnnexure fields, behaves just as if it were declared among them.
    ''' </summary>
    Friend WithEvents lnkAnnexure3 As System.Windows.Forms.LinkLabel
    Friend WithEvents PB19 As System.Windows.Forms.PictureBox
    Friend WithEvents PB18 As System.Windows.Forms.PictureBox
    Friend WithEvents PB17 As System.Windows.Forms.PictureBox
    Friend WithEvents PB11 As System.Windows.Forms.PictureBox
    Friend WithEvents PB10 As System.Windows.Forms.PictureBox
    Friend WithEvents PB9 As System.Windows.Forms.PictureBox
    Friend WithEvents PB8 As System.Windows.Forms.PictureBox
    Friend WithEvents PB7 As System.Windows.Forms.PictureBox
    Friend WithEvents PB6 As System.Windows.Forms.PictureBox
    Friend WithEvents PB5 As System.Windows.Forms.PictureBox
    Friend WithEvents PB4 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents txtFCRC_ExpectedNoRec As System.Windows.Forms.TextBox
    Friend WithEvents lnkFCRC_PrintRC As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkFCUP_PrintReport As System.Windows.Forms.LinkLabel
    Friend WithEvents lblFCRC_receiptNo As System.Windows.Forms.Label
    Friend WithEvents Label79 As System.Windows.Forms.Label
    ''' <summary>
    ''' Radio buttons with the same parent container uncheck each other automatically while
    ''' AutoCheck is True, so the Yes and No buttons act as one choice only when both sit in the
    ''' same container.
    ''' </summary>
    Friend WithEvents FCRC_RBDigitisedYes As System.Windows.Forms.RadioButton
    Friend WithEvents FCRC_RBDigitisedNo As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox_FCRCDigitised As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents PB16 As System.Windows.Forms.PictureBox
    Friend WithEvents PB15 As System.Windows.Forms.PictureBox
    Friend WithEvents PB14 As System.Windows.Forms.PictureBox
    Friend WithEvents PB13 As System.Windows.Forms.PictureBox
    Friend WithEvents PB12 As System.Windows.Forms.PictureBox
    Friend WithEvents LinkAnnx14 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkAnnx13 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkAnnx12 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkAnnx11 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkAnnx10 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkAnnexure14 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkAnnexure13 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkAnnexure12 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkAnnexure11 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkAnnexure10 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents PB20 As System.Windows.Forms.PictureBox
    Friend WithEvents LinkAnnx17 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkAnnexure17 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents LinkMainForm As System.Windows.Forms.LinkLabel
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Linkmain As System.Windows.Forms.LinkLabel
    Friend WithEvents PB21 As System.Windows.Forms.PictureBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents txtDCPwd As System.Windows.Forms.TextBox
    Friend WithEvents lblDCPwd As System.Windows.Forms.Label
    Friend WithEvents txt_tindr As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents btn_registerdc As System.Windows.Forms.Button
    Friend WithEvents Label50 As System.Windows.Forms.Label
    ''' <summary>
    ''' A ComboBox reports SelectedIndex as -1 and SelectedItem as Nothing when no entry is chosen,
    ''' so code reading either combo must allow for that case.
    ''' </summary>
    Friend WithEvents CMBNew_DigiSign As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' CheckBox exposes both Checked and CheckState; the two agree unless ThreeState is True, when
    ''' Indeterminate also reads as Checked.
    ''' </summary>
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CmbPendingDigiSign As System.Windows.Forms.ComboBox
    Friend WithEvents PB22 As System.Windows.Forms.PictureBox
    Friend WithEvents Linkbranchdetail As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkBranchDetail As System.Windows.Forms.LinkLabel
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents LinkAnnexureC As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkAnnexureB As System.Windows.Forms.LinkLabel
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents LinkAnnxC As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkAnnxB As System.Windows.Forms.LinkLabel
    Friend WithEvents PB23 As System.Windows.Forms.PictureBox
    Friend WithEvents PB24 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Dim at class level declares Private fields, visible in every partial part of MenuPage but
    ''' not outside it; each String field starts as Nothing until some method assigns it.
    ''' </summary>
    Dim DBConnection As String
    Dim SQL As String
    Dim widthX As Single
    ''' <summary>
    ''' Graphics and Font are both IDisposable, so whatever assigns g and fo owns their disposal,
    ''' and a Graphics taken from a control is usable only while that control exists.
    ''' </summary>
    Dim g As Drawing.Graphics
    Dim xmlst As String
    Dim fo As Drawing.Font
    Dim strScroll As String
    ''' <summary>
    ''' SizeF is written unqualified while its neighbours use Drawing.Graphics and Drawing.Font;
    ''' none of this file's Imports covers System.Drawing, so the name resolves through a
    ''' project-level import.
    ''' </summary>
    Dim strwidth As SizeF
    ''' <summary>
    ''' douX is a Double while widthX is a Single, so assigning douX to widthX narrows the value and
    ''' needs an explicit conversion under Option Strict.
    ''' </summary>
    Dim douX As Double
    ''' <summary>
    ''' A Public Const is copied into each caller when it compiles, so another assembly that reads
    ''' ToolVersion keeps the old text until it is rebuilt after this value changes.
    ''' </summary>
    Public Const ToolVersion As String = "TOOL5.0"

    ''' <summary>
    ''' These two fields are typed from the ReturnForm52B namespace and declared WithEvents like the
    ''' controls above, so Handles clauses bind to their events when the fields are assigned.
    ''' </summary>
    Friend WithEvents ConnectQualityView1 As ReturnForm52B.ConnectQualityView
    Friend WithEvents ConnectStateView1 As ReturnForm52B.ConnectStateView
End Class

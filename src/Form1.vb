<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' InitializeComponent sets no properties on this dialog, so it opens with its default
    ''' settings.
    ''' </summary>
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    ''' <summary>
    ''' InitializeComponent presets FileName to the text "OpenFileDialog1", so the dialog shows that
    ''' text in its file name box unless FileName is changed before it is shown.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' The three buttons sit directly on the form rather than in a group box, and take their text
    ''' and position from resources.
    ''' </summary>
    Friend WithEvents ButtonOpen As System.Windows.Forms.Button
    Friend WithEvents ButtonRenew As System.Windows.Forms.Button
    Friend WithEvents ButtonAdd As System.Windows.Forms.Button
    ''' <summary>
    ''' All four combo boxes are DropDownList, so only listed items can be chosen; ComboBox1 gets
    ''' five fixed items from resources.
    ''' </summary>
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' InitializeComponent adds no items to ComboBox2, ComboBox3 or ComboBox4, and a DropDownList
    ''' box accepts no typed text, so nothing can be selected in them until items are added.
    ''' </summary>
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' ComboBox4 lives in GroupBox2 with the date fields, while ComboBox1 to ComboBox3 live in
    ''' GroupBox3.
    ''' </summary>
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    ''' <summary>
    ''' Label14 and Label15 keep a minimum size of 61 by 16 pixels whatever their text is.
    ''' </summary>
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    ''' <summary>
    ''' GroupBox1 contains only Label14, Label15 and Label17.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' GroupBox2 holds all twelve start and end numeric fields, plus ComboBox4 and several labels.
    ''' </summary>
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' InitializeComponent limits the start and end fields to year 1900-2100, month 1-12, day 1-31,
    ''' hour 0-23, and minute and second 0-59.
    ''' </summary>
    Friend WithEvents NumericSYear As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' Both the start and end fields open at year 2014, month 1, day 1, with hour, minute and
    ''' second left at 0, so start and end first show the same moment.
    ''' </summary>
    Friend WithEvents NumericESec As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericEMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericEHour As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericEDay As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericEMonth As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericEYear As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericSMonth As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericSDay As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericSHour As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericSMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericSSec As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' No worker properties are set here, so progress reporting and cancellation support keep their
    ''' default of False.
    ''' </summary>
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' MenuStrip1 is the form's MainMenuStrip; its one Help item holds the Version item as a
    ''' submenu.
    ''' </summary>
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Public cancFlag As Boolean ' キャンセルフラグ


    ''' <summary>
    ''' Values for the Integer flags openFlag, backFlag and limitFlag; all three start at OFFOFF.
    ''' </summary>
    Const OFFOFF As Integer = 0
    ''' <summary>
    ''' Any nonzero value other than 1 matches neither constant, so flag checks should compare
    ''' against these constants and not against arbitrary numbers.
    ''' </summary>
    Const ONON As Integer = 1

    ''' <summary>
    ''' Bounds are inclusive, so this holds 2001 rows by 1 column, indexes 0 to 2000.
    ''' </summary>
    Dim data(2000, 0) As Object '取り出しデータ

    Dim filePath As String ' 読込みファイル
    Dim openFlag As Integer = OFFOFF ' 開く処理してるか？
    Dim staTime As Double
    Dim endTime As Double
    Dim intvalSou As Integer
    Dim staRow As Integer
    Dim endRow As Integer
    Dim staOffset As Integer
    Dim powOffset As Integer
    Dim backFlag As Integer = OFFOFF
    Dim limitFlag As Integer = OFFOFF
    ''' <summary>
    ''' Unlike the private fields above, comp_flag and cancFlag are Public, so code outside the form
    ''' can read or set them.
    ''' </summary>
    Public comp_flag As Boolean = False

    ''' <summary>
    ''' InitializeComponent must run first; every control field is Nothing until it does.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is disposed even if releasing the components
        ' throws.
        Try
            ' Components are released only on an explicit Dispose; when disposing is False they
            ' are left alone.
            If disposing AndAlso components IsNot Nothing Then
                ' InitializeComponent never assigns components, so as shown it stays Nothing and
                ' this call is skipped.
                components.Dispose()
            End If
        Finally
            ' The base Dispose releases the controls in the form's Controls collection along with
            ' their children, such as the group boxes and everything inside them.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ButtonOpen = New System.Windows.Forms.Button()
        Me.ButtonRenew = New System.Windows.Forms.Button()
        Me.ButtonAdd = New System.Windows.Forms.Button()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.NumericSSec = New System.Windows.Forms.NumericUpDown()
        Me.NumericSMin = New System.Windows.Forms.NumericUpDown()
        Me.NumericSHour = New System.Windows.Forms.NumericUpDown()
        Me.NumericSYear = New System.Windows.Forms.NumericUpDown()
        Me.NumericSDay = New System.Windows.Forms.NumericUpDown()
        Me.NumericEYear = New System.Windows.Forms.NumericUpDown()
        Me.NumericSMonth = New System.Windows.Forms.NumericUpDown()
        Me.NumericEMonth = New System.Windows.Forms.NumericUpDown()
        Me.NumericEDay = New System.Windows.Forms.NumericUpDown()
        Me.NumericEHour = New System.Windows.Forms.NumericUpDown()
        Me.NumericEMin = New System.Windows.Forms.NumericUpDown()
        Me.NumericESec = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.NumericSSec, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericSMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericSHour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericSYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericSDay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericEYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericSMonth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericEMonth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericEDay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericEHour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericEMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericESec, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ButtonOpen
        '
        resources.ApplyResources(Me.ButtonOpen, "ButtonOpen")
        Me.ButtonOpen.Name = "ButtonOpen"
        Me.ButtonOpen.UseVisualStyleBackColor = True
        '
        'ButtonRenew
        '
        resources.ApplyResources(Me.ButtonRenew, "ButtonRenew")
        Me.ButtonRenew.Name = "ButtonRenew"
        Me.ButtonRenew.UseVisualStyleBackColor = True
        '
        'ButtonAdd
        '
        resources.ApplyResources(Me.ButtonAdd, "ButtonAdd")
        Me.ButtonAdd.Name = "ButtonAdd"
        Me.ButtonAdd.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBox1, "ComboBox1")
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {resources.GetString("ComboBox1.Items"), resources.GetString("ComboBox1.Items1"), resources.GetString("ComboBox1.Items2"), resources.GetString("ComboBox1.Items3"), resources.GetString("ComboBox1.Items4")})
        Me.ComboBox1.Name = "ComboBox1"
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBox2, "ComboBox2")
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Name = "ComboBox2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'ComboBox3
        '
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBox3, "ComboBox3")
        Me.ComboBox3.Name = "ComboBox3"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'ComboBox4
        '
        Me.ComboBox4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox4.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBox4, "ComboBox4")
        Me.ComboBox4.Name = "ComboBox4"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.MinimumSize = New System.Drawing.Size(61, 16)
        Me.Label14.Name = "Label14"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.MinimumSize = New System.Drawing.Size(61, 16)
        Me.Label15.Name = "Label15"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Name = "Label17"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label15)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.NumericSSec)
        Me.GroupBox2.Controls.Add(Me.NumericSMin)
        Me.GroupBox2.Controls.Add(Me.NumericSHour)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.NumericSYear)
        Me.GroupBox2.Controls.Add(Me.NumericSDay)
        Me.GroupBox2.Controls.Add(Me.NumericEYear)
        Me.GroupBox2.Controls.Add(Me.NumericSMonth)
        Me.GroupBox2.Controls.Add(Me.NumericEMonth)
        Me.GroupBox2.Controls.Add(Me.NumericEDay)
        Me.GroupBox2.Controls.Add(Me.NumericEHour)
        Me.GroupBox2.Controls.Add(Me.NumericEMin)
        Me.GroupBox2.Controls.Add(Me.NumericESec)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.ComboBox4)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label5)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'NumericSSec
        '
        resources.ApplyResources(Me.NumericSSec, "NumericSSec")
        Me.NumericSSec.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.NumericSSec.Name = "NumericSSec"
        '
        'NumericSMin
        '
        resources.ApplyResources(Me.NumericSMin, "NumericSMin")
        Me.NumericSMin.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.NumericSMin.Name = "NumericSMin"
        '
        'NumericSHour
        '
        resources.ApplyResources(Me.NumericSHour, "NumericSHour")
        Me.NumericSHour.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.NumericSHour.Name = "NumericSHour"
        '
        'NumericSYear
        '
        resources.ApplyResources(Me.NumericSYear, "NumericSYear")
        Me.NumericSYear.Maximum = New Decimal(New Integer() {2100, 0, 0, 0})
        Me.NumericSYear.Minimum = New Decimal(New Integer() {1900, 0, 0, 0})
        Me.NumericSYear.Name = "NumericSYear"
        Me.NumericSYear.Value = New Decimal(New Integer() {2014, 0, 0, 0})
        '
        'NumericSDay
        '
        resources.ApplyResources(Me.NumericSDay, "NumericSDay")
        Me.NumericSDay.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.NumericSDay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericSDay.Name = "NumericSDay"
        Me.NumericSDay.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericEYear
        '
        resources.ApplyResources(Me.NumericEYear, "NumericEYear")
        Me.NumericEYear.Maximum = New Decimal(New Integer() {2100, 0, 0, 0})
        Me.NumericEYear.Minimum = New Decimal(New Integer() {1900, 0, 0, 0})
        Me.NumericEYear.Name = "NumericEYear"
        Me.NumericEYear.Value = New Decimal(New Integer() {2014, 0, 0, 0})
        '
        'NumericSMonth
        '
        resources.ApplyResources(Me.NumericSMonth, "NumericSMonth")
        Me.NumericSMonth.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.NumericSMonth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericSMonth.Name = "NumericSMonth"
        Me.NumericSMonth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericEMonth
        '
        resources.ApplyResources(Me.NumericEMonth, "NumericEMonth")
        Me.NumericEMonth.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.NumericEMonth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericEMonth.Name = "NumericEMonth"
        Me.NumericEMonth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericEDay
        '
        resources.ApplyResources(Me.NumericEDay, "NumericEDay")
        Me.NumericEDay.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.NumericEDay.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericEDay.Name = "NumericEDay"
        Me.NumericEDay.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericEHour
        '
        resources.ApplyResources(Me.NumericEHour, "NumericEHour")
        Me.NumericEHour.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.NumericEHour.Name = "NumericEHour"
        '
        'NumericEMin
        '
        resources.ApplyResources(Me.NumericEMin, "NumericEMin")
        Me.NumericEMin.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.NumericEMin.Name = "NumericEMin"
        '
        'NumericESec
        '
        resources.ApplyResources(Me.NumericESec, "NumericESec")
        Me.NumericESec.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.NumericESec.Name = "NumericESec"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ComboBox3)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.ComboBox1)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.ComboBox2)
        Me.GroupBox3.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'MenuStrip1
        '
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VersionToolStripMenuItem})
        resources.ApplyResources(Me.HelpToolStripMenuItem, "HelpToolStripMenuItem")
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        '
        'VersionToolStripMenuItem
        '
        Me.VersionToolStripMenuItem.Name = "VersionToolStripMenuItem"
        resources.ApplyResources(Me.VersionToolStripMenuItem, "VersionToolStripMenuItem")
        '
        'Form1
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ButtonAdd)
        Me.Controls.Add(Me.ButtonRenew)
        Me.Controls.Add(Me.ButtonOpen)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.NumericSSec, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericSMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericSHour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericSYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericSDay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericEYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericSMonth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericEMonth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericEDay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericEHour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericEMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericESec, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend WithEvents chkLayout As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nudCollumn As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents nudSheet As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkHojosen As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rdoHyoujun As System.Windows.Forms.RadioButton
    Friend WithEvents rdoKeisen As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents nudRowHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents nudRows As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents nudRightRows As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents nudRaitio As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents nudTextH As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents nudScale As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnJwOut As System.Windows.Forms.Button
    Friend WithEvents btnAcadOut As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.chkLayout = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.nudCollumn = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.nudSheet = New System.Windows.Forms.NumericUpDown()
        Me.chkHojosen = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rdoHyoujun = New System.Windows.Forms.RadioButton()
        Me.rdoKeisen = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.nudRowHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.nudRows = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.nudRightRows = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.nudRaitio = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.nudTextH = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.nudScale = New System.Windows.Forms.NumericUpDown()
        Me.btnJwOut = New System.Windows.Forms.Button()
        Me.btnAcadOut = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'chkLayout
        '
        Me.chkLayout.AutoSize = True
        Me.chkLayout.Location = New System.Drawing.Point(12, 12)
        Me.chkLayout.Name = "chkLayout"
        Me.chkLayout.Text = "レイアウト"
        Me.chkLayout.Checked = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "段数"
        '
        'nudCollumn
        '
        Me.nudCollumn.Location = New System.Drawing.Point(140, 40)
        Me.nudCollumn.Name = "nudCollumn"
        Me.nudCollumn.Size = New System.Drawing.Size(100, 19)
        Me.nudCollumn.Minimum = 2D
        Me.nudCollumn.Maximum = 4D
        Me.nudCollumn.Increment = 2D
        Me.nudCollumn.Value = 2D
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "出力シート"
        '
        'nudSheet
        '
        Me.nudSheet.Location = New System.Drawing.Point(140, 68)
        Me.nudSheet.Name = "nudSheet"
        Me.nudSheet.Size = New System.Drawing.Size(100, 19)
        Me.nudSheet.Minimum = 1D
        Me.nudSheet.Maximum = 999D
        Me.nudSheet.Value = 1D
        '
        'chkHojosen
        '
        Me.chkHojosen.AutoSize = True
        Me.chkHojosen.Location = New System.Drawing.Point(12, 96)
        Me.chkHojosen.Name = "chkHojosen"
        Me.chkHojosen.Text = "補助線"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 128)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "図枠"
        '
        'rdoHyoujun
        '
        Me.rdoHyoujun.Size = New System.Drawing.Size(56, 20)
        Me.rdoHyoujun.Location = New System.Drawing.Point(140, 124)
        Me.rdoHyoujun.Name = "rdoHyoujun"
        Me.rdoHyoujun.Text = "標準"
        Me.rdoHyoujun.Checked = True
        '
        'rdoKeisen
        '
        Me.rdoKeisen.Size = New System.Drawing.Size(70, 20)
        Me.rdoKeisen.Location = New System.Drawing.Point(196, 124)
        Me.rdoKeisen.Name = "rdoKeisen"
        Me.rdoKeisen.Text = "罫線枠"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 156)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "行高 mm"
        '
        'nudRowHeight
        '
        Me.nudRowHeight.Location = New System.Drawing.Point(140, 152)
        Me.nudRowHeight.Name = "nudRowHeight"
        Me.nudRowHeight.Size = New System.Drawing.Size(100, 19)
        Me.nudRowHeight.DecimalPlaces = 1
        Me.nudRowHeight.Increment = 0.5D
        Me.nudRowHeight.Value = 7D
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 184)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "行数"
        '
        'nudRows
        '
        Me.nudRows.Location = New System.Drawing.Point(140, 180)
        Me.nudRows.Name = "nudRows"
        Me.nudRows.Size = New System.Drawing.Size(100, 19)
        Me.nudRows.Minimum = 1D
        Me.nudRows.Maximum = 999D
        Me.nudRows.Value = 76D
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 212)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "右段行数"
        '
        'nudRightRows
        '
        Me.nudRightRows.Location = New System.Drawing.Point(140, 208)
        Me.nudRightRows.Name = "nudRightRows"
        Me.nudRightRows.Size = New System.Drawing.Size(100, 19)
        Me.nudRightRows.Minimum = 1D
        Me.nudRightRows.Maximum = 999D
        Me.nudRightRows.Value = 60D
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 240)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "表倍率"
        '
        'nudRaitio
        '
        Me.nudRaitio.Location = New System.Drawing.Point(140, 236)
        Me.nudRaitio.Name = "nudRaitio"
        Me.nudRaitio.Size = New System.Drawing.Size(100, 19)
        Me.nudRaitio.DecimalPlaces = 2
        Me.nudRaitio.Increment = 0.1D
        Me.nudRaitio.Value = 1D
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 268)
        Me.Label8.Name = "Label8"
        Me.Label8.Text = "AutoCAD 文字高 mm"
        '
        'nudTextH
        '
        Me.nudTextH.Location = New System.Drawing.Point(140, 264)
        Me.nudTextH.Name = "nudTextH"
        Me.nudTextH.Size = New System.Drawing.Size(100, 19)
        Me.nudTextH.DecimalPlaces = 1
        Me.nudTextH.Increment = 0.5D
        Me.nudTextH.Value = 3.5D
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 296)
        Me.Label9.Name = "Label9"
        Me.Label9.Text = "縮尺 1/"
        '
        'nudScale
        '
        Me.nudScale.Location = New System.Drawing.Point(140, 292)
        Me.nudScale.Name = "nudScale"
        Me.nudScale.Size = New System.Drawing.Size(100, 19)
        Me.nudScale.Minimum = 1D
        Me.nudScale.Maximum = 100000D
        Me.nudScale.Value = 100D
        '
        'btnJwOut
        '
        Me.btnJwOut.Location = New System.Drawing.Point(12, 328)
        Me.btnJwOut.Name = "btnJwOut"
        Me.btnJwOut.Size = New System.Drawing.Size(110, 28)
        Me.btnJwOut.Text = "Jw_cad出力"
        '
        'btnAcadOut
        '
        Me.btnAcadOut.Location = New System.Drawing.Point(140, 328)
        Me.btnAcadOut.Name = "btnAcadOut"
        Me.btnAcadOut.Size = New System.Drawing.Size(110, 28)
        Me.btnAcadOut.Text = "AutoCAD出力"
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(264, 368)
        Me.Controls.Add(Me.chkLayout)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.nudCollumn)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.nudSheet)
        Me.Controls.Add(Me.chkHojosen)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.rdoHyoujun)
        Me.Controls.Add(Me.rdoKeisen)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.nudRowHeight)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.nudRows)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.nudRightRows)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.nudRaitio)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.nudTextH)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.nudScale)
        Me.Controls.Add(Me.btnJwOut)
        Me.Controls.Add(Me.btnAcadOut)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "JwwWordLayout"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintSettingDialog
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkPrintGridLines = New System.Windows.Forms.CheckBox()
        Me.grpVisibleSettings = New System.Windows.Forms.GroupBox()
        Me.chkShowMargins = New System.Windows.Forms.CheckBox()
        Me.rdoDownThenOver = New System.Windows.Forms.RadioButton()
        Me.rdoOverThenDown = New System.Windows.Forms.RadioButton()
        Me.grpPagingOrder = New System.Windows.Forms.GroupBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.numScale = New System.Windows.Forms.NumericUpDown()
        Me.labPercentNormalSize = New System.Windows.Forms.Label()
        Me.grpScaling = New System.Windows.Forms.GroupBox()
        Me.fitToHeight = New System.Windows.Forms.NumericUpDown()
        Me.fitToWidth = New System.Windows.Forms.NumericUpDown()
        Me.rbFitTo = New System.Windows.Forms.RadioButton()
        Me.rbAdjustTo = New System.Windows.Forms.RadioButton()
        Me.btnPaperSetup = New System.Windows.Forms.Button()
        Me.txtPaperSize = New System.Windows.Forms.TextBox()
        Me.labPaperSize = New System.Windows.Forms.Label()
        Me.grpPaper = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.MarginTop = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MarginBottom = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MarginRight = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MarginLeft = New System.Windows.Forms.NumericUpDown()
        Me.PaperSizes = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnLandScape = New System.Windows.Forms.RadioButton()
        Me.btnPortain = New System.Windows.Forms.RadioButton()
        Me.chkPageNumbering = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkCenterHorizontally = New System.Windows.Forms.CheckBox()
        Me.chkCenterVertically = New System.Windows.Forms.CheckBox()
        Me.grpVisibleSettings.SuspendLayout()
        Me.grpPagingOrder.SuspendLayout()
        CType(Me.numScale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScaling.SuspendLayout()
        CType(Me.fitToHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fitToWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPaper.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.MarginTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MarginBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MarginRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MarginLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkPrintGridLines
        '
        Me.chkPrintGridLines.AutoSize = True
        Me.chkPrintGridLines.Location = New System.Drawing.Point(18, 53)
        Me.chkPrintGridLines.Name = "chkPrintGridLines"
        Me.chkPrintGridLines.Size = New System.Drawing.Size(125, 17)
        Me.chkPrintGridLines.TabIndex = 1
        Me.chkPrintGridLines.Text = "Показати лінії сітки"
        Me.chkPrintGridLines.UseVisualStyleBackColor = True
        '
        'grpVisibleSettings
        '
        Me.grpVisibleSettings.Controls.Add(Me.chkShowMargins)
        Me.grpVisibleSettings.Controls.Add(Me.chkPrintGridLines)
        Me.grpVisibleSettings.Location = New System.Drawing.Point(330, 8)
        Me.grpVisibleSettings.Name = "grpVisibleSettings"
        Me.grpVisibleSettings.Size = New System.Drawing.Size(170, 124)
        Me.grpVisibleSettings.TabIndex = 3
        Me.grpVisibleSettings.TabStop = False
        Me.grpVisibleSettings.Text = "Вигляд"
        '
        'chkShowMargins
        '
        Me.chkShowMargins.AutoSize = True
        Me.chkShowMargins.Location = New System.Drawing.Point(18, 30)
        Me.chkShowMargins.Name = "chkShowMargins"
        Me.chkShowMargins.Size = New System.Drawing.Size(115, 17)
        Me.chkShowMargins.TabIndex = 0
        Me.chkShowMargins.Text = "Показати границі"
        Me.chkShowMargins.UseVisualStyleBackColor = True
        '
        'rdoDownThenOver
        '
        Me.rdoDownThenOver.AutoSize = True
        Me.rdoDownThenOver.Location = New System.Drawing.Point(14, 38)
        Me.rdoDownThenOver.Name = "rdoDownThenOver"
        Me.rdoDownThenOver.Size = New System.Drawing.Size(92, 17)
        Me.rdoDownThenOver.TabIndex = 0
        Me.rdoDownThenOver.TabStop = True
        Me.rdoDownThenOver.Text = "Вниз, вправо"
        Me.rdoDownThenOver.UseVisualStyleBackColor = True
        '
        'rdoOverThenDown
        '
        Me.rdoOverThenDown.AutoSize = True
        Me.rdoOverThenDown.Location = New System.Drawing.Point(163, 38)
        Me.rdoOverThenDown.Name = "rdoOverThenDown"
        Me.rdoOverThenDown.Size = New System.Drawing.Size(92, 17)
        Me.rdoOverThenDown.TabIndex = 1
        Me.rdoOverThenDown.TabStop = True
        Me.rdoOverThenDown.Text = "Вправо, вниз"
        Me.rdoOverThenDown.UseVisualStyleBackColor = True
        '
        'grpPagingOrder
        '
        Me.grpPagingOrder.Controls.Add(Me.rdoDownThenOver)
        Me.grpPagingOrder.Controls.Add(Me.rdoOverThenDown)
        Me.grpPagingOrder.Location = New System.Drawing.Point(9, 138)
        Me.grpPagingOrder.Name = "grpPagingOrder"
        Me.grpPagingOrder.Size = New System.Drawing.Size(317, 80)
        Me.grpPagingOrder.TabIndex = 4
        Me.grpPagingOrder.TabStop = False
        Me.grpPagingOrder.Text = "Послідовність виведення сторінок"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(411, 295)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Відмова"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(330, 295)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "ОК"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'numScale
        '
        Me.numScale.Location = New System.Drawing.Point(106, 31)
        Me.numScale.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.numScale.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numScale.Name = "numScale"
        Me.numScale.Size = New System.Drawing.Size(56, 20)
        Me.numScale.TabIndex = 1
        Me.numScale.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'labPercentNormalSize
        '
        Me.labPercentNormalSize.AutoSize = True
        Me.labPercentNormalSize.Location = New System.Drawing.Point(164, 33)
        Me.labPercentNormalSize.Name = "labPercentNormalSize"
        Me.labPercentNormalSize.Size = New System.Drawing.Size(146, 13)
        Me.labPercentNormalSize.TabIndex = 0
        Me.labPercentNormalSize.Text = "% від натуральної величини"
        '
        'grpScaling
        '
        Me.grpScaling.Controls.Add(Me.fitToHeight)
        Me.grpScaling.Controls.Add(Me.fitToWidth)
        Me.grpScaling.Controls.Add(Me.rbFitTo)
        Me.grpScaling.Controls.Add(Me.rbAdjustTo)
        Me.grpScaling.Controls.Add(Me.numScale)
        Me.grpScaling.Controls.Add(Me.labPercentNormalSize)
        Me.grpScaling.Location = New System.Drawing.Point(9, 224)
        Me.grpScaling.Name = "grpScaling"
        Me.grpScaling.Size = New System.Drawing.Size(317, 100)
        Me.grpScaling.TabIndex = 1
        Me.grpScaling.TabStop = False
        Me.grpScaling.Text = "Масштаб"
        '
        'fitToHeight
        '
        Me.fitToHeight.Location = New System.Drawing.Point(171, 57)
        Me.fitToHeight.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.fitToHeight.Name = "fitToHeight"
        Me.fitToHeight.Size = New System.Drawing.Size(56, 20)
        Me.fitToHeight.TabIndex = 4
        Me.fitToHeight.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'fitToWidth
        '
        Me.fitToWidth.Location = New System.Drawing.Point(107, 57)
        Me.fitToWidth.Name = "fitToWidth"
        Me.fitToWidth.Size = New System.Drawing.Size(56, 20)
        Me.fitToWidth.TabIndex = 3
        Me.fitToWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'rbFitTo
        '
        Me.rbFitTo.AutoSize = True
        Me.rbFitTo.Location = New System.Drawing.Point(11, 56)
        Me.rbFitTo.Name = "rbFitTo"
        Me.rbFitTo.Size = New System.Drawing.Size(97, 17)
        Me.rbFitTo.TabIndex = 2
        Me.rbFitTo.TabStop = True
        Me.rbFitTo.Text = "Розмістити на"
        Me.rbFitTo.UseVisualStyleBackColor = True
        '
        'rbAdjustTo
        '
        Me.rbAdjustTo.AutoSize = True
        Me.rbAdjustTo.Location = New System.Drawing.Point(11, 33)
        Me.rbAdjustTo.Name = "rbAdjustTo"
        Me.rbAdjustTo.Size = New System.Drawing.Size(94, 17)
        Me.rbAdjustTo.TabIndex = 0
        Me.rbAdjustTo.TabStop = True
        Me.rbAdjustTo.Text = "Установити в"
        Me.rbAdjustTo.UseVisualStyleBackColor = True
        '
        'btnPaperSetup
        '
        Me.btnPaperSetup.Location = New System.Drawing.Point(390, 253)
        Me.btnPaperSetup.Name = "btnPaperSetup"
        Me.btnPaperSetup.Size = New System.Drawing.Size(96, 25)
        Me.btnPaperSetup.TabIndex = 2
        Me.btnPaperSetup.Text = "Налаштування"
        Me.btnPaperSetup.UseVisualStyleBackColor = True
        Me.btnPaperSetup.Visible = False
        '
        'txtPaperSize
        '
        Me.txtPaperSize.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPaperSize.Location = New System.Drawing.Point(147, 28)
        Me.txtPaperSize.Name = "txtPaperSize"
        Me.txtPaperSize.ReadOnly = True
        Me.txtPaperSize.Size = New System.Drawing.Size(94, 13)
        Me.txtPaperSize.TabIndex = 1
        Me.txtPaperSize.TabStop = False
        '
        'labPaperSize
        '
        Me.labPaperSize.AutoSize = True
        Me.labPaperSize.Location = New System.Drawing.Point(8, 28)
        Me.labPaperSize.Name = "labPaperSize"
        Me.labPaperSize.Size = New System.Drawing.Size(45, 13)
        Me.labPaperSize.TabIndex = 0
        Me.labPaperSize.Text = "Розмір:"
        '
        'grpPaper
        '
        Me.grpPaper.Controls.Add(Me.GroupBox3)
        Me.grpPaper.Controls.Add(Me.PaperSizes)
        Me.grpPaper.Controls.Add(Me.GroupBox2)
        Me.grpPaper.Controls.Add(Me.txtPaperSize)
        Me.grpPaper.Controls.Add(Me.labPaperSize)
        Me.grpPaper.Location = New System.Drawing.Point(9, 8)
        Me.grpPaper.Name = "grpPaper"
        Me.grpPaper.Size = New System.Drawing.Size(317, 124)
        Me.grpPaper.TabIndex = 0
        Me.grpPaper.TabStop = False
        Me.grpPaper.Text = "Бумага"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.MarginTop)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.MarginBottom)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.MarginRight)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.MarginLeft)
        Me.GroupBox3.Location = New System.Drawing.Point(111, 50)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(198, 68)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Поля (мм)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(97, 44)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(45, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "верхнє:"
        '
        'MarginTop
        '
        Me.MarginTop.Location = New System.Drawing.Point(143, 42)
        Me.MarginTop.Name = "MarginTop"
        Me.MarginTop.Size = New System.Drawing.Size(46, 20)
        Me.MarginTop.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "нижнє:"
        '
        'MarginBottom
        '
        Me.MarginBottom.Location = New System.Drawing.Point(49, 42)
        Me.MarginBottom.Name = "MarginBottom"
        Me.MarginBottom.Size = New System.Drawing.Size(46, 20)
        Me.MarginBottom.TabIndex = 10
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(97, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "праве:"
        '
        'MarginRight
        '
        Me.MarginRight.Location = New System.Drawing.Point(143, 16)
        Me.MarginRight.Name = "MarginRight"
        Me.MarginRight.Size = New System.Drawing.Size(46, 20)
        Me.MarginRight.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "ліве:"
        '
        'MarginLeft
        '
        Me.MarginLeft.Location = New System.Drawing.Point(49, 16)
        Me.MarginLeft.Name = "MarginLeft"
        Me.MarginLeft.Size = New System.Drawing.Size(46, 20)
        Me.MarginLeft.TabIndex = 0
        '
        'PaperSizes
        '
        Me.PaperSizes.FormattingEnabled = True
        Me.PaperSizes.Location = New System.Drawing.Point(59, 23)
        Me.PaperSizes.Name = "PaperSizes"
        Me.PaperSizes.Size = New System.Drawing.Size(82, 21)
        Me.PaperSizes.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnLandScape)
        Me.GroupBox2.Controls.Add(Me.btnPortain)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 50)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(94, 68)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Орієнтація"
        '
        'btnLandScape
        '
        Me.btnLandScape.AutoSize = True
        Me.btnLandScape.Location = New System.Drawing.Point(6, 42)
        Me.btnLandScape.Name = "btnLandScape"
        Me.btnLandScape.Size = New System.Drawing.Size(76, 17)
        Me.btnLandScape.TabIndex = 1
        Me.btnLandScape.TabStop = True
        Me.btnLandScape.Text = "Альбомна"
        Me.btnLandScape.UseVisualStyleBackColor = True
        '
        'btnPortain
        '
        Me.btnPortain.AutoSize = True
        Me.btnPortain.Location = New System.Drawing.Point(6, 19)
        Me.btnPortain.Name = "btnPortain"
        Me.btnPortain.Size = New System.Drawing.Size(64, 17)
        Me.btnPortain.TabIndex = 0
        Me.btnPortain.TabStop = True
        Me.btnPortain.Text = "Книжна"
        Me.btnPortain.UseVisualStyleBackColor = True
        '
        'chkPageNumbering
        '
        Me.chkPageNumbering.AutoSize = True
        Me.chkPageNumbering.Location = New System.Drawing.Point(348, 233)
        Me.chkPageNumbering.Name = "chkPageNumbering"
        Me.chkPageNumbering.Size = New System.Drawing.Size(125, 17)
        Me.chkPageNumbering.TabIndex = 5
        Me.chkPageNumbering.Text = "Нумерація сторінок"
        Me.chkPageNumbering.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkCenterHorizontally)
        Me.GroupBox1.Controls.Add(Me.chkCenterVertically)
        Me.GroupBox1.Location = New System.Drawing.Point(330, 144)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(170, 74)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Центрувати на сторінці"
        '
        'chkCenterHorizontally
        '
        Me.chkCenterHorizontally.AutoSize = True
        Me.chkCenterHorizontally.Location = New System.Drawing.Point(18, 23)
        Me.chkCenterHorizontally.Name = "chkCenterHorizontally"
        Me.chkCenterHorizontally.Size = New System.Drawing.Size(103, 17)
        Me.chkCenterHorizontally.TabIndex = 0
        Me.chkCenterHorizontally.Text = "Горизонтально"
        Me.chkCenterHorizontally.UseVisualStyleBackColor = True
        '
        'chkCenterVertically
        '
        Me.chkCenterVertically.AutoSize = True
        Me.chkCenterVertically.Location = New System.Drawing.Point(18, 46)
        Me.chkCenterVertically.Name = "chkCenterVertically"
        Me.chkCenterVertically.Size = New System.Drawing.Size(92, 17)
        Me.chkCenterVertically.TabIndex = 1
        Me.chkCenterVertically.Text = "Вертикально"
        Me.chkCenterVertically.UseVisualStyleBackColor = True
        '
        'PrintSettingDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(506, 336)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnPaperSetup)
        Me.Controls.Add(Me.chkPageNumbering)
        Me.Controls.Add(Me.grpVisibleSettings)
        Me.Controls.Add(Me.grpPagingOrder)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpScaling)
        Me.Controls.Add(Me.grpPaper)
        Me.Name = "PrintSettingDialog"
        Me.Text = "Параметри друку"
        Me.grpVisibleSettings.ResumeLayout(False)
        Me.grpVisibleSettings.PerformLayout()
        Me.grpPagingOrder.ResumeLayout(False)
        Me.grpPagingOrder.PerformLayout()
        CType(Me.numScale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpScaling.ResumeLayout(False)
        Me.grpScaling.PerformLayout()
        CType(Me.fitToHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fitToWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPaper.ResumeLayout(False)
        Me.grpPaper.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.MarginTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MarginBottom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MarginRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MarginLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents chkPrintGridLines As System.Windows.Forms.CheckBox
    Private WithEvents grpVisibleSettings As System.Windows.Forms.GroupBox
    Private WithEvents chkShowMargins As System.Windows.Forms.CheckBox
    Private WithEvents rdoDownThenOver As System.Windows.Forms.RadioButton
    Private WithEvents rdoOverThenDown As System.Windows.Forms.RadioButton
    Private WithEvents grpPagingOrder As System.Windows.Forms.GroupBox
    Private WithEvents btnCancel As System.Windows.Forms.Button
    Private WithEvents btnOK As System.Windows.Forms.Button
    Private WithEvents numScale As System.Windows.Forms.NumericUpDown
    Private WithEvents labPercentNormalSize As System.Windows.Forms.Label
    Private WithEvents grpScaling As System.Windows.Forms.GroupBox
    Private WithEvents btnPaperSetup As System.Windows.Forms.Button
    Private WithEvents txtPaperSize As System.Windows.Forms.TextBox
    Private WithEvents labPaperSize As System.Windows.Forms.Label
    Private WithEvents grpPaper As System.Windows.Forms.GroupBox
    Friend WithEvents fitToHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents fitToWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents rbFitTo As System.Windows.Forms.RadioButton
    Friend WithEvents rbAdjustTo As System.Windows.Forms.RadioButton
    Friend WithEvents chkPageNumbering As System.Windows.Forms.CheckBox
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents chkCenterHorizontally As System.Windows.Forms.CheckBox
    Private WithEvents chkCenterVertically As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnLandScape As System.Windows.Forms.RadioButton
    Friend WithEvents btnPortain As System.Windows.Forms.RadioButton
    Friend WithEvents PaperSizes As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents MarginLeft As System.Windows.Forms.NumericUpDown
    Private WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents MarginTop As System.Windows.Forms.NumericUpDown
    Private WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MarginBottom As System.Windows.Forms.NumericUpDown
    Private WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MarginRight As System.Windows.Forms.NumericUpDown
    Private WithEvents Label1 As System.Windows.Forms.Label

End Class

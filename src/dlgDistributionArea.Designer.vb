<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgDistributionArea
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        TableLayoutPanel1 = New TableLayoutPanel()
        Cancel_Button = New Button()
        OK_Button = New Button()
        lblInFile = New Label()
        txtInFile = New TextBox()
        txtOutFile = New TextBox()
        lblOutFile = New Label()
        btnBrowseInFile = New Button()
        btnBrowseOutFile = New Button()
        OpenFileDialog1 = New OpenFileDialog()
        SaveFileDialog1 = New SaveFileDialog()
        rbMultiTaxonOneFile = New RadioButton()
        rbOneTaxonSubsample = New RadioButton()
        lblOneTaxonSubsample = New Label()
        txtSubsampleN = New TextBox()
        btnHelp = New Button()
        gbInFileOption = New GroupBox()
        btnHelpExtraCol = New Button()
        txtColIndex = New TextBox()
        chkInFileExtraCol = New CheckBox()
        chkHasHeader = New CheckBox()
        rbSpaceSeparated = New RadioButton()
        rbTabSeparated = New RadioButton()
        rbCommaSeparated = New RadioButton()
        gbArea = New GroupBox()
        rbAsymptoticArea = New RadioButton()
        rbMinBoundRec = New RadioButton()
        rbConvexHull = New RadioButton()
        TableLayoutPanel1.SuspendLayout()
        gbInFileOption.SuspendLayout()
        gbArea.SuspendLayout()
        SuspendLayout()
        ' 
        ' TableLayoutPanel1
        ' 
        TableLayoutPanel1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        TableLayoutPanel1.ColumnCount = 2
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50F))
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50F))
        TableLayoutPanel1.Controls.Add(Cancel_Button, 1, 0)
        TableLayoutPanel1.Controls.Add(OK_Button, 0, 0)
        TableLayoutPanel1.Location = New Point(534, 334)
        TableLayoutPanel1.Margin = New Padding(4, 3, 4, 3)
        TableLayoutPanel1.Name = "TableLayoutPanel1"
        TableLayoutPanel1.RowCount = 1
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Absolute, 20F))
        TableLayoutPanel1.Size = New Size(170, 40)
        TableLayoutPanel1.TabIndex = 0
        ' 
        ' Cancel_Button
        ' 
        Cancel_Button.Anchor = AnchorStyles.None
        Cancel_Button.DialogResult = DialogResult.Cancel
        Cancel_Button.Location = New Point(89, 7)
        Cancel_Button.Margin = New Padding(4, 3, 4, 3)
        Cancel_Button.Name = "Cancel_Button"
        Cancel_Button.Size = New Size(77, 25)
        Cancel_Button.TabIndex = 1
        Cancel_Button.Text = "Cancel"
        ' 
        ' OK_Button
        ' 
        OK_Button.Anchor = AnchorStyles.None
        OK_Button.Location = New Point(4, 7)
        OK_Button.Margin = New Padding(4, 3, 4, 3)
        OK_Button.Name = "OK_Button"
        OK_Button.Size = New Size(77, 25)
        OK_Button.TabIndex = 0
        OK_Button.Text = "OK"
        ' 
        ' lblInFile
        ' 
        lblInFile.AutoSize = True
        lblInFile.Location = New Point(4, 8)
        lblInFile.Margin = New Padding(4, 0, 4, 0)
        lblInFile.Name = "lblInFile"
        lblInFile.Size = New Size(54, 15)
        lblInFile.TabIndex = 1
        lblInFile.Text = "Input file"
        ' 
        ' txtInFile
        ' 
        txtInFile.Location = New Point(65, 5)
        txtInFile.Margin = New Padding(4, 3, 4, 3)
        txtInFile.Name = "txtInFile"
        txtInFile.Size = New Size(564, 23)
        txtInFile.TabIndex = 2
        ' 
        ' txtOutFile
        ' 
        txtOutFile.Location = New Point(76, 172)
        txtOutFile.Margin = New Padding(4, 3, 4, 3)
        txtOutFile.Name = "txtOutFile"
        txtOutFile.Size = New Size(553, 23)
        txtOutFile.TabIndex = 3
        ' 
        ' lblOutFile
        ' 
        lblOutFile.AutoSize = True
        lblOutFile.Location = New Point(15, 175)
        lblOutFile.Margin = New Padding(4, 0, 4, 0)
        lblOutFile.Name = "lblOutFile"
        lblOutFile.Size = New Size(64, 15)
        lblOutFile.TabIndex = 4
        lblOutFile.Text = "Output file"
        ' 
        ' btnBrowseInFile
        ' 
        btnBrowseInFile.Location = New Point(637, 2)
        btnBrowseInFile.Margin = New Padding(4, 3, 4, 3)
        btnBrowseInFile.Name = "btnBrowseInFile"
        btnBrowseInFile.Size = New Size(66, 27)
        btnBrowseInFile.TabIndex = 5
        btnBrowseInFile.Text = "Browse"
        btnBrowseInFile.UseVisualStyleBackColor = True
        ' 
        ' btnBrowseOutFile
        ' 
        btnBrowseOutFile.Location = New Point(637, 168)
        btnBrowseOutFile.Margin = New Padding(4, 3, 4, 3)
        btnBrowseOutFile.Name = "btnBrowseOutFile"
        btnBrowseOutFile.Size = New Size(66, 27)
        btnBrowseOutFile.TabIndex = 6
        btnBrowseOutFile.Text = "Browse"
        btnBrowseOutFile.UseVisualStyleBackColor = True
        ' 
        ' OpenFileDialog1
        ' 
        OpenFileDialog1.FileName = "OpenFileDialog1"
        ' 
        ' rbMultiTaxonOneFile
        ' 
        rbMultiTaxonOneFile.AutoSize = True
        rbMultiTaxonOneFile.Checked = True
        rbMultiTaxonOneFile.Location = New Point(25, 220)
        rbMultiTaxonOneFile.Margin = New Padding(4, 3, 4, 3)
        rbMultiTaxonOneFile.Name = "rbMultiTaxonOneFile"
        rbMultiTaxonOneFile.Size = New Size(201, 19)
        rbMultiTaxonOneFile.TabIndex = 24
        rbMultiTaxonOneFile.TabStop = True
        rbMultiTaxonOneFile.Text = "One or multiple taxons in one file"
        rbMultiTaxonOneFile.UseVisualStyleBackColor = True
        ' 
        ' rbOneTaxonSubsample
        ' 
        rbOneTaxonSubsample.AutoSize = True
        rbOneTaxonSubsample.Location = New Point(25, 255)
        rbOneTaxonSubsample.Margin = New Padding(4, 3, 4, 3)
        rbOneTaxonSubsample.Name = "rbOneTaxonSubsample"
        rbOneTaxonSubsample.Size = New Size(178, 19)
        rbOneTaxonSubsample.TabIndex = 25
        rbOneTaxonSubsample.Text = "Subsample a single taxon file"
        rbOneTaxonSubsample.UseVisualStyleBackColor = True
        ' 
        ' lblOneTaxonSubsample
        ' 
        lblOneTaxonSubsample.AutoSize = True
        lblOneTaxonSubsample.Location = New Point(49, 277)
        lblOneTaxonSubsample.Margin = New Padding(4, 0, 4, 0)
        lblOneTaxonSubsample.Name = "lblOneTaxonSubsample"
        lblOneTaxonSubsample.Size = New Size(191, 15)
        lblOneTaxonSubsample.TabIndex = 26
        lblOneTaxonSubsample.Text = "Enter subsample n's, e.g., 12, 13, 40"
        ' 
        ' txtSubsampleN
        ' 
        txtSubsampleN.Location = New Point(53, 296)
        txtSubsampleN.Margin = New Padding(4, 3, 4, 3)
        txtSubsampleN.Name = "txtSubsampleN"
        txtSubsampleN.Size = New Size(205, 23)
        txtSubsampleN.TabIndex = 27
        ' 
        ' btnHelp
        ' 
        btnHelp.Location = New Point(449, 341)
        btnHelp.Name = "btnHelp"
        btnHelp.Size = New Size(68, 26)
        btnHelp.TabIndex = 28
        btnHelp.Text = "Help"
        btnHelp.UseVisualStyleBackColor = True
        ' 
        ' gbInFileOption
        ' 
        gbInFileOption.Controls.Add(btnHelpExtraCol)
        gbInFileOption.Controls.Add(txtColIndex)
        gbInFileOption.Controls.Add(chkInFileExtraCol)
        gbInFileOption.Controls.Add(chkHasHeader)
        gbInFileOption.Controls.Add(rbSpaceSeparated)
        gbInFileOption.Controls.Add(rbTabSeparated)
        gbInFileOption.Controls.Add(rbCommaSeparated)
        gbInFileOption.Location = New Point(67, 34)
        gbInFileOption.Name = "gbInFileOption"
        gbInFileOption.Size = New Size(636, 99)
        gbInFileOption.TabIndex = 29
        gbInFileOption.TabStop = False
        gbInFileOption.Text = "Input file specification"
        ' 
        ' btnHelpExtraCol
        ' 
        btnHelpExtraCol.Location = New Point(360, 60)
        btnHelpExtraCol.Margin = New Padding(4, 3, 4, 3)
        btnHelpExtraCol.Name = "btnHelpExtraCol"
        btnHelpExtraCol.Size = New Size(43, 27)
        btnHelpExtraCol.TabIndex = 34
        btnHelpExtraCol.Text = "?"
        btnHelpExtraCol.UseVisualStyleBackColor = True
        ' 
        ' txtColIndex
        ' 
        txtColIndex.Location = New Point(262, 63)
        txtColIndex.Margin = New Padding(4, 3, 4, 3)
        txtColIndex.Name = "txtColIndex"
        txtColIndex.Size = New Size(94, 23)
        txtColIndex.TabIndex = 33
        ' 
        ' chkInFileExtraCol
        ' 
        chkInFileExtraCol.AutoSize = True
        chkInFileExtraCol.Location = New Point(7, 66)
        chkInFileExtraCol.Margin = New Padding(4, 3, 4, 3)
        chkInFileExtraCol.Name = "chkInFileExtraCol"
        chkInFileExtraCol.Size = New Size(239, 19)
        chkInFileExtraCol.TabIndex = 32
        chkInFileExtraCol.Text = "Input file contains extra columns of data"
        chkInFileExtraCol.UseVisualStyleBackColor = True
        ' 
        ' chkHasHeader
        ' 
        chkHasHeader.AutoSize = True
        chkHasHeader.Checked = True
        chkHasHeader.CheckState = CheckState.Checked
        chkHasHeader.Location = New Point(6, 41)
        chkHasHeader.Name = "chkHasHeader"
        chkHasHeader.Size = New Size(167, 19)
        chkHasHeader.TabIndex = 31
        chkHasHeader.Text = "Column headers in 1st row"
        chkHasHeader.UseVisualStyleBackColor = True
        ' 
        ' rbSpaceSeparated
        ' 
        rbSpaceSeparated.AutoSize = True
        rbSpaceSeparated.Location = New Point(241, 16)
        rbSpaceSeparated.Name = "rbSpaceSeparated"
        rbSpaceSeparated.Size = New Size(112, 19)
        rbSpaceSeparated.TabIndex = 2
        rbSpaceSeparated.Text = "Space-separated"
        rbSpaceSeparated.UseVisualStyleBackColor = True
        ' 
        ' rbTabSeparated
        ' 
        rbTabSeparated.AutoSize = True
        rbTabSeparated.Checked = True
        rbTabSeparated.Location = New Point(136, 16)
        rbTabSeparated.Name = "rbTabSeparated"
        rbTabSeparated.Size = New Size(99, 19)
        rbTabSeparated.TabIndex = 1
        rbTabSeparated.TabStop = True
        rbTabSeparated.Text = "Tab-separated"
        rbTabSeparated.UseVisualStyleBackColor = True
        ' 
        ' rbCommaSeparated
        ' 
        rbCommaSeparated.AutoSize = True
        rbCommaSeparated.Location = New Point(6, 16)
        rbCommaSeparated.Name = "rbCommaSeparated"
        rbCommaSeparated.Size = New Size(124, 19)
        rbCommaSeparated.TabIndex = 0
        rbCommaSeparated.Text = "Comma-separated"
        rbCommaSeparated.UseVisualStyleBackColor = True
        ' 
        ' gbArea
        ' 
        gbArea.Controls.Add(rbAsymptoticArea)
        gbArea.Controls.Add(rbMinBoundRec)
        gbArea.Controls.Add(rbConvexHull)
        gbArea.Location = New Point(289, 210)
        gbArea.Name = "gbArea"
        gbArea.Size = New Size(418, 109)
        gbArea.TabIndex = 30
        gbArea.TabStop = False
        gbArea.Text = "Area calculation algorithm"
        ' 
        ' rbAsymptoticArea
        ' 
        rbAsymptoticArea.AutoSize = True
        rbAsymptoticArea.Location = New Point(17, 72)
        rbAsymptoticArea.Margin = New Padding(4, 3, 4, 3)
        rbAsymptoticArea.Name = "rbAsymptoticArea"
        rbAsymptoticArea.Size = New Size(111, 19)
        rbAsymptoticArea.TabIndex = 21
        rbAsymptoticArea.TabStop = True
        rbAsymptoticArea.Text = "Asymptotic area"
        rbAsymptoticArea.UseVisualStyleBackColor = True
        ' 
        ' rbMinBoundRec
        ' 
        rbMinBoundRec.AutoSize = True
        rbMinBoundRec.Location = New Point(17, 48)
        rbMinBoundRec.Margin = New Padding(4, 3, 4, 3)
        rbMinBoundRec.Name = "rbMinBoundRec"
        rbMinBoundRec.Size = New Size(188, 19)
        rbMinBoundRec.TabIndex = 20
        rbMinBoundRec.TabStop = True
        rbMinBoundRec.Text = "Minimum bounding  rectangle"
        rbMinBoundRec.UseVisualStyleBackColor = True
        ' 
        ' rbConvexHull
        ' 
        rbConvexHull.AutoSize = True
        rbConvexHull.Checked = True
        rbConvexHull.Location = New Point(17, 24)
        rbConvexHull.Margin = New Padding(4, 3, 4, 3)
        rbConvexHull.Name = "rbConvexHull"
        rbConvexHull.Size = New Size(90, 19)
        rbConvexHull.TabIndex = 19
        rbConvexHull.TabStop = True
        rbConvexHull.Text = "Convex Hull"
        rbConvexHull.UseVisualStyleBackColor = True
        ' 
        ' dlgDistributionArea
        ' 
        AcceptButton = OK_Button
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = Cancel_Button
        ClientSize = New Size(719, 389)
        Controls.Add(gbArea)
        Controls.Add(gbInFileOption)
        Controls.Add(btnHelp)
        Controls.Add(txtSubsampleN)
        Controls.Add(lblOneTaxonSubsample)
        Controls.Add(rbOneTaxonSubsample)
        Controls.Add(rbMultiTaxonOneFile)
        Controls.Add(btnBrowseOutFile)
        Controls.Add(btnBrowseInFile)
        Controls.Add(lblOutFile)
        Controls.Add(txtOutFile)
        Controls.Add(txtInFile)
        Controls.Add(lblInFile)
        Controls.Add(TableLayoutPanel1)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Margin = New Padding(4, 3, 4, 3)
        MaximizeBox = False
        MinimizeBox = False
        Name = "dlgDistributionArea"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Text = "Compute distribution area"
        TableLayoutPanel1.ResumeLayout(False)
        gbInFileOption.ResumeLayout(False)
        gbInFileOption.PerformLayout()
        gbArea.ResumeLayout(False)
        gbArea.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents OK_Button As Button
    Friend WithEvents lblInFile As Label
    Friend WithEvents txtInFile As TextBox
    Friend WithEvents txtOutFile As TextBox
    Friend WithEvents lblOutFile As Label
    Friend WithEvents btnBrowseInFile As Button
    Friend WithEvents btnBrowseOutFile As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents rbMultiTaxonOneFile As RadioButton
    Friend WithEvents rbOneTaxonSubsample As RadioButton
    Friend WithEvents lblOneTaxonSubsample As Label
    Friend WithEvents txtSubsampleN As TextBox
    Friend WithEvents Cancel_Button As Button
    Friend WithEvents btnHelp As Button
    Friend WithEvents gbInFileOption As GroupBox
    Friend WithEvents rbSpaceSeparated As RadioButton
    Friend WithEvents rbTabSeparated As RadioButton
    Friend WithEvents rbCommaSeparated As RadioButton
    Friend WithEvents btnHelpExtraCol As Button
    Friend WithEvents txtColIndex As TextBox
    Friend WithEvents chkInFileExtraCol As CheckBox
    Friend WithEvents chkHasHeader As CheckBox
    Friend WithEvents gbArea As GroupBox
    Friend WithEvents rbAsymptoticArea As RadioButton
    Friend WithEvents rbMinBoundRec As RadioButton
    Friend WithEvents rbConvexHull As RadioButton
End Class

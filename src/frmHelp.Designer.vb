<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmHelp
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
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
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("What is PGT?")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Quick Start")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Welcome", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2})
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Open (Tree and Geodata in one file)")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Sample NEXUS/PAUP tree file")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Sample Newick/PHLIP tree file")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Open (Tree and Geodata separately)", New System.Windows.Forms.TreeNode() {TreeNode5, TreeNode6})
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Open (calculate distribution area)")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Print")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Save")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("File menu", New System.Windows.Forms.TreeNode() {TreeNode4, TreeNode7, TreeNode8, TreeNode9, TreeNode10})
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Bing maps")
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Google maps")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Regular map")
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Hybrid map")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Satellite/Terrain map")
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Bearing")
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Map menu", New System.Windows.Forms.TreeNode() {TreeNode12, TreeNode13, TreeNode14, TreeNode15, TreeNode16, TreeNode17})
        Dim TreeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Raised geophylogeny")
        Dim TreeNode20 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vertical geophylogeny")
        Dim TreeNode21 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Copy geophylogeny to PPT")
        Dim TreeNode22 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Geophylogeny menu", New System.Windows.Forms.TreeNode() {TreeNode19, TreeNode20, TreeNode21})
        Dim TreeNode23 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Branch width")
        Dim TreeNode24 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Options")
        Dim TreeNode25 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Tools", New System.Windows.Forms.TreeNode() {TreeNode24})
        Dim TreeNode26 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Interface")
        Dim TreeNode27 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Citing PGT")
        Dim TreeNode28 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Support")
        Dim TreeNode29 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vertical PGT")
        Dim TreeNode30 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vertical PGT in two colors")
        Dim TreeNode31 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Raised geophylogeny")
        Dim TreeNode32 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Raised PGT on Mac")
        Dim TreeNode33 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Raised PGT on Linux")
        Dim TreeNode34 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Picture gallery", New System.Windows.Forms.TreeNode() {TreeNode29, TreeNode30, TreeNode31, TreeNode32, TreeNode33})
        gbNavigate = New GroupBox()
        pnlTreeView = New Panel()
        TreeView1 = New TreeView()
        txtHelp = New TextBox()
        PictureBox1 = New PictureBox()
        gbNavigate.SuspendLayout()
        pnlTreeView.SuspendLayout()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' gbNavigate
        ' 
        gbNavigate.BackColor = Color.FromArgb(CByte(128), CByte(255), CByte(255))
        gbNavigate.Controls.Add(pnlTreeView)
        gbNavigate.Dock = DockStyle.Left
        gbNavigate.Location = New Point(0, 0)
        gbNavigate.Name = "gbNavigate"
        gbNavigate.Size = New Size(233, 736)
        gbNavigate.TabIndex = 1
        gbNavigate.TabStop = False
        ' 
        ' pnlTreeView
        ' 
        pnlTreeView.Controls.Add(TreeView1)
        pnlTreeView.Dock = DockStyle.Fill
        pnlTreeView.Location = New Point(3, 16)
        pnlTreeView.Name = "pnlTreeView"
        pnlTreeView.Size = New Size(227, 717)
        pnlTreeView.TabIndex = 5
        ' 
        ' TreeView1
        ' 
        TreeView1.BackColor = Color.FromArgb(CByte(128), CByte(255), CByte(255))
        TreeView1.Dock = DockStyle.Fill
        TreeView1.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TreeView1.Location = New Point(0, 0)
        TreeView1.Name = "TreeView1"
        TreeNode1.Name = "r2WhatIsPGT"
        TreeNode1.Text = "What is PGT?"
        TreeNode2.Name = "r2QuickStart"
        TreeNode2.Text = "Quick Start"
        TreeNode3.Name = "r1_Welcome"
        TreeNode3.Text = "Welcome"
        TreeNode3.ToolTipText = "Please click to expand the node and click a help topic"
        TreeNode4.Name = "r2Open1"
        TreeNode4.Text = "Open (Tree and Geodata in one file)"
        TreeNode4.ToolTipText = "Explains single-file input"
        TreeNode5.Name = "r3Sample_Nexus"
        TreeNode5.Text = "Sample NEXUS/PAUP tree file"
        TreeNode6.Name = "r3Sample_Phylip"
        TreeNode6.Text = "Sample Newick/PHLIP tree file"
        TreeNode7.Name = "r2Open2"
        TreeNode7.Text = "Open (Tree and Geodata separately)"
        TreeNode7.ToolTipText = "Explains file input with a tree file and a geodata file."
        TreeNode8.Name = "r2OpenArea"
        TreeNode8.Text = "Open (calculate distribution area)"
        TreeNode9.Name = "r2Print"
        TreeNode9.Text = "Print"
        TreeNode10.Name = "r2Save"
        TreeNode10.Text = "Save"
        TreeNode11.Name = "r1MainMenu"
        TreeNode11.Text = "File menu"
        TreeNode11.ToolTipText = "Please click to expand the node and click a help topic"
        TreeNode12.Name = "r2BingMaps"
        TreeNode12.Text = "Bing maps"
        TreeNode13.Name = "r2GoogleMaps"
        TreeNode13.Text = "Google maps"
        TreeNode14.Name = "r2Regular"
        TreeNode14.Text = "Regular map"
        TreeNode15.Name = "r2Hybrid"
        TreeNode15.Text = "Hybrid map"
        TreeNode16.Name = "r2Satellite"
        TreeNode16.Text = "Satellite/Terrain map"
        TreeNode17.Name = "r2Bearing"
        TreeNode17.Text = "Bearing"
        TreeNode18.Name = "r1Map"
        TreeNode18.Text = "Map menu"
        TreeNode18.ToolTipText = "Please click to expand the node and click a help topic"
        TreeNode19.Name = "r2RaisedGeophylogeny"
        TreeNode19.Text = "Raised geophylogeny"
        TreeNode20.Name = "r2VerticalGeophylogeny"
        TreeNode20.Text = "Vertical geophylogeny"
        TreeNode21.Name = "r2Copy"
        TreeNode21.Text = "Copy geophylogeny to PPT"
        TreeNode22.Name = "r1Geophylogeny"
        TreeNode22.Text = "Geophylogeny menu"
        TreeNode23.Name = "r1BranchWidth"
        TreeNode23.Text = "Branch width"
        TreeNode24.Name = "r2Options"
        TreeNode24.Text = "Options"
        TreeNode25.Name = "r1Tools"
        TreeNode25.Text = "Tools"
        TreeNode26.Name = "r1Interface"
        TreeNode26.Text = "Interface"
        TreeNode26.ToolTipText = "Mouse and trackbar functions"
        TreeNode27.Name = "r1Citation"
        TreeNode27.Text = "Citing PGT"
        TreeNode28.Name = "r1Support"
        TreeNode28.Text = "Support"
        TreeNode29.Name = "r2PGT_Win1"
        TreeNode29.Text = "Vertical PGT"
        TreeNode30.Name = "r2PGT_Win2"
        TreeNode30.Text = "Vertical PGT in two colors"
        TreeNode31.Name = "r2PGT_Raised"
        TreeNode31.Text = "Raised geophylogeny"
        TreeNode32.Name = "r2PGT_Mac"
        TreeNode32.Text = "Raised PGT on Mac"
        TreeNode33.Name = "r2PGT_Linux"
        TreeNode33.Text = "Raised PGT on Linux"
        TreeNode34.Name = "r1Gallery"
        TreeNode34.Text = "Picture gallery"
        TreeView1.Nodes.AddRange(New TreeNode() {TreeNode3, TreeNode11, TreeNode18, TreeNode22, TreeNode23, TreeNode25, TreeNode26, TreeNode27, TreeNode28, TreeNode34})
        TreeView1.Size = New Size(227, 717)
        TreeView1.TabIndex = 4
        ' 
        ' txtHelp
        ' 
        txtHelp.Dock = DockStyle.Fill
        txtHelp.Font = New Font("Courier New", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtHelp.Location = New Point(233, 0)
        txtHelp.Multiline = True
        txtHelp.Name = "txtHelp"
        txtHelp.ScrollBars = ScrollBars.Vertical
        txtHelp.Size = New Size(870, 736)
        txtHelp.TabIndex = 2
        ' 
        ' PictureBox1
        ' 
        PictureBox1.Dock = DockStyle.Fill
        PictureBox1.Location = New Point(233, 0)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New Size(870, 736)
        PictureBox1.TabIndex = 3
        PictureBox1.TabStop = False
        ' 
        ' frmHelp
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1103, 736)
        Controls.Add(PictureBox1)
        Controls.Add(txtHelp)
        Controls.Add(gbNavigate)
        Name = "frmHelp"
        Text = "Cross-platform help"
        gbNavigate.ResumeLayout(False)
        pnlTreeView.ResumeLayout(False)
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents gbNavigate As GroupBox
    Friend WithEvents pnlTreeView As Panel
    Friend WithEvents TreeView1 As TreeView
    Friend WithEvents txtHelp As TextBox
    Friend WithEvents PictureBox1 As PictureBox
End Class

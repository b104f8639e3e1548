''' <summary>
''' Shows help for whichever topic node is picked in the tree: a node whose name starts with "r2PGT"
''' puts an image in PictureBox1, and any other node puts a text file in txtHelp. ShowText and
''' ShowFig each bring their own control to the front, so the two controls take turns in the same
''' area. Every file is read from a relative "help" folder, joined with xSlash, so it resolves
''' against the current working directory. A node name that matches no case just expands that node.
''' </summary>
Public Class frmHelp
    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' The node's Name is the key, not its caption. For example, "r2PGT_Mac" has "r2PGT" as its
        ' first five characters and goes to ShowFig, while "r2Print" becomes "r2Pri" and goes to
        ' ShowText.
        Dim sSel$ = TreeView1.SelectedNode.Name
        If Strings.Left(sSel, 5) = "r2PGT" Then
            ShowFig(sSel)
        Else
            ShowText(sSel)
        End If
    End Sub

    Private Sub frmHelp_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Opens every branch up front, so all topics are visible without clicking.
        TreeView1.ExpandAll()
    End Sub

    Private Sub ShowText(ByVal sSelName$)
        txtHelp.BringToFront()

        ' Each case maps one node name to one file, and ReadAllText replaces the whole text box
        ' content with that file's text.
        Select Case sSelName

            Case "r2WhatIsPGT"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Welcome.txt")
            Case "r2QuickStart"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Quick_Start.txt")

            Case "r2Open1"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Open1.txt")
            Case "r2Open2"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Open2.txt")
            Case "r2OpenArea"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "OpenArea.txt")
            Case "r2Print"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Print.txt")
            Case "r2Save"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Save.txt")


            Case "r2BingMaps"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "BingMaps.txt")
            Case "r2GoogleMaps"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "GoogleMaps.txt")
            Case "r2Regular"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Regular.txt")
            Case "r2Hybrid"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Hybrid.txt")
            Case "r2Satellite"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Satellite.txt")


            Case "r2RaisedGeophylogeny"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Raised_Geophylogeny.txt")
            Case "r2VerticalGeophylogeny"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "VerticalGeophylogeny.txt")
            Case "r2Bearing"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Bearing.txt")
            Case "r2Copy"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Copy.txt")


            Case "r1BranchWidth"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "BranchWidth.txt")

            Case "r2Options"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Options.txt")


            Case "r1Interface"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Interface.txt")

            Case "r1Citation"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Citation.txt")
            Case "r1Support"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Support.txt")
            Case "r3Sample_Nexus"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Sample_Nexus.txt")
            Case "r3Sample_Phylip"
                txtHelp.Text = IO.File.ReadAllText("help" & xSlash & "Sample_Phylip.txt")
            ' A node with no file of its own is only expanded. txtHelp is still brought to the
            ' front, so it keeps showing whatever text it had before.
            Case Else
                TreeView1.SelectedNode.Expand()

        End Select
    End Sub

    Private Sub ShowFig(ByVal sSelName$)
        PictureBox1.BringToFront()

        Dim bmp As Bitmap
        ' Kept so it can be disposed once a new figure replaces it.
        Dim OldImage As Image = PictureBox1.Image

        ' Each case builds a new Bitmap straight from its file and assigns it before the old image
        ' is handled below.
        Select Case sSelName
            Case "r2PGT_Win1"
                bmp = New Bitmap("help" & xSlash & "PGT_BranchLen.png")
                PictureBox1.Image = bmp

            Case "r2PGT_Win2"
                bmp = New Bitmap("help" & xSlash & "Branch_in_red.png")
                PictureBox1.Image = bmp

            Case "r2PGT_Raised"
                bmp = New Bitmap("help" & xSlash & "PGT_raised.PNG")
                PictureBox1.Image = bmp
            Case "r2PGT_Mac"
                bmp = New Bitmap("help" & xSlash & "PGT_Mac.png")
                PictureBox1.Image = bmp
            Case "r2PGT_Linux"
                bmp = New Bitmap("help" & xSlash & "PGT_Ubuntu.png")
                PictureBox1.Image = bmp

            Case Else
                TreeView1.SelectedNode.Expand()
        End Select
        ' The old image is disposed only after a new one replaces it. In Case Else the image is
        ' unchanged, so OldImage is the same reference and is kept.
        If OldImage IsNot Nothing AndAlso OldImage IsNot PictureBox1.Image Then OldImage.Dispose()

        ' Zoom scales the figure to fit the box while keeping its aspect ratio.
        PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
    End Sub

End Class

' A modal dialog that collects a tree file path and a geographic data file path. GetTreeGeoInput
' shows the dialog and copies both paths back through its ByRef arguments only after
' OK_Button_Click has confirmed OTU name matching, checked that both files exist and set mDone.
' The browse buttons fill the text boxes, and the load handler clears the name-match checkbox.
Imports System.IO


Public Class dlgOpen2
    Dim mTreeFile As String
    Dim mGeoFile As String
    Dim mDone As Boolean
    ''' <summary>
    ''' Returns True and overwrites both ByRef arguments only after a successful OK; on cancel or
    ''' window close the arguments keep their incoming values.
    ''' </summary>
    Public Function GetTreeGeoInput(ByRef sTreeFile As String, ByRef sGeoFile As String) As Boolean
        ' Reset before showing, so an earlier successful run cannot make a cancelled one return
        ' True.
        mDone = False
        Me.ShowDialog()
        If mDone Then
            sTreeFile = mTreeFile
            sGeoFile = mGeoFile
            GetTreeGeoInput = True
        Else
            GetTreeGeoInput = False
        End If
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        'check match of names
        If chkNameMatch.Checked = True OrElse MsgBox("Have you checked that the OTU names in the tree file perfectly match those in the Geo data file?", MsgBoxStyle.YesNo) <> MsgBoxResult.No Then
            mTreeFile = txtTreeFile.Text
            mGeoFile = txtGeoFile.Text
            ' A missing file shows a message and exits with mDone False, keeping the dialog open
            ' for correction.
            If File.Exists(mTreeFile) = False Then
                MsgBox("Your input tree file " + mTreeFile + " does not exist.")
                mDone = False
                Exit Sub
            End If
            If File.Exists(mGeoFile) = False Then
                MsgBox("Your input geogrpahic data file " + mGeoFile + " does not exist.")
                mDone = False
                Exit Sub
            End If
            ' Set only after both paths exist, so GetTreeGeoInput returns True only for existing
            ' files; until then the dialog stays open for correction.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            mDone = True
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' mDone is left False here, so GetTreeGeoInput returns False.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnHelpFileFormat_Click(sender As Object, e As EventArgs) Handles btnHelpFileFormat.Click
        frmHelp.Show()
    End Sub

    Private Sub dlgOpen2_Load(sender As Object, e As EventArgs) Handles Me.Load
        'initialize
        If chkNameMatch.Checked = True Then chkNameMatch.Checked = False
    End Sub

    Private Sub btnBrowseTreeFile_Click(sender As Object, e As EventArgs) Handles btnBrowseTreeFile.Click
        ' Both browse buttons share OpenFileDialog1 and start in mPGT.sOpenDir.
        txtTreeFile.Text = mFileUtil.GetOpenFileName("Open tree file", "NEXUS,Nexus,Nex,nexus,nex,PAUP,Paup,PAU,paup,DND,Dnd,dnd,Tre,tre", OpenFileDialog1, mPGT.sOpenDir, "")
    End Sub

    Private Sub btnBrowseGeoFile_Click(sender As Object, e As EventArgs) Handles btnBrowseGeoFile.Click
        txtGeoFile.Text = mFileUtil.GetOpenFileName("Open Geo data file", "CSV,TSV,Csv,Tsv,csv,tsv,Dat,dat,TXT,Txt,txt", OpenFileDialog1, mPGT.sOpenDir, "")
    End Sub


End Class

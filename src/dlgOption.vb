' Runs a modal options dialog that edits the input and output directories, the drag mouse button
' and two colours, then passes them back to the caller. SetOptions shows the form, and the ByRef
' arguments are written only if OK passed its directory checks and set mDone. The form seeds its
' controls from its own fields and from sOpenDir and sSaveDir, not from the caller's arguments. OK
' also saves the directories and drag button to PGT.ini in the startup folder.
Imports System.IO
Public Class dlgOption
    Private mDragMouseButtonLeft As Boolean = False
    ''' <summary>
    ''' True only after a successful OK; Cancel or closing the window leaves it False.
    ''' </summary>
    Private mDone As Boolean = False
    Private mTreeBranchColor As Color = Color.Red
    Private mNonBranchColor As Color = Color.Blue

    Public Function SetOptions(ByRef bDragMouseButtonLeft As Boolean, ByRef TreeBranchColor As Color, ByRef NonBranchColor As Color) As Boolean
        ' Reset before each showing so an earlier OK on this instance cannot make a later
        ' cancelled showing report success.
        mDone = False
        Me.ShowDialog()
        If mDone Then
            bDragMouseButtonLeft = mDragMouseButtonLeft
            TreeBranchColor = mTreeBranchColor
            NonBranchColor = mNonBranchColor
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Dim sFileOptions As String

        ' sOpenDir and sSaveDir are assigned only after both checks pass, so a failed check
        ' followed by Cancel leaves them as they were.
        If System.IO.Directory.Exists(txtInDir.Text) = False Then
            MsgBox("The specified input directory: " & txtInDir.Text & " does not exist.")
            txtInDir.Focus()
            Return

        End If
        If System.IO.Directory.Exists(txtOutDir.Text) = False Then
            MsgBox("The specified output directory: " & txtOutDir.Text & " does not exist.")
            txtOutDir.Focus()
            Return
        End If
        sOpenDir = txtInDir.Text
        sSaveDir = txtOutDir.Text
        ' Colours are not written; for example, with mDragMouseButtonLeft True the file holds
        ' "OpenDir=…", "SaveDir=…" and "DragMouseButton=Left" on three CRLF-separated lines.
        sFileOptions = "OpenDir=" & sOpenDir & vbCrLf & "SaveDir=" & sSaveDir & vbCrLf & "DragMouseButton=" & IIf(mDragMouseButtonLeft, "Left", "Right")

        ' Overwrites any existing PGT.ini rather than merging with it.
        File.WriteAllText(Path.Combine(Application.StartupPath, "PGT.ini"), sFileOptions)

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        mDone = True
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dlgOption_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtInDir.Text = sOpenDir
        txtOutDir.Text = sSaveDir
        ' Setting Checked here raises the radio button's CheckedChanged handler.
        If mDragMouseButtonLeft Then
            rbLeftMouseButton.Checked = True
        Else
            rbLeftMouseButton.Checked = False
        End If
        ' The button's text colour serves as the swatch for the current colour.
        btnChangeTreeBranchColor.ForeColor = mTreeBranchColor
        btnChangeNonBranchColor.ForeColor = mNonBranchColor
    End Sub

    Private Sub btnBrowseInDir_Click(sender As Object, e As EventArgs) Handles btnBrowseInDir.Click
        With FolderBrowserDialog1
            ' A nonexistent typed path falls back to the stored directory as the starting point.
            If Directory.Exists(txtInDir.Text) Then
                .SelectedPath = txtInDir.Text
            Else
                .SelectedPath = sOpenDir
            End If
            .Description = "Input directory"
            .ShowDialog()
            ' Assigned whatever the dialog result, so cancelling writes back the starting path,
            ' e.g. sOpenDir when the typed path did not exist.
            txtInDir.Text = .SelectedPath
        End With
    End Sub

    Private Sub btnBrowseOutDir_Click(sender As Object, e As EventArgs) Handles btnBrowseOutDir.Click
        With FolderBrowserDialog1
            If Directory.Exists(txtOutDir.Text) Then
                .SelectedPath = txtOutDir.Text
            Else
                .SelectedPath = sSaveDir
            End If
            ' FolderBrowserDialog1 is shared, so this setting also stays in effect for later
            ' input-directory browsing.
            .ShowNewFolderButton = True
            .Description = "Result directory"
            .ShowDialog()
            txtOutDir.Text = .SelectedPath
        End With
    End Sub

    Private Sub btnChangeTreeBranchColor_Click(sender As Object, e As EventArgs) Handles btnChangeTreeBranchColor.Click
        ' Cancelling keeps the previous colour.
        If ColorDialog1.ShowDialog() <> DialogResult.Cancel Then
            mTreeBranchColor = ColorDialog1.Color
            btnChangeTreeBranchColor.ForeColor = mTreeBranchColor
        End If
    End Sub

    Private Sub btnChangeNonBranchColor_Click(sender As Object, e As EventArgs) Handles btnChangeNonBranchColor.Click
        If ColorDialog1.ShowDialog() <> DialogResult.Cancel Then
            mNonBranchColor = ColorDialog1.Color
            btnChangeNonBranchColor.ForeColor = mNonBranchColor
        End If
    End Sub

    Private Sub rbLeftMouseButton_CheckedChanged(sender As Object, e As EventArgs) Handles rbLeftMouseButton.CheckedChanged
        mDragMouseButtonLeft = True
    End Sub

    Private Sub rbRightMouseButton_CheckedChanged(sender As Object, e As EventArgs) Handles rbRightMouseButton.CheckedChanged
        mDragMouseButtonLeft = False
    End Sub
End Class

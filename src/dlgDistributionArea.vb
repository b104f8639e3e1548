''' <summary>
''' A modal dialog that collects the point data for the distribution-area and nearest-neighbour
''' calculations. One of the two GetInput functions sets the mode flags and calls ShowDialog. The OK
''' handler then reads the text file, checks and, if needed, corrects the field separator, and
''' parses the taxon, latitude, longitude and GroupID columns into the module arrays. It sets mDone
''' only after every check passes. The GetInput function reads mDone once the dialog closes and
''' copies the arrays back through its ByRef parameters.
''' </summary>
Public Class dlgDistributionArea
    Private FormPainted As Boolean
    Private mDone As Boolean
    Private mOutFile As String
    Private mLat() As Double = Nothing
    Private mLng() As Double = Nothing
    Private mInfile As String
    Private mTaxon() As String = Nothing
    Private mGroupID() As Integer = Nothing
    ''' <summary>
    ''' Method code chosen from the radio buttons: 0 is convex hull, 1 is minimum bounding
    ''' rectangle, 2 is asymptotic area. It is set only in area mode.
    ''' </summary>
    Private mMethod0ConvexHull1MinBoundRec2AsymptoticArea As Byte
    Private mSubsample As Boolean
    ''' <summary>
    ''' Sample sizes parsed from txtSubsampleN. Each one is checked to be no larger than the number
    ''' of points read.
    ''' </summary>
    Private mSubsampleN() As Integer
    Private mComputeArea As Boolean
    Private mNND As Boolean

    ''' <summary>
    ''' Returns True only when OK completed every check. On cancel or close the ByRef arguments are
    ''' left as the caller passed them. SubsampleN is written only when subsampling was chosen, so
    ''' callers should test bSubsample before using it.
    ''' </summary>
    Public Function GetInputForDistributionArea(ByRef sInFile As String, ByRef sTaxon() As String, ByRef Lat() As Double, ByRef Lng() As Double, ByRef GroupID() As Integer, ByRef Method012 As Byte, ByRef bSubsample As Boolean, ByRef sOutFile As String, Optional ByRef SubsampleN() As Integer = Nothing) As Boolean
        FormPainted = False
        mDone = False
        mNND = False
        ' mComputeArea drives gbArea visibility in the Load handler, so it must be set before
        ' ShowDialog.
        mComputeArea = True
        Me.ShowDialog()

        If mDone Then
            sTaxon = mTaxon
            Lat = mLat
            Lng = mLng
            GroupID = mGroupID

            sOutFile = mOutFile

            Method012 = mMethod0ConvexHull1MinBoundRec2AsymptoticArea
            bSubsample = mSubsample
            If bSubsample Then
                SubsampleN = mSubsampleN
            End If
            sInFile = mInfile
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs the same dialog as GetInputForDistributionArea, but with mNND set so the area choices
    ''' are hidden and relabelled. No method code is returned.
    ''' </summary>
    Public Function GetInputForNND(ByRef sInFile As String, ByRef sTaxon() As String, ByRef Lat() As Double, ByRef Lng() As Double, ByRef GroupID() As Integer, ByRef bSubsample As Boolean, ByRef sOutFile As String, Optional ByRef SubsampleN() As Integer = Nothing) As Boolean
        FormPainted = False
        mNND = True
        mDone = False
        mComputeArea = False
        Me.ShowDialog()

        If mDone Then
            sTaxon = mTaxon
            Lat = mLat
            Lng = mLng
            GroupID = mGroupID

            sOutFile = mOutFile

            bSubsample = mSubsample
            sInFile = mInfile
            If bSubsample Then
                SubsampleN = mSubsampleN
            End If
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub btnBrowseInFile_Click(sender As Object, e As EventArgs) Handles btnBrowseInFile.Click
        Dim sInFile, sOutFile As String
        sInFile = mFileUtil.GetOpenFileName("Open file", "txt,dat,text", OpenFileDialog1, sOpenDir, "")
        ' Proposes an output name beside the input file, e.g. C:\data\pts.txt gives
        ' C:\data\pts.out. Both boxes are filled only when the chosen file exists, so a cancelled
        ' browse leaves them unchanged.
        sOutFile = System.IO.Path.ChangeExtension(sInFile, "out")
        If System.IO.File.Exists(sInFile) Then
            txtInFile.Text = sInFile
            txtOutFile.Text = sOutFile
        End If
    End Sub

    Private Sub rbMultiTaxonOneFile_CheckedChanged(sender As Object, e As EventArgs) Handles rbMultiTaxonOneFile.CheckedChanged
        lblOneTaxonSubsample.Visible = False
        txtSubsampleN.Visible = False
        rbAsymptoticArea.Enabled = True
        rbMinBoundRec.Enabled = True
        ' Re-checking convex hull keeps a valid choice selected, since the subsample mode disables
        ' the other two methods.
        rbConvexHull.Checked = True
    End Sub

    Private Sub rbOneTaxonSubsample_CheckedChanged(sender As Object, e As EventArgs) Handles rbOneTaxonSubsample.CheckedChanged
        lblOneTaxonSubsample.Visible = True
        txtSubsampleN.Visible = True
        rbAsymptoticArea.Enabled = False
        rbMinBoundRec.Enabled = False
        rbConvexHull.Checked = True
    End Sub

    Private Sub btnHelpExtraCol_Click(sender As Object, e As EventArgs) Handles btnHelpExtraCol.Click
        MsgBox("Specified columns, e.g., if columns 2, 3, 5, 6 contains taxon name, latitude, longitude and group ID, then enter 2,3, 5, 6 in the text box", vbInformation)
    End Sub

    Private Sub btnBrowseOutFile_Click(sender As Object, e As EventArgs) Handles btnBrowseOutFile.Click
        ' The chosen path only pre-fills the text box. OK later reads mOutFile from txtOutFile, so
        ' a typed edit wins.
        mOutFile = mFileUtil.GetSaveFileName("Save file", "txt,out", SaveFileDialog1, sSaveDir, "")
        If mOutFile <> "" Then
            txtOutFile.Text = mOutFile
        End If
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Dim i, nRow As Integer, sParts() As String
        Dim nData As Integer
        Dim fields() As Integer = {0, 1, 2, 3}
        Dim nFields As Integer = 4
        Dim nSubsampleN As Integer
        Dim StartRow As Integer
        Dim sSeparator As String

        ' DialogResult is set only once every check has passed, so any Exit Sub below keeps the
        ' dialog open for correction.
        Dim sInFile As String = txtInFile.Text

        If Not System.IO.File.Exists(sInFile) Then
            MsgBox("Your input data file: " & txtInFile.Text & " does not exist. Please enter a valid input data file name.", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If

        Dim Rows() As String = System.IO.File.ReadAllLines(sInFile)
        ' nRows holds the last index of Rows, not the count.
        Dim nRows As Integer = UBound(Rows)
        StartRow = 0
        ' Only the first row is split here, to see whether the chosen separator yields at least
        ' four fields. A header row counts for this test.
        If rbCommaSeparated.Checked Then
            sSeparator = ","
            sParts = Rows(0).Split(sSeparator)
        ElseIf rbTabSeparated.Checked Then
            sSeparator = vbTab
            sParts = Rows(0).Split(sSeparator)
        Else
            sSeparator = " "
            mStrUtil.LineParser3(Rows(0), nFields, sParts, " ")
        End If

        If sParts.Length < 4 Then
            ' VerifyFieldSeparator can rewrite sSeparator through ByRef, and the test below then
            ' picks the parsing branch for the corrected separator.
            If Not VerifyFieldSeparator(sSeparator, Rows(0)) Then
                MsgBox("Please check your input file to verify the fields/columns are separated by comma, tab or space.", vbInformation)
                Exit Sub
            End If
        End If

        ' Moves nRows back to the last non-blank line, so trailing empty lines are not parsed.
        ' Blank lines earlier in the file are skipped below.
        For i = nRows To 0 Step -1
            If Trim(Rows(i)) <> "" Then
                nRows = i
                Exit For
            End If
        Next i

        If chkHasHeader.Checked Then
            StartRow = 1
        End If

        ' The user enters 1-based column numbers, which are converted to 0-based indices. For
        ' example, "5, 2, 4, 6" gives fields = {4, 1, 3, 5} and nFields = 6. nFields is taken from
        ' the GroupID column only.
        If chkInFileExtraCol.Checked Then
            sParts = txtColIndex.Text.Split(",")
            For i = 0 To 3
                fields(i) = CInt(sParts(i)) - 1
            Next i
            nFields = fields(3) + 1
        End If

        ' Sized to one slot per line as an upper bound. Skipped lines leave unused slots that are
        ' trimmed after parsing.
        ReDim mTaxon(nRows)
        ReDim mLat(nRows)
        ReDim mLng(nRows)
        ReDim mGroupID(nRows)

        nData = 0
        ' A row that can't be read as taxon, latitude, longitude and GroupID, such as a header row
        ' with the header box unticked, is named in a message and the dialog stays open.
        Try
            If sSeparator = " " Then
                For nRow = StartRow To nRows
                    ' Lines starting with "#" are treated as comments and skipped, as are blank
                    ' lines. nData counts only the rows actually stored.
                    If Strings.Left(Rows(nRow), 1) <> "#" AndAlso Trim(Rows(nRow)) <> "" Then
                        mStrUtil.LineParser3(Rows(nRow), nFields, sParts, " ")
                        mTaxon(nData) = sParts(fields(0))
                        mLat(nData) = CDbl(sParts(fields(1)))
                        mLng(nData) = CDbl(sParts(fields(2)))
                        mGroupID(nData) = CDbl(sParts(fields(3)))
                        nData = nData + 1
                    End If
                Next nRow
            Else
                For nRow = StartRow To nRows
                    If Strings.Left(Rows(nRow), 1) <> "#" AndAlso Trim(Rows(nRow)) <> "" Then
                        sParts = Rows(nRow).Split(sSeparator)
                        mTaxon(nData) = sParts(fields(0))
                        mLat(nData) = CDbl(sParts(fields(1)))
                        mLng(nData) = CDbl(sParts(fields(2)))
                        mGroupID(nData) = CDbl(sParts(fields(3)))
                        nData = nData + 1
                    End If
                Next nRow
            End If
        Catch ex As Exception
            ' nRow + 1 turns the 0-based loop index into the row number a user sees in an editor.
            MsgBox("Row " & nRow + 1 & " of your input file cannot be read as taxon, latitude, longitude and GroupID: " & Rows(nRow) & Environment.NewLine &
                   "If it is a header row, please tick the header box.", vbInformation)
            Exit Sub
        End Try
        ' Shrinks the arrays to the nData parsed rows. If no row was stored, ReDim to -1 leaves
        ' them empty.
        ReDim Preserve mTaxon(nData - 1)
        ReDim Preserve mLat(nData - 1)
        ReDim Preserve mLng(nData - 1)
        ReDim Preserve mGroupID(nData - 1)

        mOutFile = txtOutFile.Text
        mSubsample = rbOneTaxonSubsample.Checked
        If mSubsample Then
            ' The sample sizes are a comma list. For example, "10,20,50" with 30 points stores 10
            ' and 20, then stops at the third with "3rd number > 30", and the dialog stays open.
            mStrUtil.LineParser3(txtSubsampleN.Text, nSubsampleN, sParts, ",")
            ReDim mSubsampleN(nSubsampleN - 1)
            For i = 0 To nSubsampleN - 1
                mSubsampleN(i) = CInt(sParts(i))
                If mSubsampleN(i) > nData Then
                    MsgBox("Your input file has " & nData & " points, but the " & IIf(i = 0, "1st", IIf(i = 1, "2nd", IIf(i = 2, "3rd", CStr(i + 1) & "th"))) & " number > " & nData, vbInformation)
                    Exit Sub
                End If
            Next i
        End If

        ' In nearest-neighbour mode the method field is not updated, and GetInputForNND does not
        ' return it.
        If Not mNND Then
            If rbConvexHull.Checked Then
                mMethod0ConvexHull1MinBoundRec2AsymptoticArea = 0
            ElseIf rbMinBoundRec.Checked Then
                mMethod0ConvexHull1MinBoundRec2AsymptoticArea = 1
            Else
                mMethod0ConvexHull1MinBoundRec2AsymptoticArea = 2
            End If
        End If
        mInfile = sInFile
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' mDone must be set before the dialog finishes closing. ShowDialog in the GetInput
        ' function then returns and tests it.
        mDone = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True when the first line contains the chosen separator, or when the user accepts a
    ''' suggested alternative found in that line. On acceptance the alternative is written back
    ''' through sUserSeparator. If no alternative character is present, comma and tab still offer
    ''' space, while space returns False.
    ''' </summary>
    Private Function VerifyFieldSeparator(ByRef sUserSeparator As String, sFirstLine As String) As Boolean
        Select Case sUserSeparator
            Case ","
                If InStr(sFirstLine, ",") = 0 Then
                    If InStr(sFirstLine, vbTab) > 0 Then
                        If MsgBox("You have chosen comma as the field separator. Is it likely that the fields are separated by tab?", vbYesNo) = vbYes Then
                            sUserSeparator = vbTab
                            VerifyFieldSeparator = True
                        Else
                            VerifyFieldSeparator = False
                        End If
                    Else
                        If MsgBox("You have chosen comma as the field separator. Is it likely that the fields are separated by space?", vbYesNo) = vbYes Then
                            sUserSeparator = " "
                            VerifyFieldSeparator = True
                        Else
                            VerifyFieldSeparator = False
                        End If
                    End If
                Else
                    VerifyFieldSeparator = True
                End If
            Case vbTab
                If InStr(sFirstLine, vbTab) = 0 Then
                    If InStr(sFirstLine, ",") > 0 Then
                        If MsgBox("You have chosen tab as the field separator. Is it likely that the fields are separated by comma?", vbYesNo) = vbYes Then
                            sUserSeparator = ","
                            VerifyFieldSeparator = True
                        Else
                            VerifyFieldSeparator = False
                        End If
                    Else
                        If MsgBox("You have chosen tab as the field separator. Is it likely that the fields are separated by space?", vbYesNo) = vbYes Then
                            sUserSeparator = " "
                            VerifyFieldSeparator = True
                        Else
                            VerifyFieldSeparator = False
                        End If
                    End If
                Else
                    VerifyFieldSeparator = True
                End If
            Case " "
                If InStr(sFirstLine, " ") = 0 Then
                    If InStr(sFirstLine, ",") > 0 Then
                        If MsgBox("You have chosen space as the field separator. Is it likely that the fields are separated by comma?", vbYesNo) = vbYes Then
                            sUserSeparator = ","
                            VerifyFieldSeparator = True
                        Else
                            VerifyFieldSeparator = False
                        End If
                    Else
                        If InStr(sFirstLine, vbTab) > 0 Then
                            If MsgBox("You have chosen space as the field separator. Is it likely that the fields are separated by tab?", vbYesNo) = vbYes Then
                                sUserSeparator = vbTab
                                VerifyFieldSeparator = True
                            Else
                                VerifyFieldSeparator = False
                            End If
                        Else
                            VerifyFieldSeparator = False
                        End If
                    End If
                Else
                    ' A space-separated line always contains spaces, so here the test is whether
                    ' it parses into more than three fields. "a 1 2" fails, and "a 1 2 3" passes.
                    Dim sParts() As String = Nothing, nFields As Integer = 0
                    mStrUtil.LineParser3(sFirstLine, nFields, sParts, " ")
                    If nFields > 3 Then
                        VerifyFieldSeparator = True
                    Else
                        VerifyFieldSeparator = False
                    End If
                End If
            Case Else
                VerifyFieldSeparator = False
        End Select
    End Function

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        ' Leaves mDone False, so the GetInput function returns False without touching its ByRef
        ' arguments.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dlgDistributionArea_CausesValidationChanged(sender As Object, e As EventArgs) Handles Me.CausesValidationChanged
        ' In nearest-neighbour mode only the first radio button stays visible, relabelled, and it
        ' keeps the convex-hull method code.
        If mNND Then
            rbAsymptoticArea.Visible = False
            rbMinBoundRec.Visible = False
            rbConvexHull.Text = "Nearest-neighbor distance"
        Else
            rbAsymptoticArea.Visible = True
            rbMinBoundRec.Visible = True
            rbConvexHull.Text = "Convex-hull"
        End If
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        MsgBox("The input file is a plain text file containing multiple rows of data. Each row has multiple fields separated by comma or tab." & Environment.NewLine & _
               "There should be at least 4 columns of data: 1) taxon, 2) latitude, 3) longitude, 4) GroupID. " & _
               "The area or nearest distance statistics are calculated for samples having the same GroupID." & Environment.NewLine & _
               "If the input file contains more than four columns of data, or if the columns are not in the order above, please specify which " & _
               "columns these four columns are located. For example, if taxon, latitude, longitude and GroupID are at columns 5, 2, 4, 6, then " & _
               "enter 5, 2, 4, 6 in the column specification.", vbInformation, "Help")
    End Sub

    Private Sub dlgDistributionArea_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The area-method group is shown only when mComputeArea was set by
        ' GetInputForDistributionArea.
        gbArea.Visible = mComputeArea
    End Sub
End Class

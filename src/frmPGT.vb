' Shows a phylogeographic tree on a GMap.NET map, and computes distribution areas and
' nearest-neighbour distances from lists of geographic points. Load reads PGT.ini into mPGT
' (rewriting it with defaults when a setting is missing) and then builds the map control in code.
' Either open command cleans the input text and hands the OTU rows to
' Process_the_rest_of_PGT_file. That method fills the shared arrays mOTUName, mLat, mLng,
' mMarkerInd and mNumOTU, which mPlotTree.PlotPGT draws and the Raised and Vertical menu items
' redraw later. The map provider is held in mBing and mRegular1Hybrid2Satellite3 and applied by
' ChooseMap, and the branch-width items assume overlay 1 holds the tree route and overlay 2 the
' other routes.
Imports System.IO
Imports System.Net.Http
Imports System.Text.Json
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography



Public Class frmPGT
    ''' <summary>
    ''' Created in frmPGT_Load rather than by the designer; WithEvents lets the Handles myMap.*
    ''' handlers below attach as soon as the control is assigned.
    ''' </summary>
    Dim WithEvents myMap As GMapControl
    Dim mBing As Boolean   'True when the provider is BingMap. False for Google
    ''' <summary>
    ''' 1 = regular, 2 = hybrid, 3 = satellite, as read by ChooseMap. It is kept when the user
    ''' switches between Bing and Google, so the new provider shows the same kind of map.
    ''' </summary>
    Private mRegular1Hybrid2Satellite3 As Integer

    Dim mLat() As Double    'latitudes of the Lat-Lng pairs
    Dim mLng() As Double    'longitudes of the Lat-Lng pairs
    ''' <summary>
    ''' In three-column input the values cycle 0 to 36 (row index Mod 37); in four-column input they
    ''' are read from the fourth column.
    ''' </summary>
    Dim mMarkerInd() As Integer 'Sequential index for GMap to draw
    Dim mOTUName() As String    'OTU name
    ''' <summary>
    ''' Set only after the duplicate-name check passes, and passed as the OTU count to every RePlot
    ''' and RePlotVertical call.
    ''' </summary>
    Dim mNumOTU As Integer  'unique OTU number/name, matching the dimensionality of the Longitudes and Latitudes arrays
    ''' <summary>
    ''' Both colours are handed to dlgOption.SetOptions and RePlotVertical, and the branch-width
    ''' handlers use them for the routes in overlays 1 and 2.
    ''' </summary>
    Private mTreeBranchColor As Color = Color.Red
    Private mNonBranchColor As Color = Color.Blue

    '*******************************************************************************
    'File                   : frmPGT.vb
    'Purpose                : Phylogengraphic tree with Google Maps

    'added August 4, 2008   : Individual points connected by branches
    'last modified          : 9/2/2024
    '*******************************************************************************

    Private Sub frmPGT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Settings come from PGT.ini in the startup folder. If OpenDir or SaveDir is blank, or
        ' NumRecentFile is zero, after reading, the folders are checked, defaults are filled in
        ' and the file is rewritten; only then is the map control built.
        Dim EqualSignPos As Integer = 0
        Dim lineLst() As String
        Dim i As Integer
        Dim sFile As String
        sFile = IO.Path.Combine(Application.StartupPath, "PGT.ini")
        ' check for existence of configuration file
        If IO.File.Exists(sFile) Then
            lineLst = IO.File.ReadAllLines(sFile)
            For i = 0 To lineLst.Length - 1
                ' InStr is 1-based and returns 0 when there is no '='. For "SaveDir=abc" it
                ' returns 8, so Left takes the 7 characters "SaveDir" and Mid from position 9
                ' gives "abc".
                EqualSignPos = InStr(lineLst(i), "=")
                ' Each line is read as Key=Value. The key is the text before the first '=' and the
                ' value is everything after it, so a value may itself contain '='. A line without
                ' '=' has an empty key and is skipped.
                Select Case Microsoft.VisualBasic.Left(lineLst(i), Math.Max(EqualSignPos - 1, 0))
                    Case "SaveDir"
                        mPGT.sSaveDir = Mid(lineLst(i), EqualSignPos + 1)
                    Case "OpenDir"
                        mPGT.sOpenDir = Mid(lineLst(i), EqualSignPos + 1)
                    Case "NumRecentFile"
                        ' The value must be a whole number for CInt to convert it.
                        mPGT.NumRecentFile = CInt(Mid(lineLst(i), EqualSignPos + 1))
                    Case "DragMouseButton"

                End Select
            Next i
        End If
        ' Repair runs only when something is missing: each folder falls back to the startup folder
        ' when it is blank or no longer exists on disk, and the file is rewritten with all four
        ' keys.
        If mPGT.sOpenDir = "" Or mPGT.sSaveDir = "" Or mPGT.NumRecentFile = 0 Then
            If mPGT.sOpenDir = "" Then
                mPGT.sOpenDir = Application.StartupPath
            Else
                If System.IO.Directory.Exists(mPGT.sOpenDir) = False Then mPGT.sOpenDir = Application.StartupPath
            End If
            If mPGT.sSaveDir = "" Then
                mPGT.sSaveDir = Application.StartupPath
            Else
                If System.IO.Directory.Exists(mPGT.sSaveDir) = False Then mPGT.sSaveDir = Application.StartupPath
            End If
            mPGT.NumRecentFile = 4
            If mPGT.sDragMouseButton = "" Then
                mPGT.sDragMouseButton = "Right"
            End If
            'Write a new configuration file
            Dim SaveString As String
            ' Lines are joined with vbCrLf in the same Key=Value form the loop above parses, so
            ' the next start reads these values back.
            SaveString = "OpenDir=" & mPGT.sOpenDir & vbCrLf & "SaveDir=" & mPGT.sSaveDir & vbCrLf + "NumRecentFile=" & mPGT.NumRecentFile.ToString & vbCrLf & "DragMouseButton=" & mPGT.sDragMouseButton
            File.WriteAllText(sFile, SaveString)
        End If
        myMap = New GMapControl
        ' The global access mode is ServerOnly while the control is configured and ServerAndCache
        ' afterwards, and the control's Manager.Mode is set to ServerAndCache in between, so tiles
        ' are fetched from the server and cached.
        GMaps.Instance.Mode = AccessMode.ServerOnly
        With myMap
            .MapProvider = GMapProviders.BingMap
            .Dock = DockStyle.Fill
            .MinZoom = 1
            .MaxZoom = 20
            .Zoom = 5.0
            ' Start-up view at latitude 45.4, longitude -75.7, zoom 5. Opening a file later
            ' recentres the map on the mean of the OTU coordinates.
            .Position = New PointLatLng(45.4, -75.7)
            .CanDragMap = True
            ' Right-button dragging matches the default "Right" written to PGT.ini and the help
            ' message shown after plotting; mnuToolsOptions can switch it to the left button.
            .DragButton = System.Windows.Forms.MouseButtons.Right
            .Manager.Mode = AccessMode.ServerAndCache
            .ShowCenter = False
        End With
        GMaps.Instance.Mode = AccessMode.ServerAndCache
        ' The control is added in code, and BringToFront places it above the designer's controls
        ' in the form's z-order.
        Me.Controls.Add(myMap)
        myMap.BringToFront()
        ' These flags record the provider and map type set above (Bing, regular) so ChooseMap and
        ' the menu handlers start from the same state.
        mBing = True
        mRegular1Hybrid2Satellite3 = 1
    End Sub
    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Reads a single PGT file. Comment lines are removed, the tree is taken as the text up to the
    ''' first ';', the lines after the tree's line form the OTU table, and tabs and commas in the
    ''' table become spaces before the rows go to Process_the_rest_of_PGT_file.
    ''' </summary>
    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click
        Dim FileToRead As String
        Dim i, Uppi, NStrip As Integer
        Dim L1 As Integer
        Dim sLineEnd As String
        Dim TreeStartInd As Integer
        Dim LineArray() As String
        Dim s1, sTree As String

        i = 0
        NStrip = 0
        TreeStartInd = 0

        If mPGT.sOpenDir = "" Then
            mPGT.sOpenDir = CurDir()
        End If
        ' The second argument lists the extensions the dialog offers. An empty return means the
        ' dialog was cancelled.
        FileToRead = mFileUtil.GetOpenFileName("Open PGT file", "pgt,PGT,txt,dat,TXT,DAT,Txt,Dat", OpenFileDialog1, mPGT.sOpenDir, "")

        If FileToRead = "" Then Exit Sub
        sbReady.Text = "Busy ..."
        sbFile.Text = FileToRead
        s1 = File.ReadAllText(FileToRead)
        ' Every later Split and Join uses this separator, so lines are cut at the ending the file
        ' actually uses.
        sLineEnd = mStrUtil.GetLineEnd(s1)
        ReDim LineArray(-1)
        'Get rid of comments
        sTree = ""
        ' Only lines whose first character is '#' are dropped; a '#' further into a line is kept.
        ' Kept lines are moved down in place and NStrip counts them. For example,
        ' "#a","x","#b","y" becomes "x","y" with NStrip 2 before the array is shrunk.
        If InStr(s1, "#") > 0 Then
            LineArray = Split(s1, sLineEnd)
            Uppi = UBound(LineArray)
            For i = 0 To Uppi
                If (Microsoft.VisualBasic.Left(LineArray(i), 1) <> "#") Then
                    LineArray(NStrip) = LineArray(i)
                    NStrip = NStrip + 1
                End If
            Next i
            ReDim Preserve LineArray(NStrip - 1)
            s1 = Join(LineArray, sLineEnd)
        End If
        'find Tree
        L1 = InStr(s1, ";")
        ' The tree includes its ';', and the table starts after the line ending that follows it.
        ' For "(A,B);" + line end + "A 45 -75", sTree is "(A,B);" and s1 is "A 45 -75". The second
        ' InStr searches from the ';' onward.
        If L1 > 0 Then
            sTree = Microsoft.VisualBasic.Left(s1, L1)
            L1 = InStr(L1, s1, sLineEnd)
            s1 = Mid(s1, L1 + sLineEnd.Length)
        End If
        ' Tabs and commas become spaces so the rows can be split on spaces alone. This runs after
        ' the tree is cut out, so the commas inside the tree are left alone.
        s1 = Replace(s1, vbTab, " ")
        s1 = Replace(s1, ",", " ")
        LineArray = Split(s1, sLineEnd)
        ' TreeStartInd is 0 here; the callee overwrites that parameter from the data.
        Process_the_rest_of_PGT_file(LineArray, sTree, TreeStartInd)
        sbReady.Text = "Ready"
    End Sub
    ''' <summary>
    ''' Fills the shared OTU arrays from the table rows and plots them. The field count of the first
    ''' row selects the format for the whole table: three fields (name, latitude, longitude) or
    ''' more, with the fourth field giving the marker index. In the three-field form the rows are
    ''' sorted along the axis with the wider spread. The map is then centred on the mean position.
    ''' </summary>
    Private Sub Process_the_rest_of_PGT_file(ByVal LineArray() As String, ByVal sTree As String, ByVal UppInd As Integer)
        Dim PhenotypeMatrix() As String = {}  'just to see whether the matrix format is 012 or original PGT format
        Dim NTr As Integer
        Dim i As Integer
        Dim Lng_Mean, Lat_Mean, Lat2_Mean, Lng2_Mean As Double
        Dim Lng_Var, Lat_Var As Double  'sample variances
        Dim NOTU As Integer
        Dim sOffendingName As String

        'Find number of OTU or specimen
        For i = LineArray.Length - 1 To 0 Step -1
            If Trim(LineArray(i)) <> "" Then
                UppInd = i
                Exit For
            End If
        Next
        ReDim mOTUName(UppInd), mLat(UppInd), mLng(UppInd), mMarkerInd(UppInd)

        ' NTr, as set by LineParser3 for this first row, decides the format for every row below.
        LineParser3(LineArray(0), NTr, PhenotypeMatrix, " ")
        mOTUName(0) = PhenotypeMatrix(0)
        mLat(0) = Val(PhenotypeMatrix(1))
        mLng(0) = Val(PhenotypeMatrix(2))

        ' With no tree in the input, a single-leaf tree is built from the first OTU; for a first
        ' name "A" it is "(A:0.0);".
        If sTree = "" Then sTree = "(" & mOTUName(0) & ":0.0);"
        Lng_Mean = mLng(0)
        Lat_Mean = mLat(0)
        ' The sums and sums of squares start from row 0; the loops below add rows 1 to UppInd.
        Lat2_Mean = mLat(0) ^ 2
        Lng2_Mean = mLng(0) ^ 2
        NOTU = UppInd + 1
        'Get overlays removed
        myMap.Overlays.Clear()
        If NTr = 3 Then

            For i = 1 To UppInd
                LineParser3(LineArray(i), NTr, PhenotypeMatrix, " ")
                mOTUName(i) = PhenotypeMatrix(0)
                mLat(i) = Val(PhenotypeMatrix(1))
                mLng(i) = Val(PhenotypeMatrix(2))
                Lat_Mean = Lat_Mean + mLat(i)
                Lat2_Mean = Lat2_Mean + mLat(i) * mLat(i)
                Lng_Mean = Lng_Mean + mLng(i)
                Lng2_Mean = Lng2_Mean + mLng(i) * mLng(i)
            Next i
            ' Sums become means over all NOTU = UppInd + 1 rows.
            Lat_Mean = Lat_Mean / NOTU
            Lng_Mean = Lng_Mean / NOTU
            'To save time I use n, not n-1, as the denominator: enough to compare the spreads
            Lat_Var = Lat2_Mean / NOTU - Lat_Mean * Lat_Mean
            Lng_Var = Lng2_Mean / NOTU - Lng_Mean * Lng_Mean
            ' The three arrays are sorted together along the axis with the larger spread, which is
            ' passed first. For example, latitudes 10 and 20 give a mean of 15, a mean square of
            ' 250 and a variance of 250 - 225 = 25; longitudes 0 and 2 give 1, so latitude is
            ' used.
            If Lat_Var > Lng_Var Then
                XuSortRank.QuickSort3ArrayA(mLat, mLng, mOTUName, 0, UppInd)
            Else
                XuSortRank.QuickSort3ArrayA(mLng, mLat, mOTUName, 0, UppInd)
            End If
            ' Markers cycle through 37 indices, so the OTU in sorted position 37 reuses index 0.
            For i = 0 To UppInd
                mMarkerInd(i) = i Mod 37
            Next i
        Else 'one line per OTU
            ' Val turns a non-numeric fourth field into 0. In this format the rows are neither
            ' sorted nor measured for spread, so the input order is kept.
            mMarkerInd(0) = Val(PhenotypeMatrix(3))
            For i = 1 To UppInd
                LineParser3(LineArray(i), NTr, PhenotypeMatrix, " ")
                mOTUName(i) = PhenotypeMatrix(0)
                mLat(i) = Val(PhenotypeMatrix(1))
                mLng(i) = Val(PhenotypeMatrix(2))
                mMarkerInd(i) = Val(PhenotypeMatrix(3))
                Lat_Mean = Lat_Mean + mLat(i)
                Lng_Mean = Lng_Mean + mLng(i)
            Next i
            Lat_Mean = Lat_Mean / NOTU
            Lng_Mean = Lng_Mean / NOTU
        End If

        sOffendingName = ""
        ' The names are checked only after all rows are parsed. When a name repeats, the first
        ' repeat found in sorted order is reported and nothing is plotted.
        If OTUNameRedundant(mOTUName, sOffendingName) Then
            MsgBox("All OTUs/specimens must have unique names. Your input file does not meet this requirement, e.g., " & sOffendingName & " appeared muultiple times.", MsgBoxStyle.Information)
            Exit Sub
        End If
        mNumOTU = UppInd + 1
        ' PlotPGT receives the tree text and the parallel arrays; the usage hint appears only when
        ' it returns True.
        If mPlotTree.PlotPGT(sTree, mOTUName, mLat, mLng, mMarkerInd, mNumOTU, myMap, 1, True) Then
            MsgBox("Right mouse button to drag map, middle mouse wheel to zoom, and mouse over markers to see species names.", MsgBoxStyle.ApplicationModal)
        End If
        ' The map is centred on the arithmetic mean of all OTU coordinates, whether or not PlotPGT
        ' succeeded.
        myMap.Position = New GMap.NET.PointLatLng(Lat_Mean, Lng_Mean)
    End Sub
    Private Sub myMap_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles myMap.KeyPress
        Dim KeyCharPressed As Char

        KeyCharPressed = e.KeyChar

        ' Each press of '<' or '>' turns the map bearing by one degree.
        If KeyCharPressed = "<" Then
            myMap.Bearing = myMap.Bearing - 1
        ElseIf KeyCharPressed = ">" Then
            myMap.Bearing = myMap.Bearing + 1
        End If
    End Sub
    Private Sub myMap_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myMap.MouseWheel
        'sender is GMapCntrol
        If e.Delta <> 0 Then
            ' Keeps the track bar in step with wheel zooming. The bar works in tenths of a zoom
            ' level, so zoom 5.3 becomes 53.
            TrackBar1.Value = CInt(myMap.Zoom * 10)
        End If
    End Sub
    Private Sub mnuHelpUserManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpUserManual.Click
        frmHelp.Show()
    End Sub
    Private Sub TrackBar1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        Dim nZoom As Double
        ' The reverse of the wheel mapping: a bar value of 53 gives zoom 5.3. Values below 10 are
        ' clamped to zoom 1, the control's MinZoom.
        nZoom = TrackBar1.Value / 10.0
        If nZoom < 1 Then nZoom = 1
        myMap.Zoom = nZoom
    End Sub
    Private Sub mnuFilePrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrint.Click
        ' Removed first, so a second Print does not attach the handler twice.
        RemoveHandler PrintDocument1.PrintPage, AddressOf Me.PrintDocument1_PrintPage
        AddHandler PrintDocument1.PrintPage, AddressOf Me.PrintDocument1_PrintPage
        ' The preview dialog renders its pages by raising PrintPage; the document is printed again
        ' only when the dialog reports OK.
        PrintPreviewDialog1.Document = PrintDocument1
        PrintPreviewDialog1.ShowDialog()
        If PrintPreviewDialog1.DialogResult = DialogResult.OK Then
            PrintDocument1.Print()
        End If
    End Sub
    ''' <summary>
    ''' Each page is a fresh snapshot of the current map, drawn at the graphics origin in a
    ''' rectangle of the bitmap's size. HasMorePages is never set, so the document has one page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        'Construct a bitmap from the map
        Dim bm As Bitmap = myMap.ToImage

        'Create a rectangle of the bitmap's size.
        Dim rect As New Rectangle(New Point(0, 0), bm.Size)

        'Draw a bitmap into this rectangle.
        e.Graphics.DrawImage(bm, rect)
        ' The snapshot is disposed once drawn; every PrintPage call makes its own.
        bm.Dispose()
    End Sub
    Private Sub mnuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click
        Dim ImageOutFile As String

        If mPGT.sSaveDir = "" Then mPGT.sSaveDir = CurDir()

        ' The file type offered is png; an empty name means the dialog was cancelled.
        ImageOutFile = mFileUtil.GetSaveFileName("Save image to", "png", SaveFileDialog1, mPGT.sSaveDir, "")
        If ImageOutFile = "" Then Exit Sub
        ' Using disposes the snapshot even when Save throws.
        Using bm As Bitmap = myMap.ToImage
            bm.Save(ImageOutFile)
        End Using
    End Sub

    Private Sub mnuMapRegular_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapRegular.Click
        ' Each map-type item stores its type, reapplies it through ChooseMap with the current
        ' provider flag, and ticks only its own menu entry.
        mRegular1Hybrid2Satellite3 = 1
        ChooseMap(mBing, mRegular1Hybrid2Satellite3)
        mnuMapRegular.Checked = True
        mnuMapHybrid.Checked = False
        mnuMapSatellite.Checked = False
    End Sub

    Private Sub mnuMapHybrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapHybrid.Click
        mRegular1Hybrid2Satellite3 = 2
        ChooseMap(mBing, mRegular1Hybrid2Satellite3)
        mnuMapRegular.Checked = False
        mnuMapHybrid.Checked = True
        mnuMapSatellite.Checked = False
    End Sub

    Private Sub mnuMapSatellite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapSatellite.Click
        mRegular1Hybrid2Satellite3 = 3
        ' Only Google gets this warning; Bing satellite is applied without a prompt.
        If mBing = False Then
            MsgBox("Google satellite maps are extremely slow and may not respond at all. If you see unpopulated squares, just click 'Map|Bing maps' to go back.", MsgBoxStyle.ApplicationModal)
        End If
        ChooseMap(mBing, mRegular1Hybrid2Satellite3)
        mnuMapRegular.Checked = False
        mnuMapHybrid.Checked = False
        mnuMapSatellite.Checked = True
    End Sub

    ''' <summary>
    ''' Each width item replaces the pen of route 0 in overlay 1 (tree colour) and of every route in
    ''' overlay 2 (non-branch colour) with a pen of the item's width. The four handlers differ only
    ''' in that width. The guard skips the work when the map has no overlays.
    ''' </summary>
    Private Sub mnuBranchWidth1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBranchWidth1.Click
        'User can change the width of the branches.
        Dim i As Integer

        If myMap.Overlays.Count <= 0 Then Exit Sub
        myMap.Overlays(1).Routes(0).Stroke = New Pen(mTreeBranchColor, 1)
        For i = 0 To myMap.Overlays(2).Routes.Count - 1
            myMap.Overlays(2).Routes(i).Stroke = New Pen(mNonBranchColor, 1)
        Next i
        ' Refresh redraws the routes with the new pens.
        myMap.Refresh()
    End Sub

    ''' <summary>
    ''' Same as mnuBranchWidth1_Click, with width 2.
    ''' </summary>
    Private Sub BranchWidth2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BranchWidth2.Click
        Dim i As Integer
        If myMap.Overlays.Count <= 0 Then Exit Sub
        myMap.Overlays(1).Routes(0).Stroke = New Pen(mTreeBranchColor, 2)
        For i = 0 To myMap.Overlays(2).Routes.Count - 1
            myMap.Overlays(2).Routes(i).Stroke = New Pen(mNonBranchColor, 2)
        Next i
        myMap.Refresh()
    End Sub

    ''' <summary>
    ''' Same as mnuBranchWidth1_Click, with width 3.
    ''' </summary>
    Private Sub BranchWidth3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BranchWidth3.Click
        Dim i As Integer
        If myMap.Overlays.Count <= 0 Then Exit Sub
        myMap.Overlays(1).Routes(0).Stroke = New Pen(mTreeBranchColor, 3)
        For i = 0 To myMap.Overlays(2).Routes.Count - 1
            myMap.Overlays(2).Routes(i).Stroke = New Pen(mNonBranchColor, 3)
        Next i
        myMap.Refresh()
    End Sub

    ''' <summary>
    ''' Same as mnuBranchWidth1_Click, with width 4.
    ''' </summary>
    Private Sub BranchWidth4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BranchWidth4.Click
        Dim i As Integer
        If myMap.Overlays.Count <= 0 Then Exit Sub
        myMap.Overlays(1).Routes(0).Stroke = New Pen(mTreeBranchColor, 4)
        For i = 0 To myMap.Overlays(2).Routes.Count - 1
            myMap.Overlays(2).Routes(i).Stroke = New Pen(mNonBranchColor, 4)
        Next i
        myMap.Refresh()
    End Sub

    Private Sub myMap_OnMarkerEnter(ByVal item As GMapMarker) Handles myMap.OnMarkerEnter

    End Sub

    ''' <summary>
    ''' Puts a snapshot of the map on the clipboard; any exception is shown in a message box instead
    ''' of being raised.
    ''' </summary>
    Private Sub mnuMapCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Clipboard.SetImage(myMap.ToImage)
            MsgBox("You can now go to a graphic program, e.g., PowerPoint, to paste", MsgBoxStyle.ApplicationModal, "Copy successful")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error copying map!")
        End Try
    End Sub


    ''' <summary>
    ''' Reads a tree file, asks for a branch-length cutoff (default 0.0001) and shows the tree that
    ''' mPhylogeny.ConsensusToMultifurcatePhyML builds from it, or its error text. Val turns a
    ''' non-numeric cutoff into 0.
    ''' </summary>
    Private Sub TestToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestToolStripMenuItem.Click
        Dim FromFileContent, s1, s1ErrString As String
        Dim Cutoff As Double
        Dim sFileName As String
        s1 = ""
        s1ErrString = ""
        sFileName = mFileUtil.GetOpenFileName("Open", "dnd,pgt", OpenFileDialog1, mPGT.sOpenDir, "")
        If sFileName = "" Then Exit Sub
        FromFileContent = System.IO.File.ReadAllText(sFileName)

        ' The box offers only Yes and No, so this goes on exactly when Yes is chosen.
        If Not (MsgBox("This is to test the effect of collapsing of short branches on visualization", MsgBoxStyle.YesNo) = MsgBoxResult.No) Then
            Cutoff = Val(InputBox("Input cutoff", "Input", "0.0001"))
            If mPhylogeny.ConsensusToMultifurcatePhyML(FromFileContent, Cutoff, s1, s1ErrString) Then
                frmTest.txtDisplay.Text = s1
                frmTest.ShowDialog()
            Else
                MsgBox(s1ErrString, MsgBoxStyle.ApplicationModal)
            End If
        End If
    End Sub
    Private Sub mnuMapGoogle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapGoogle.Click
        ' If the user answers No, mBing and the menu ticks stay as they were.
        If MsgBox("Google maps are slow in updating. Are you sure that you need it?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            mBing = False
            ChooseMap(mBing, mRegular1Hybrid2Satellite3)
            mnuMapGoogle.Checked = True
            mnuMapBing.Checked = False
        End If
    End Sub

    Private Sub mnuMapBing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapBing.Click
        ' Bing needs no confirmation; the current map type is reapplied with the Bing provider.
        mBing = True
        ChooseMap(mBing, mRegular1Hybrid2Satellite3)
        mnuMapGoogle.Checked = False
        mnuMapBing.Checked = True
    End Sub
    ''' <summary>
    ''' Maps the provider flag and map type to a GMap.NET provider. For Google, types 2 and 3 both
    ''' give GoogleTerrainMap. A type outside 1 to 3 leaves the current provider in place.
    ''' </summary>
    Private Sub ChooseMap(ByVal bBing As Boolean, ByVal Regular1Hybrid2Satellite3 As Integer)
        If bBing = True Then
            Select Case Regular1Hybrid2Satellite3
                Case 1
                    myMap.MapProvider = BingMapProvider.Instance
                Case 2
                    myMap.MapProvider = BingHybridMapProvider.Instance
                Case 3
                    myMap.MapProvider = BingSatelliteMapProvider.Instance
            End Select
        Else
            Select Case Regular1Hybrid2Satellite3
                Case 1
                    myMap.MapProvider = GMapProviders.GoogleMap
                Case 2
                    myMap.MapProvider = GMapProviders.GoogleTerrainMap
                Case 3
                    myMap.MapProvider = GMapProviders.GoogleTerrainMap

            End Select

        End If
    End Sub

    Private Sub mnuToolsOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsOptions.Click
        Dim bLeftMouseButton As Boolean

        ' When SetOptions returns False nothing changes. Otherwise the returned flag picks the
        ' drag button, and the colours given to SetOptions are the ones later redraws and width
        ' changes use.
        If dlgOption.SetOptions(bLeftMouseButton, mTreeBranchColor, mNonBranchColor) = False Then Exit Sub
        If bLeftMouseButton Then
            myMap.DragButton = System.Windows.Forms.MouseButtons.Left
        Else
            myMap.DragButton = System.Windows.Forms.MouseButtons.Right
        End If

    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        frmAbout.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens a tree file and a separate location file. The tree is normalised by
    ''' mPhylogeny.TreeNoFrill, and a non-zero ProgramName marks it as a consensus tree, which the
    ''' user must confirm. The location file gets the same tab, comma and comment handling as the
    ''' single-file path before its rows go to Process_the_rest_of_PGT_file.
    ''' </summary>
    Private Sub mnuFileOpen2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen2.Click
        Dim sTreeFile, sLocFile, sTreeFromFile, sLocFromFile, s1, sTree, s1ErrString As String
        Dim i As Integer
        Dim Uppi, NStrip As Integer
        Dim sLineEnd As String
        Dim TreeStartInd As Integer
        Dim LineArray() As String
        Dim ProgramName As Byte
        Dim IncludeInnerNodeName As Boolean

        If mPGT.sOpenDir = "" Then
            mPGT.sOpenDir = CurDir()
        End If
        sTreeFile = ""
        sLocFile = ""
        If dlgOpen2.GetTreeGeoInput(sTreeFile, sLocFile) = False Then Exit Sub
        With sbReady
            .Text = "Busy ..."
            sbFile.Text = sTreeFile & " + " & sLocFile
        End With
        i = 0
        NStrip = 0
        TreeStartInd = 0
        sTree = ""
        sTreeFromFile = File.ReadAllText(sTreeFile)
        s1ErrString = ""
        ' TreeNoFrill fills ProgramName, sTree, IncludeInnerNodeName and s1ErrString; a False
        ' return shows the error text and stops.
        If mPhylogeny.TreeNoFrill(ProgramName, sTreeFromFile, sTree, IncludeInnerNodeName, s1ErrString) = False Then
            MsgBox("Error in Tree:" & Environment.NewLine & s1ErrString, MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If
        If ProgramName <> 0 Then
            If MsgBox("The input tree looks like a consensus tree (which is not standardized), and may not be displayed properly. Proceed?", MsgBoxStyle.YesNo, "User input") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        sLocFromFile = File.ReadAllText(sLocFile)
        s1 = sLocFromFile
        sLineEnd = mStrUtil.GetLineEnd(s1)
        ReDim LineArray(-1)
        ' Here tabs and commas are replaced before the comment lines are removed. Only a leading
        ' '#' is tested, so the order gives the same rows as in mnuFileOpen_Click.
        s1 = Replace(s1, vbTab, " ")
        s1 = Replace(s1, ",", " ")
        LineArray = Split(s1, sLineEnd)
        'Get rid of comments
        If InStr(s1, "#") > 0 Then
            Uppi = UBound(LineArray)
            For i = 0 To Uppi
                If (Microsoft.VisualBasic.Left(LineArray(i), 1) <> "#") Then
                    LineArray(NStrip) = LineArray(i)
                    NStrip = NStrip + 1
                End If
            Next i
            ReDim Preserve LineArray(NStrip - 1)
            s1 = Join(LineArray, sLineEnd)
            ' The join and split rebuild the array from the rows that were kept, each row still
            ' separated by the file's own line ending.
            LineArray = Split(s1, sLineEnd)
        End If
        Process_the_rest_of_PGT_file(LineArray, sTree, TreeStartInd)
        sbReady.Text = "Ready"
    End Sub
    ''' <summary>
    ''' Works on a sorted copy so the caller's order, which keeps names aligned with mLat and mLng,
    ''' is untouched. Sorting puts equal names next to each other, so one pass over neighbours finds
    ''' the first duplicate: {"B","A","B"} sorts to {"A","B","B"} and reports "B". An array of zero
    ''' or one name returns False.
    ''' </summary>
    Private Function OTUNameRedundant(ByVal OTUName() As String, ByRef sOffendingName As String) As Boolean
        Dim i As Integer
        Dim OTUNameCopy() As String

        ReDim OTUNameCopy(OTUName.Length - 1)
        OTUName.CopyTo(OTUNameCopy, 0)
        Array.Sort(OTUNameCopy)
        For i = 1 To OTUNameCopy.Length - 1
            If OTUNameCopy(i) = OTUNameCopy(i - 1) Then
                sOffendingName = OTUNameCopy(i)
                OTUNameRedundant = True
                Exit Function
            End If
        Next
        OTUNameRedundant = False
    End Function
    ''' <summary>
    ''' Each Raised item calls mPlotTree.RePlot with the arrays from the last load and the current
    ''' zoom; the items differ only in the number passed after mNumOTU (0.5, 0.1, 1, 2 or 5).
    ''' </summary>
    Private Sub mnuMapRaised05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapRaised05.Click
        mPlotTree.RePlot(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 0.5, myMap.Zoom, 1, True)
    End Sub

    Private Sub mnuMapRaised01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapRaised01.Click
        mPlotTree.RePlot(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 0.1, myMap.Zoom, 1, True)
    End Sub

    Private Sub mnuMapRaised1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapRaised1.Click
        mPlotTree.RePlot(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 1, myMap.Zoom, 1, True)
    End Sub

    Private Sub mnuMapRaised2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapRaised2.Click
        mPlotTree.RePlot(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 2, myMap.Zoom, 1, True)
    End Sub

    Private Sub mnuMapRaised5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapRaised5.Click
        mPlotTree.RePlot(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 5, myMap.Zoom, 1, True)
    End Sub

    Private Sub mnuMapRaisedCustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapRaisedCustom.Click
        Dim nDist As Single

        ' Any value above zero is passed to RePlot. Zero, negative values and non-numeric text
        ' (which Val turns into 0) leave the map as it is.
        nDist = CSng(Val(InputBox("Enter a positive value between 0.1 and 10", "Input", 0.5)))
        If nDist > 0 Then
            mPlotTree.RePlot(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, nDist, myMap.Zoom, 1, True)
        End If
    End Sub

    Private Sub mnuMapVertical2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapVertical2.Click
        ' The Vertical items call RePlotVertical with the stored arrays, the current zoom and both
        ' colours, differing only in the number passed after mNumOTU (2, 5, 10, 20, 50 or a custom
        ' value).
        mPlotTree.RePlotVertical(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 2, myMap.Zoom, mNonBranchColor, mTreeBranchColor, 1, True)
    End Sub

    Private Sub mnuMapVertical5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapVertical5.Click
        mPlotTree.RePlotVertical(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 5, myMap.Zoom, mNonBranchColor, mTreeBranchColor, 1, True)
    End Sub

    Private Sub mnuMapBearing0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapBearing0.Click
        ' The Bearing items set an absolute bearing, unlike '<' and '>', which step the current
        ' one by a degree.
        myMap.Bearing = 0
    End Sub

    Private Sub mnuMapBearing5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapBearing5.Click
        myMap.Bearing = 5
    End Sub

    Private Sub mnuMapBearing10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapBearing10.Click
        myMap.Bearing = 10
    End Sub

    Private Sub mnuMapBearing20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapBearing20.Click
        myMap.Bearing = 20
    End Sub

    Private Sub mnuMapBearing40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapBearing40.Click
        myMap.Bearing = 40
    End Sub

    Private Sub mnuGeoScreenCapture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGeoScreenCapture.Click
        ' The screen capture is handled entirely by mWinAPI.CopyPaste.
        mWinAPI.CopyPaste()
    End Sub

    ''' <summary>
    ''' The dialog supplies taxon names, coordinates, group ids, the method code, the split flag, an
    ''' optional output path and the list of N values. All points are plotted and the map is centred
    ''' on their mean. The branch then either subsamples the whole point set for each N, or computes
    ''' one area per group, where groups are runs of consecutive rows with the same id. The report
    ''' is written to sData when a path is given, and is always displayed.
    ''' </summary>
    Private Sub FileOpenArea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileOpenArea.Click
        'Calculate distribution area
        Dim FileToRead As String = ""
        Dim sTaxon(), s1 As String
        Dim sData As String = ""
        Dim Latitude(), Longitude() As Double
        Dim GroupID(), OTUGroup() As Integer
        Dim sb As New System.Text.StringBuilder
        Dim PtsByGroup As List(Of PointLatLng)
        Dim i As Integer = 0
        Dim GroupLatitude As Double = 0
        Dim GroupLongitude As Double = 0
        Dim GroupArea(), SD_GroupArea() As Double
        Dim FirstTaxonInGroup(), LastTaxonInGroup() As String
        Dim MaxGroupSize As Integer
        Dim bSplitByGroup As Boolean
        Dim PointPGT As List(Of PointLatLng)
        Dim PtLatLng As PointLatLng
        Dim bytMethod012 As Byte
        Dim N_to_Use() As Integer = Nothing
        Dim RP As clsMathnetNumericsStats

        ' A False return means the dialog was cancelled, and nothing is plotted or computed.
        If dlgDistributionArea.GetInputForDistributionArea(FileToRead, sTaxon, Latitude, Longitude, OTUGroup, bytMethod012, bSplitByGroup, sData, N_to_Use) = False Then Exit Sub

        sbReady.Text = "Busy ..."
        sbFile.Text = FileToRead

        PointPGT = New List(Of PointLatLng)
        PtsByGroup = New List(Of PointLatLng)
        ' The progress bar counts points, from 0 to one less than their number.
        With sbProgress.ProgressBar
            .Minimum = 0
            .Maximum = sTaxon.Length - 1
        End With
        For i = 0 To sTaxon.Length - 1
            GroupLatitude = GroupLatitude + Latitude(i)
            GroupLongitude = GroupLongitude + Longitude(i)
            PtLatLng = New PointLatLng(Latitude(i), Longitude(i))
            PointPGT.Add(PtLatLng)
            sbProgress.ProgressBar.Value = i
        Next i
        sbProgress.ProgressBar.Value = 0
        ' The sums become the mean latitude and longitude of all points, used as the map centre.
        GroupLatitude = GroupLatitude / sTaxon.Length
        GroupLongitude = GroupLongitude / sTaxon.Length
        mPlotTree.PlotPoints(PointPGT, myMap, OTUGroup, sbProgress.ProgressBar, True)
        myMap.Position = New PointLatLng(GroupLatitude, GroupLongitude)

        ' With bSplitByGroup set, the group ids are not used: the whole point set is subsampled
        ' for each N with 100 repeats, and result(0) and result(1) are printed as the mean area
        ' and its SD.
        If bSplitByGroup Then
            Dim NumSubSamples As Integer = 100
            Dim vAreaMean = New Double(N_to_Use.Length - 1) {}
            Dim vAreaSD = New Double(N_to_Use.Length - 1) {}
            With sbProgress.ProgressBar
                .Minimum = 0
                .Maximum = N_to_Use.Length - 1
            End With
            Dim result() As Double
            For i = 0 To N_to_Use.Length - 1
                result = mSpatialEcol.SubsampledConvexHullArea(PointPGT, N_to_Use(i), NumSubSamples)
                vAreaMean(i) = result(0)
                vAreaSD(i) = result(1)
                sbProgress.ProgressBar.Value = i
            Next
            sbProgress.ProgressBar.Value = 0
            sb.AppendLine("Distribution area based on geographic points, calculated with PGT (Quaronix 2019).")
            s1 = "Method used: "
            ' In this branch bytMethod012 only changes the report text; SubsampledConvexHullArea
            ' is called whatever its value.
            Select Case bytMethod012
                Case 0
                    s1 &= "Convex hull."
                Case 1
                    s1 &= "Minimim bounding rectangle."
                Case 2
                    s1 &= "Asymptotic area based on samples of different sizes." & Environment.NewLine
                    s1 &= "(Will use Convex hull when n < 30.)"
            End Select
            sb.AppendLine(s1)
            sb.AppendLine("The input has " & sTaxon.Length & " geographic points. " & "Subsamples were taken for each specified N with " & NumSubSamples & " repeats. " & "Mean and standard deviation (STD) were in the output.")
            sb.AppendLine("GroupN                Area           SD_Area")
            For i = 0 To N_to_Use.Length - 1
                sb.AppendLine(mStrUtil.NFInt(N_to_Use(i), 6) & mStrUtil.NF(vAreaMean(i), 20, 4) & mStrUtil.NF(vAreaSD(i), 20, 4))
            Next i
        Else
            Dim NumCPA As Integer
            Dim GroupN() As Integer
            Dim GroupInd_CC As Integer
            Dim GroupStartInd_CC As Integer
            Dim MinNumPoints As Integer = 50

            RP = New clsMathnetNumericsStats
            ' The per-group arrays get CInt(n / 3) + 1 slots; for 10 points CInt(3.33) is 3,
            ' giving indices 0 to 3.
            NumCPA = CInt(sTaxon.Length / 3)
            ReDim GroupID(NumCPA), FirstTaxonInGroup(NumCPA), LastTaxonInGroup(NumCPA), GroupN(NumCPA), GroupArea(NumCPA), SD_GroupArea(NumCPA)
            GroupID(0) = OTUGroup(0)
            FirstTaxonInGroup(0) = sTaxon(0)
            ' Here MaxGroupSize tracks the longest taxon name, which later sets the width of the
            ' name columns.
            MaxGroupSize = sTaxon(0).Length
            GroupInd_CC = 0
            GroupStartInd_CC = 0
            With sbProgress.ProgressBar
                .Minimum = 0
                .Maximum = PointPGT.Count - 1
            End With
            For i = 0 To PointPGT.Count - 1
                'MaxGroupSize is equivalent to the length of the longest Taxon name
                If MaxGroupSize < sTaxon(i).Length Then MaxGroupSize = sTaxon(i).Length
                'When there is a new group
                If GroupID(GroupInd_CC) <> OTUGroup(i) And PtsByGroup.Count >= 4 Then
                    'Take care of the count first
                    If bytMethod012 = 2 Then
                        ' Method 2 passes RP and MinNumPoints for the fitted estimate; methods 0
                        ' and 1 pass no optimizer and also draw the group's polygon on the map.
                        Call ComputeAreaForOneGroup(i, PtsByGroup, GroupStartInd_CC, GroupInd_CC, sTaxon,
                                                LastTaxonInGroup, GroupN, bytMethod012, GroupArea, SD_GroupArea, RP, MinNumPoints)
                    Else
                        Call ComputeAreaForOneGroup(i, PtsByGroup, GroupStartInd_CC, GroupInd_CC, sTaxon,
                                                LastTaxonInGroup, GroupN, bytMethod012, GroupArea, SD_GroupArea, Nothing, 50)
                        mPlotTree.PlotPolygon(PtsByGroup, myMap, 1)
                    End If

                    ' The list is cleared only after the area and the polygon have read it. Row i
                    ' is the first row of the next group, so it becomes the new start index and
                    ' supplies the new id and first taxon.
                    PtsByGroup.Clear()
                    GroupInd_CC = GroupInd_CC + 1
                    GroupStartInd_CC = i
                    GroupID(GroupInd_CC) = OTUGroup(i)
                    FirstTaxonInGroup(GroupInd_CC) = sTaxon(i)
                End If
                PtsByGroup.Add(PointPGT(i))
                sbProgress.ProgressBar.Value = i
            Next i
            sbProgress.ProgressBar.Value = 0
            ' After the loop, i equals the number of points, so ComputeAreaForOneGroup takes the
            ' last taxon from the final row and N as the count minus the start index; with 8
            ' points and start 4, N is 4.
            If PtsByGroup.Count >= 4 Then
                If bytMethod012 = 2 Then
                    Call ComputeAreaForOneGroup(i, PtsByGroup, GroupStartInd_CC, GroupInd_CC, sTaxon,
                                            LastTaxonInGroup, GroupN, bytMethod012, GroupArea, SD_GroupArea, RP, MinNumPoints)
                Else
                    Call ComputeAreaForOneGroup(i, PtsByGroup, GroupStartInd_CC, GroupInd_CC, sTaxon,
                                            LastTaxonInGroup, GroupN, bytMethod012, GroupArea, SD_GroupArea, Nothing, 50)
                    mPlotTree.PlotPolygon(PtsByGroup, myMap, 1)
                End If

                PtsByGroup.Clear()
                GroupInd_CC = GroupInd_CC + 1
            End If
            PointPGT.Clear()
            ' The name columns are the longest name plus one, but at least 22 characters wide.
            MaxGroupSize = MaxGroupSize + 1
            If MaxGroupSize < 22 Then
                MaxGroupSize = 22
            End If
            sb.AppendLine("Distribution area based on geographic points, calculated with PGT (Quaronix 2019")
            s1 = "Method used: "
            Select Case bytMethod012
                Case 0
                    s1 &= "Convex hull."
                Case 1
                    s1 &= "Minimim bounding rectangle."
                Case 2
                    s1 &= "Asymptotic area based on samples of different sizes." &
                    Environment.NewLine
                    s1 &= "(Will use Convex hull when n < " & MinNumPoints & ".)" &
                    Environment.NewLine
            End Select
            sb.AppendLine(s1)
            sb.AppendLine("A minimum of " & 4 & " points is required to computer the distribution area.")
            sb.AppendLine()

            If bytMethod012 = 2 Then
                sb.AppendLine("Group GroupID " & mStrUtil.FmtStr("First_Taxon_In_Group", MaxGroupSize, True) & mStrUtil.FmtStr("last_Taxon_In_Group", MaxGroupSize, True) &
                    "     N            Area         SD_Area")
            Else
                sb.AppendLine("Group GroupID " & mStrUtil.FmtStr("First_Taxon_In_Group", MaxGroupSize, True) & mStrUtil.FmtStr("last_Taxon_In_Group", MaxGroupSize, True) &
                    "     N            Area")
            End If
            ' GroupInd_CC counts the groups that were closed, so only groups that had an area
            ' computed are printed.
            For i = 0 To GroupInd_CC - 1
                If bytMethod012 = 2 Then
                    sb.AppendLine(mStrUtil.NFInt(i, 5) & mStrUtil.NFInt(GroupID(i), 8) & " " & mStrUtil.FmtStr(FirstTaxonInGroup(i), MaxGroupSize, True) _
                              & mStrUtil.FmtStr(LastTaxonInGroup(i), MaxGroupSize, True) & mStrUtil.NFInt(GroupN(i), 6) & mStrUtil.NF(GroupArea(i), 16, 4) &
                                mStrUtil.NF(SD_GroupArea(i), 16, 4))
                Else
                    sb.AppendLine(mStrUtil.NFInt(i, 5) & mStrUtil.NFInt(GroupID(i), 8) & " " & mStrUtil.FmtStr(FirstTaxonInGroup(i), MaxGroupSize, True) _
                              & mStrUtil.FmtStr(LastTaxonInGroup(i), MaxGroupSize, True) & mStrUtil.NFInt(GroupN(i), 6) & mStrUtil.NF(GroupArea(i), 16, 4))
                End If
            Next
        End If

        ' The file is written only when the dialog supplied a path; the text is shown either way.
        If sData <> "" Then System.IO.File.WriteAllText(sData, sb.ToString)
        'Display results
        frmDisplay.ShowText(sb.ToString)
        sb.Clear()
        sb = Nothing
        sbReady.Text = "Ready"
    End Sub

    ''' <summary>
    ''' Handles one group made of rows GroupStartInd to I - 1 of the point list: it records the
    ''' group's last taxon and size, then its area under the chosen method. The arrays are passed
    ''' ByVal, but they are references, so the element writes are seen by the caller.
    ''' </summary>
    Private Sub ComputeAreaForOneGroup(ByVal I As Integer, ByRef Points As List(Of PointLatLng),
                                       ByRef GroupStartInd As Integer, ByRef GroupID_CC As Integer,
                                       ByVal sTaxon() As String, ByRef Last_Taxon_In_Group() As String,
                                      ByVal GroupN() As Integer,
                                      ByVal bytMethod012 As Byte, ByVal GroupArea() As Double, ByVal SD_GroupArea() As Double,
                                      Optional objOptimizer As clsMathnetNumericsStats = Nothing, Optional MinNumPoints As Integer = 50)

        Last_Taxon_In_Group(GroupID_CC) = sTaxon(I - 1)
        GroupN(GroupID_CC) = I - GroupStartInd
        ' Both callers pass at least 4 points, and N equals the number of points collected, so
        ' this test holds for every call from this form.
        If GroupN(GroupID_CC) > 2 Then
            Select Case bytMethod012
                Case 0
                    GroupArea(GroupID_CC) = mSpatialEcol.ConvexHullArea(Points)
                Case 1
                    GroupArea(GroupID_CC) = mSpatialEcol.MinimumBoundingRectangleArea(Points)

                Case 2
                    ' Groups smaller than MinNumPoints (50 from the callers) get a plain
                    ' convex-hull area, and their SD element keeps the 0 it had after ReDim.
                    If GroupN(GroupID_CC) < MinNumPoints Then
                        GroupArea(GroupID_CC) = mSpatialEcol.ConvexHullArea(Points)
                        Exit Sub
                    End If

                    'Set up a sequence of series of N. 
                    Dim GroupNArray(50) As Double
                    Dim GroupAreaArray(50) As Double
                    Dim TotalN As Integer = GroupN(GroupID_CC)
                    Dim StepIncrementNumOfSample As Integer = 10
                    ' The step keeps the sample sizes from 10 up to N within the 51 slots. N = 500
                    ' gives step 490 \ 40 = 12 and sizes 10, 22, ..., 490 (41 values). N = 60
                    ' gives step 1 and sizes 10 to 60 (51 values). N = 61 gives 51 \ 1 = 51 > 50,
                    ' so the step becomes 2 and the sizes are 10, 12, ..., 60 (26 values).
                    StepIncrementNumOfSample = (TotalN - StepIncrementNumOfSample) \ 40
                    Dim Ni As Integer
                    Dim ArrayCounter As Integer = 0
                    If StepIncrementNumOfSample < 2 Then
                        StepIncrementNumOfSample = 1
                    End If
                    If (TotalN - 10) \ StepIncrementNumOfSample > 50 Then
                        StepIncrementNumOfSample = StepIncrementNumOfSample + 1
                    End If

                    'Set up a list of PointLat/Lng
                    For Ni = 10 To TotalN Step StepIncrementNumOfSample
                        GroupNArray(ArrayCounter) = Ni
                        ' Ordering by a new Guid shuffles the points, so each sample size gets one
                        ' random subset of Ni points.
                        Dim PointsLatLng_I As List(Of PointLatLng) = (From p In Points Order By Guid.NewGuid() Take Ni).ToList
                        GroupAreaArray(ArrayCounter) = mSpatialEcol.ConvexHullArea(PointsLatLng_I)
                        ArrayCounter = ArrayCounter + 1
                    Next
                    'Now call the function FitMichaelisMenten to calculate Y, the distribution area
                    objOptimizer.FitMichaelisMenten(GroupNArray, GroupAreaArray, GroupArea(GroupID_CC), 0.0, SD_GroupArea(GroupID_CC), 0.0, 10000)
            End Select
        End If
    End Sub
    Private Sub mnuMapBearingCustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapBearingCustom.Click
        Dim DegToRotate As Single
        Dim sInput As String
        ' InputBox returns an empty string on Cancel, which exits here. The number is used as an
        ' absolute bearing, not added to the current one.
        sInput = InputBox("Please enter the degrees to rotate (to the left)", "Input", 3)
        If sInput = "" Then Exit Sub
        ' Text that is not a number is ignored like Cancel.
        If Not Single.TryParse(sInput, DegToRotate) Then Exit Sub
        myMap.Bearing = DegToRotate
    End Sub

    Private Sub TestToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestToolStripMenuItem1.Click
        Dim rp As New clsMathnetNumericsStats

    End Sub

    ''' <summary>
    ''' Follows the same plan as FileOpenArea_Click, but measures nearest-neighbour distance. It
    ''' uses mSpatialEcol.SubsampledNND for the whole point set, or NearestNeighborDistancesKDTree
    ''' per group. In the grouped branch a change of group id is acted on once 3 points are
    ''' collected, and the report is written and shown as in the area command.
    ''' </summary>
    Private Sub mnuFileOpenNBD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenNBD.Click
        'Calculate nearest-neighbor distances
        Dim FileToRead As String = ""
        Dim sTaxon(), s1 As String
        Dim sData As String = ""
        Dim Latitude(), Longitude() As Double
        Dim GroupID(), OTUGroup() As Integer
        Dim sb As New System.Text.StringBuilder
        Dim PtsByGroup As List(Of PointLatLng)
        Dim i As Integer = 0
        Dim GroupLatitude As Double = 0
        Dim GroupLongitude As Double = 0
        Dim GroupNND(), SD_NND() As Double
        Dim FirstTaxonInGroup(), LastTaxonInGroup() As String
        Dim MaxGroupSize As Integer
        Dim bSplitByGroup As Boolean
        Dim PointPGT As List(Of PointLatLng)
        Dim PtLatLng As PointLatLng
        Dim N_to_Use() As Integer = Nothing

        ' A False return means the dialog was cancelled, and nothing is plotted or computed.
        If dlgDistributionArea.GetInputForNND(FileToRead, sTaxon, Latitude, Longitude, OTUGroup, bSplitByGroup, sData, N_to_Use) = False Then Exit Sub

        sbReady.Text = "Busy ..."
        sbFile.Text = FileToRead

        PointPGT = New List(Of PointLatLng)
        PtsByGroup = New List(Of PointLatLng)
        With sbProgress.ProgressBar
            .Minimum = 0
            .Maximum = sTaxon.Length - 1
        End With
        For i = 0 To sTaxon.Length - 1
            GroupLatitude = GroupLatitude + Latitude(i)
            GroupLongitude = GroupLongitude + Longitude(i)
            PtLatLng = New PointLatLng(Latitude(i), Longitude(i))
            PointPGT.Add(PtLatLng)
            sbProgress.ProgressBar.Value = i
        Next i
        sbProgress.ProgressBar.Value = 0
        ' The sums become the mean latitude and longitude, used as the map centre.
        GroupLatitude = GroupLatitude / sTaxon.Length
        GroupLongitude = GroupLongitude / sTaxon.Length
        mPlotTree.PlotPoints(PointPGT, myMap, OTUGroup, sbProgress.ProgressBar, True)
        myMap.Position = New PointLatLng(GroupLatitude, GroupLongitude)

        ' Group ids are ignored in this branch. Each N gets 100 subsamples, and result(0) and
        ' result(1) are printed as the mean NND and its SD. The progress bar is passed in, and
        ' this loop also sets its value after each N.
        If bSplitByGroup Then
            Dim NumSubSamples As Integer = 100
            Dim vNNDMean = New Double(N_to_Use.Length - 1) {}
            Dim vNNDSD = New Double(N_to_Use.Length - 1) {}
            With sbProgress.ProgressBar
                .Minimum = 0
                .Maximum = N_to_Use.Length - 1
            End With
            Dim result() As Double
            For i = 0 To N_to_Use.Length - 1
                result = mSpatialEcol.SubsampledNND(PointPGT, N_to_Use(i), NumSubSamples, sbProgress.ProgressBar)
                vNNDMean(i) = result(0)
                vNNDSD(i) = result(1)
                sbProgress.ProgressBar.Value = i
            Next
            sbProgress.ProgressBar.Value = 0
            sb.AppendLine("Distribution area based on geographic points, calculated with PGT (Quaronix 2019).")
            s1 = "Method used: Nearest-neighbor distance based on Haversine formula to calculate the great-circle distance."
            sb.AppendLine(s1)
            sb.AppendLine("The input has " & sTaxon.Length & " geographic points. " & "Subsamples were taken for each specified N with " & NumSubSamples & " repeats. " & "Mean and standard deviation (STD) were in the output.")
            sb.AppendLine("GroupN                 NND            SD_NND")
            For i = 0 To N_to_Use.Length - 1
                sb.AppendLine(mStrUtil.NFInt(N_to_Use(i), 6) & mStrUtil.NF(vNNDMean(i), 20, 4) & mStrUtil.NF(vNNDSD(i), 20, 4))
            Next i
        Else
            Dim NumCPA As Integer
            Dim GroupN() As Integer
            Dim GroupInd_CC As Integer
            Dim GroupStartInd_CC As Integer

            ' The arrays are sized as in the area command: for 10 points, CInt(3.33) + 1 gives 4
            ' slots.
            NumCPA = CInt(sTaxon.Length / 3)
            ReDim GroupID(NumCPA), FirstTaxonInGroup(NumCPA), LastTaxonInGroup(NumCPA), GroupN(NumCPA), GroupNND(NumCPA), SD_NND(NumCPA)
            GroupID(0) = OTUGroup(0)
            FirstTaxonInGroup(0) = sTaxon(0)
            MaxGroupSize = sTaxon(0).Length
            GroupInd_CC = 0
            GroupStartInd_CC = 0
            With sbProgress.ProgressBar
                .Minimum = 0
                .Maximum = PointPGT.Count - 1
            End With
            For i = 0 To PointPGT.Count - 1
                If MaxGroupSize < sTaxon(i).Length Then MaxGroupSize = sTaxon(i).Length
                'When there is a new group
                If GroupID(GroupInd_CC) <> OTUGroup(i) And PtsByGroup.Count >= 3 Then
                    'Take care of the count first
                    LastTaxonInGroup(GroupInd_CC) = sTaxon(i - 1)
                    GroupN(GroupInd_CC) = i - GroupStartInd_CC
                    ' result(0) and result(1) are reported as the group's NND and SD_NND.
                    Dim result() As Double = mSpatialEcol.NearestNeighborDistancesKDTree(PtsByGroup)
                    GroupNND(GroupInd_CC) = result(0)
                    SD_NND(GroupInd_CC) = result(1)
                    PtsByGroup.Clear()
                    GroupInd_CC = GroupInd_CC + 1
                    GroupStartInd_CC = i
                    GroupID(GroupInd_CC) = OTUGroup(i)
                    FirstTaxonInGroup(GroupInd_CC) = sTaxon(i)
                End If
                PtsByGroup.Add(PointPGT(i))
                sbProgress.ProgressBar.Value = i
            Next i
            sbProgress.ProgressBar.Value = 0
            If PtsByGroup.Count >= 3 Then
                ' As in the area command, i equals the number of points after the loop, so the
                ' last taxon is the final row and N is the count minus the start index.
                LastTaxonInGroup(GroupInd_CC) = sTaxon(i - 1)
                GroupN(GroupInd_CC) = i - GroupStartInd_CC
                Dim result() As Double = mSpatialEcol.NearestNeighborDistancesKDTree(PtsByGroup)
                GroupNND(GroupInd_CC) = result(0)
                SD_NND(GroupInd_CC) = result(1)
                PtsByGroup.Clear()
                GroupInd_CC = GroupInd_CC + 1
            End If
            PointPGT.Clear()
            ' The name columns are the longest name plus one, with a minimum width of 22.
            MaxGroupSize = MaxGroupSize + 1
            If MaxGroupSize < 22 Then
                MaxGroupSize = 22
            End If
            sb.AppendLine("Nearest-neighbor distance based on geographic points, calculated with PGT (Quaronix 2019")
            s1 = "Method used: Haversine formula"
            sb.AppendLine(s1)
            sb.AppendLine("A minimum of " & 3 & " points is required to computer the distribution area.")
            sb.AppendLine()

            sb.AppendLine("Group GroupID " & mStrUtil.FmtStr("First_Taxon_In_Group", MaxGroupSize, True) & mStrUtil.FmtStr("last_Taxon_In_Group", MaxGroupSize, True) &
                    "     N             NND          SD_NND")
            For i = 0 To GroupInd_CC - 1
                sb.AppendLine(mStrUtil.NFInt(i, 5) & mStrUtil.NFInt(GroupID(i), 8) & " " & mStrUtil.FmtStr(FirstTaxonInGroup(i), MaxGroupSize, True) _
                              & mStrUtil.FmtStr(LastTaxonInGroup(i), MaxGroupSize, True) & mStrUtil.NFInt(GroupN(i), 6) & mStrUtil.NF(GroupNND(i), 16, 4) &
                                mStrUtil.NF(SD_NND(i), 16, 4))
            Next
        End If

        If sData <> "" Then System.IO.File.WriteAllText(sData, sb.ToString)
        'Display results
        frmDisplay.ShowText(sb.ToString)
        sb.Clear()
        sb = Nothing
        sbReady.Text = "Ready"
    End Sub
    Private Sub mnuMapVertical10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapVertical10.Click
        ' These larger heights are followed by an explicit Refresh after the redraw, which the 2
        ' and 5 items do not call.
        mPlotTree.RePlotVertical(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 10, myMap.Zoom, mNonBranchColor, mTreeBranchColor, 1, True)
        myMap.Refresh()
    End Sub

    Private Sub mnuMapVertical20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapVertical20.Click
        mPlotTree.RePlotVertical(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 20, myMap.Zoom, mNonBranchColor, mTreeBranchColor, 1, True)
        myMap.Refresh()
    End Sub

    Private Sub mnuMapVerticalCustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapVerticalCustom.Click
        Dim nDist As Single
        ' Any value above zero is used; zero, negative values and non-numeric text (Val gives 0)
        ' change nothing.
        nDist = CSng(Val(InputBox("Enter a positive value between 0.1 and 100", "Input", 5)))
        If nDist > 0 Then
            mPlotTree.RePlotVertical(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, nDist, myMap.Zoom, mNonBranchColor, mTreeBranchColor, 1, True)
            myMap.Refresh()
        End If
    End Sub

    Private Sub mnuMapVertical50_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMapVertical50.Click
        mPlotTree.RePlotVertical(mOTUName, mLat, mLng, mMarkerInd, myMap, mNumOTU, 50, myMap.Zoom, mNonBranchColor, mTreeBranchColor, 1, True)
        myMap.Refresh()
    End Sub

    Private Sub myMap_Scroll(sender As Object, e As ScrollEventArgs) Handles myMap.Scroll
    End Sub

    Private Async Sub mnuToolsLoc2LatLng_Click(sender As Object, e As EventArgs) Handles mnuToolsLoc2LatLng.Click
        Dim sLoc As String = InputBox("Enter location", "Input", "Ottawa,Canada")
        ' Await keeps the window responsive during the lookup. The result is shown through its
        ' ToString, and the default location text is used when the prompt is left unchanged.
        Dim result = Await mPGT.GetLatLngFromCityAsync(sLoc)
        MsgBox(result.ToString, MsgBoxStyle.Information, "Output")
    End Sub
End Class

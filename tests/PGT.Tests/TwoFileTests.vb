Imports GMap.NET
Imports GMap.NET.WindowsForms

Public Class TwoFileTests
    ''' <summary>
    ''' The exact Newick text that both bundled samples must reduce to: tip names translated, branch
    ''' lengths kept, and comments and whitespace removed.
    ''' </summary>
    Private Const BareSampleTree As String = "(((Sp_A:0.10,Sp_B:0.20):0.05,Sp_C:0.30):0.10,(Sp_D:0.20,Sp_E:0.10):0.15);"

    ''' <summary>
    ''' Writes a temporary table of five OTUs whose names match the sample tree tips, each followed
    ''' by two numbers that the map tests read as latitude then longitude, so "Sp_E 18 28" becomes
    ''' PointLatLng(18, 28).
    ''' </summary>
    Private Shared Function GeoFile() As String
        Return TreeMapTests.TempFile("Sp_A 10 20" & vbLf & "Sp_B 12 22" & vbLf & "Sp_C 14 24" & vbLf & "Sp_D 16 26" & vbLf & "Sp_E 18 28" & vbLf, ".txt")
    End Function

    ''' <summary>
    ''' Builds one step for a Modal queue: when dlgOpen2 appears, it fills both paths, sets the
    ''' name-match tick and presses OK, so the dialog's own checks run.
    ''' </summary>
    Private Shared Function FillOpen2(sTree As String, sGeo As String, bTick As Boolean) As Action(Of Form)
        Return Modal.Fill(Of dlgOpen2)(Sub(d)
                                          d.txtTreeFile.Text = sTree
                                          d.txtGeoFile.Text = sGeo
                                          d.chkNameMatch.Checked = bTick
                                          d.OK_Button.PerformClick()
                                      End Sub)
    End Function

    ''' <summary>
    ''' Returns the cleaned tree when TreeNoFrill reports success and Nothing otherwise, passing the
    ''' ByRef outputs through so tests can check the format code, inner-name flag and error text.
    ''' </summary>
    Private Shared Function TreeNoFrillOf(sText As String, ByRef ProgramName As Byte, ByRef bInnerNames As Boolean, ByRef sErr As String) As String
        Dim sTree As String = ""
        Return If(mPhylogeny.TreeNoFrill(ProgramName, sText, sTree, bInnerNames, sErr), sTree, Nothing)
    End Function

    <Fact>
    Public Sub OpenTwoFilesDrawsTreeOverMarkers()
        ' Modal steps run in the order the dialogs appear: first the open dialog, then OK on the
        ' message shown after drawing, whose text ends up last in m.Seen.
        Using f As New frmPGT, m As New Modal(FillOpen2(Path.GetFullPath("help/Sample_Nexus.txt"), GeoFile(), True), Modal.Click("OK"))
            f.Show()
            f.mnuFileOpen2.PerformClick()
            Dim map As GMapControl = f.Controls.OfType(Of GMapControl).Single()
            ' Overlay 0 holds one marker per OTU and overlay 1 holds the tree drawn as routes.
            Assert.Equal(2, map.Overlays.Count)
            Assert.Equal({"Sp_A", "Sp_B", "Sp_C", "Sp_D", "Sp_E"}, map.Overlays(0).Markers.Select(Function(k) k.ToolTipText).OrderBy(Function(s) s))
            Assert.Contains(New PointLatLng(18, 28), map.Overlays(1).Routes(0).Points)
            ' The map is expected to be centred on Sp_C's coordinates after loading.
            Assert.Equal(New PointLatLng(14, 24), map.Position)
            Assert.Contains("drag map", m.Seen.Last())
        End Using
    End Sub

    <Fact>
    Public Sub HelpTestShowsCollapsedTree()
        Dim sFile As String = TreeMapTests.TempFile("((A:0.1,B:0.2)0.9:0.0001,(C:0.3,D:0.1)0.8:0.5);" & vbLf, ".dnd")
        Dim sShown As String = ""
        ' After the file is picked and the prompt is answered Yes, 0.001 is typed as the
        ' threshold, and the frmTest handler captures the displayed tree before closing. Because
        ' the (A,B) branch of 0.0001 is below 0.001, that clade dissolves into the root, while the
        ' 0.5 branch survives with its 0.8 label.
        Using f As New frmPGT, m As New Modal(Modal.Pick(sFile), Modal.Click("Yes"), Modal.Type("0.001"),
                                              Modal.Fill(Of frmTest)(Sub(t)
                                                                         sShown = t.txtDisplay.Text
                                                                         t.Close()
                                                                     End Sub))
            f.Show()
            f.TestToolStripMenuItem.PerformClick()
            Assert.Equal("(A:0.1,B:0.2,(C:0.3,D:0.1)0.8:0.5);", sShown)
        End Using
    End Sub

    <Fact>
    Public Sub TreeNoFrillReadsNexusWithTranslateAndNewick()
        Dim ProgramName As Byte, bInnerNames As Boolean, sErr As String = ""
        ' The NEXUS sample has a comment, [&U], tabs, line breaks and a TRANSLATE table.
        Assert.Equal(BareSampleTree, TreeNoFrillOf(File.ReadAllText("help/Sample_Nexus.txt"), ProgramName, bInnerNames, sErr))
        ' Format code 0 is the result for a plain tree with no consensus-style labels.
        Assert.Equal(0, ProgramName)
        Assert.False(bInnerNames)
        Assert.Equal(BareSampleTree, TreeNoFrillOf(File.ReadAllText("help/Sample_Phylip.txt"), ProgramName, bInnerNames, sErr))
        ' Inner node names are kept and flagged; a ';' is added when missing.
        Assert.Equal("((A,B)Clade1,C);", TreeNoFrillOf("((A, B)Clade1, C)", ProgramName, bInnerNames, sErr))
        Assert.True(bInnerNames)
        Assert.Equal(0, ProgramName)
    End Sub

    <Fact>
    Public Sub TreeNoFrillFlagsConsensusLookingTrees()
        Dim ProgramName As Byte, bInnerNames As Boolean, sErr As String = ""
        ' MrBayes-style input: the [&prob=...] comments are stripped, the translate table maps 1,
        ' 2 and 3 to A, B and C, and the result is flagged with code 1.
        Dim sMrBayes As String = "#NEXUS" & vbLf & "begin trees;" & vbLf & "translate 1 A, 2 B, 3 C;" & vbLf &
            "tree con_50_majrule = [&U] ((1[&prob=1.0]:0.1,2[&prob=1.0]:0.2)[&prob=0.9]:0.05,3:0.3);" & vbLf & "end;"
        Assert.Equal("((A:0.1,B:0.2):0.05,C:0.3);", TreeNoFrillOf(sMrBayes, ProgramName, bInnerNames, sErr))
        Assert.Equal(1, ProgramName)
        ' A bare integer inner label with no lengths passes through unchanged but sets code 2, and
        ' it does not count as an inner name.
        Assert.Equal("((A,B)95,C);", TreeNoFrillOf("((A,B)95,C);", ProgramName, bInnerNames, sErr))
        Assert.Equal(2, ProgramName)
        Assert.False(bInnerNames)
    End Sub

    <Fact>
    Public Sub TreeNoFrillRefusesTextWithoutTreeOrBalancedParentheses()
        Dim ProgramName As Byte, bInnerNames As Boolean, sErr As String = ""
        ' Text without parentheses is rejected as "No tree".
        Assert.Null(TreeNoFrillOf("A B C;", ProgramName, bInnerNames, sErr))
        Assert.Contains("No tree", sErr)
        ' Two opening parentheses against three closing ones fail the balance check.
        Assert.Null(TreeNoFrillOf("((A,B)),C);", ProgramName, bInnerNames, sErr))
        Assert.Contains("Unbalanced", sErr)
        ' Through the menu the error is shown and nothing is drawn.
        Using f As New frmPGT, m As New Modal(FillOpen2(TreeMapTests.TempFile("((A,B),C;", ".tre"), GeoFile(), True), Modal.Click("OK"))
            f.Show()
            f.mnuFileOpen2.PerformClick()
            Assert.Contains("Error in Tree:" & Environment.NewLine & "Unbalanced", m.Seen.Last())
            Assert.Empty(f.Controls.OfType(Of GMapControl).Single().Overlays)
        End Using
    End Sub

    <Fact>
    Public Sub CollapsingShortBranchesMakesMultifurcations()
        Dim sOut As String = "", sErr As String = ""
        Dim sTree As String = "(((A:0.1,B:0.2)0.7:0.0001,C:0.3)0.9:0.0002,D:0.4);"
        ' A chain of short branches collapses into the first long branch above it: here the root.
        Assert.True(mPhylogeny.ConsensusToMultifurcatePhyML(sTree, 0.001, sOut, sErr))
        Assert.Equal("(A:0.1,B:0.2,C:0.3,D:0.4);", sOut)
        ' With a threshold of 0.00001, no branch is shorter, so the output equals the input.
        Assert.True(mPhylogeny.ConsensusToMultifurcatePhyML(sTree, 0.00001, sOut, sErr))
        Assert.Equal(sTree, sOut)
        Assert.False(mPhylogeny.ConsensusToMultifurcatePhyML("((A:0.1,B:0.2", 0.001, sOut, sErr))
        Assert.Contains("Unbalanced", sErr)
    End Sub

    <Fact>
    Public Sub Open2DialogChecksBothFilesExist()
        ' A random name in the temp folder, so the file is certain not to exist.
        Dim sMissing As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' The dialog stays open after each refusal, until Cancel.
        Using f As New frmPGT, m As New Modal(FillOpen2(sMissing, GeoFile(), True), Modal.Click("OK"),
                                              FillOpen2(Path.GetFullPath("help/Sample_Phylip.txt"), sMissing, False), Modal.Click("Yes"), Modal.Click("OK"),
                                              Modal.Click("Cancel"))
            f.Show()
            f.mnuFileOpen2.PerformClick()
            Assert.Contains("tree file " & sMissing & " does not exist", m.Seen(1))
            Assert.Contains("OTU names in the tree file perfectly match", m.Seen(3))
            Assert.Contains("data file " & sMissing & " does not exist", m.Seen(4))
            Assert.Equal(6, m.Seen.Count)
            Assert.Empty(f.Controls.OfType(Of GMapControl).Single().Overlays)
        End Using
    End Sub

    <Fact>
    Public Sub ReadNHTreeReadsNestingLengthsAndInnerLabels()
        Dim Root As New MyNode, sTips As String = ""
        ' Tip names are collected in order and joined with the given separator. With the flag
        ' False, the inner label 90 becomes a bootstrap value and leaves the caption empty.
        NHTreeRead.ReadNHTree("((A:0.1,B:0.2)90:0.05,C:0.3);", Root, False, sTips, "|")
        Assert.Equal("A|B|C", sTips)
        Dim Inner As MyNode = Root.Children(0)
        Assert.Equal(90, Inner.BootstrapVal)
        Assert.Equal("", Inner.Caption)
        Assert.Equal(0.05, Inner.BranchLen)
        Assert.True(Inner.Children(1).Tip)
        Assert.Equal("B", Inner.Children(1).Caption)
        Assert.Equal(0.2, Inner.Children(1).BranchLen)
        Assert.Equal(0.3, Root.Children(1).BranchLen)
        Root = New MyNode
        ' With the flag True, the same kind of inner label is stored as the node's caption
        ' instead.
        NHTreeRead.ReadNHTree("((A,B)Clade1,C);", Root, True, sTips, ",")
        Assert.Equal("Clade1", Root.Children(0).Caption)
        Assert.Equal("A,B,C", sTips)
    End Sub
End Class

Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' Reads tree files as phylogenetic programs write them and turns them into the plain Newick
''' tree that NHTreeRead.ReadNHTree and mPlotTree.PlotPGT take.
''' </summary>
Module mPhylogeny
    ''' <summary>
    ''' Gets the first tree of sTreeFileText as bare Newick ending in ';' in sTree. A NEXUS/PAUP
    ''' file (one with a TREES block) gives its first TREE statement with the TRANSLATE table
    ''' applied to the tips; any other text is read as Newick/PHYLIP from the first '(' to the
    ''' next ';'. Comments in [] and all white space are dropped, as OTU names in the geo data
    ''' file cannot hold spaces anyway. Example: "TRANSLATE 1 Sp_A, 2 Sp_B; TREE t = [&amp;U] (1:0.1,2:0.2);"
    ''' gives "(Sp_A:0.1,Sp_B:0.2);".
    ''' ProgramName is 0 for an ordinary tree. It is 1 when the file carries MrBayes/BEAST-style
    ''' annotations such as [&amp;prob=0.9] and 2 when the labels after ')' are numbers (support
    ''' values, as in a majority-rule consensus tree); both look like a consensus tree.
    ''' IncludeInnerNodeName is True when a label after ')' is a name, e.g. "(A,B)Clade1".
    ''' Returns False with sErr when no tree is found or its parentheses are unbalanced.
    ''' </summary>
    Public Function TreeNoFrill(ByRef ProgramName As Byte, ByVal sTreeFileText As String, ByRef sTree As String, ByRef IncludeInnerNodeName As Boolean, ByRef sErr As String) As Boolean
        Dim sText, sLabel As String
        Dim Translate As New Dictionary(Of String, String)
        Dim mTree As Match
        Dim i, Depth As Integer
        Dim sb As New System.Text.StringBuilder

        ProgramName = 0
        IncludeInnerNodeName = False
        sTree = ""
        ' Key=value annotations; [&U] and [&R] only mark an unrooted or rooted tree.
        If Regex.IsMatch(sTreeFileText, "\[&[^\]]*=") Then ProgramName = 1
        sText = Regex.Replace(sTreeFileText, "\[[^\]]*\]", "")
        Dim mBlock As Match = Regex.Match(sText, "begin\s+trees\s*;(.*?)(\bend\s*;|$)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If mBlock.Success Then
            sText = mBlock.Groups(1).Value
            Dim mTrans As Match = Regex.Match(sText, "\btranslate\b([^;]*);", RegexOptions.IgnoreCase)
            If mTrans.Success Then
                For Each sPair As String In Split(mTrans.Groups(1).Value, ",")
                    Dim sParts() As String = Split(Trim(Regex.Replace(sPair, "\s+", " ")), " ", 2)
                    If sParts.Length = 2 Then Translate(sParts(0)) = Replace(sParts(1), "'", "")
                Next
            End If
            mTree = Regex.Match(sText, "\bu?tree\b[^=;]*=[^(;]*(\([^;]*);", RegexOptions.IgnoreCase)
        Else
            mTree = Regex.Match(sText, "(\([^;]*);?")
        End If
        If Not mTree.Success Then
            sErr = "No tree found: a tree starts with '(' (in a NEXUS file, in a TREE statement of the TREES block)."
            Return False
        End If
        sText = Regex.Replace(mTree.Groups(1).Value, "\s|'", "")

        ' One pass checks the parentheses, translates the tips (labels after '(' or ',') and
        ' looks at the labels after ')'.
        i = 0
        Depth = 0
        Do While i < sText.Length
            Dim c As Char = sText(i)
            If "(),:".IndexOf(c) >= 0 Then
                sb.Append(c)
                i = i + 1
                If c = "(" Then Depth = Depth + 1
                If c = ")" Then Depth = Depth - 1
                If Depth < 0 Then Exit Do
            Else
                sLabel = ""
                Do While i < sText.Length AndAlso "(),:".IndexOf(sText(i)) < 0
                    sLabel = sLabel & sText(i)
                    i = i + 1
                Loop
                If sb.Length > 0 AndAlso sb(sb.Length - 1) = ")" Then
                    If IsNumeric(sLabel) Then
                        If ProgramName = 0 Then ProgramName = 2
                    Else
                        IncludeInnerNodeName = True
                    End If
                ElseIf sb.Length > 0 AndAlso sb(sb.Length - 1) <> ":" AndAlso Translate.ContainsKey(sLabel) Then
                    sLabel = Translate(sLabel)
                End If
                sb.Append(sLabel)
            End If
        Loop
        If Depth <> 0 Then
            sErr = "Unbalanced parentheses in the tree: " & sText
            Return False
        End If
        sTree = sb.ToString() & ";"
        Return True
    End Function

    ''' <summary>
    ''' Reads sTreeText, a Newick tree as PhyML writes it with support values after ')', and
    ''' collapses every inner branch shorter than dCutoff: the branch gets length 0 and its
    ''' children hang from its parent. Tips are never collapsed. Example with cutoff 0.001:
    ''' "((A:0.1,B:0.2)0.9:0.0001,C:0.3);" gives "(A:0.1,B:0.2,C:0.3);".
    ''' Returns False with sErr for a malformed tree.
    ''' </summary>
    Public Function ConsensusToMultifurcatePhyML(ByVal sTreeText As String, ByVal dCutoff As Double, ByRef sOut As String, ByRef sErr As String) As Boolean
        Dim sTree As String = ""
        Dim ProgramName As Byte
        Dim bInnerNames As Boolean
        Dim Root As New MyNode

        If Not TreeNoFrill(ProgramName, sTreeText, sTree, bInnerNames, sErr) Then Return False
        NHTreeRead.ReadNHTree(sTree, Root, bInnerNames, "", ",")
        Collapse(Root, dCutoff)
        sOut = WriteNewick(Root) & ";"
        Return True
    End Function

    ''' <summary>
    ''' Collapses the short inner branches below Node, deepest first, so a chain of short
    ''' branches all ends up on the first long branch above it.
    ''' </summary>
    Private Sub Collapse(ByVal Node As MyNode, ByVal dCutoff As Double)
        Dim NewChildren As New List(Of MyNode)
        For Each Child As MyNode In Node.Children
            Collapse(Child, dCutoff)
            If Not Child.Tip AndAlso Child.BranchLen < dCutoff Then
                NewChildren.AddRange(Child.Children)
            Else
                NewChildren.Add(Child)
            End If
        Next
        Node.Children = NewChildren
    End Sub

    ''' <summary>
    ''' Writes Node and its subtree as Newick without the closing ';'. An inner node gets its
    ''' Caption, or else its support value when not 0, after ')'; every node but the root gets
    ''' ':' and its branch length.
    ''' </summary>
    Private Function WriteNewick(ByVal Node As MyNode, Optional ByVal bRoot As Boolean = True) As String
        Dim s As String
        If Node.Tip Then
            s = Node.Caption
        Else
            s = "(" & Join(Node.Children.Select(Function(c) WriteNewick(c, False)).ToArray(), ",") & ")"
            If Node.Caption <> "" Then
                s = s & Node.Caption
            ElseIf Node.BootstrapVal <> 0 Then
                s = s & Node.BootstrapVal.ToString(CultureInfo.InvariantCulture)
            End If
        End If
        If Not bRoot Then s = s & ":" & Node.BranchLen.ToString(CultureInfo.InvariantCulture)
        Return s
    End Function
End Module

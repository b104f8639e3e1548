''' <summary>
''' Reads a tree in Newick (New Hampshire) format into MyNode objects.
''' </summary>
Module NHTreeRead
    Private Const Delimiters As String = "(),:;"

    ''' <summary>
    ''' Reads sTree, such as "((A:0.1,B:0.2)90:0.05,C:0.3);", into the nodes under RootNode. Every
    ''' node gets its branch length after ':' (0 when none). A label after ')' is the node's
    ''' BootstrapVal, or its Caption when bInnerLabelAsCaption is True. TipCaption gets the tips'
    ''' names in the order read, joined by sSeparator.
    ''' </summary>
    Public Sub ReadNHTree(ByVal sTree As String, ByVal RootNode As MyNode, ByVal bInnerLabelAsCaption As Boolean, ByRef TipCaption As String, ByVal sSeparator As String)
        Dim Pos As Integer = 0
        Dim Tips As New List(Of String)
        sTree = Replace(Replace(Replace(sTree, vbCr, ""), vbLf, ""), vbTab, "")
        ReadNode(sTree, Pos, RootNode, bInnerLabelAsCaption, Tips)
        TipCaption = Join(Tips.ToArray(), sSeparator)
    End Sub

    ''' <summary>
    ''' Reads one node from Pos on: its children in parentheses, then its label and branch length.
    ''' Pos is left on the character after the node.
    ''' </summary>
    Private Sub ReadNode(ByVal sTree As String, ByRef Pos As Integer, ByVal Node As MyNode, ByVal bInnerLabelAsCaption As Boolean, ByVal Tips As List(Of String))
        Dim sLabel As String
        Do While Pos < sTree.Length AndAlso sTree(Pos) = " "
            Pos = Pos + 1
        Loop
        If Pos < sTree.Length AndAlso sTree(Pos) = "(" Then
            Do
                ' Steps over the "(" before the first child and the "," before each next one.
                Pos = Pos + 1
                Dim Child As New MyNode
                ReadNode(sTree, Pos, Child, bInnerLabelAsCaption, Tips)
                Node.Children.Add(Child)
            Loop While Pos < sTree.Length AndAlso sTree(Pos) = ","
            If Pos < sTree.Length AndAlso sTree(Pos) = ")" Then Pos = Pos + 1
        End If
        sLabel = ReadLabel(sTree, Pos)
        If Node.Children.Count = 0 Then
            Node.Tip = True
            Node.Caption = sLabel
            Tips.Add(sLabel)
        ElseIf bInnerLabelAsCaption Then
            Node.Caption = sLabel
        Else
            Node.BootstrapVal = Val(sLabel)
        End If
        If Pos < sTree.Length AndAlso sTree(Pos) = ":" Then
            Pos = Pos + 1
            Node.BranchLen = Val(ReadLabel(sTree, Pos))
        End If
    End Sub

    ''' <summary>
    ''' The trimmed text from Pos up to the next delimiter, where Pos is left.
    ''' </summary>
    Private Function ReadLabel(ByVal sTree As String, ByRef Pos As Integer) As String
        Dim Start As Integer = Pos
        Do While Pos < sTree.Length AndAlso Delimiters.IndexOf(sTree(Pos)) < 0
            Pos = Pos + 1
        Loop
        Return Trim(sTree.Substring(Start, Pos - Start))
    End Function
End Module

Module mPhylogeny
    Public Function TreeNoFrill(ByRef ProgramName As Byte, ByVal sTreeFileText As String, ByRef sTree As String, ByRef IncludeInnerNodeName As Boolean, ByRef sErr As String) As Boolean
        Throw New NotImplementedException("SKELETON")
    End Function
    Public Function ConsensusToMultifurcatePhyML(ByVal sTreeText As String, ByVal dCutoff As Double, ByRef sOut As String, ByRef sErr As String) As Boolean
        Throw New NotImplementedException("SKELETON")
    End Function
End Module

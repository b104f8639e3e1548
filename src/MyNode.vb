''' <summary>
''' A node of the tree that NHTreeRead.ReadNHTree builds: a tip carries an OTU name in Caption, an
''' inner node its children.
''' </summary>
Public Class MyNode
    Public Children As New List(Of MyNode)
    Public Tip As Boolean
    Public Caption As String = ""
    Public Lat As Double
    Public Lng As Double
    Public BranchLen As Double
    Public BootstrapVal As Double
End Class

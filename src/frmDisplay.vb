''' <summary>
''' Shows a text report, such as the distribution-area or nearest-neighbour report, in a read-only
''' box with a fixed-width font so its columns line up.
''' </summary>
Public Class frmDisplay
    ''' <summary>
    ''' Puts sText in the box and shows the form without blocking, so the map stays usable. A
    ''' second call replaces the text in the same window.
    ''' </summary>
    Public Sub ShowText(ByVal sText As String)
        txtDisplay.Text = sText
        txtDisplay.Select(0, 0)
        Me.Show()
    End Sub
End Class

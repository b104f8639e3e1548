Module mWinAPI
    ''' <summary>
    ''' Geophylogeny > Screen capture: puts an image of the active PGT window (menu, map and status
    ''' bar as shown) on the clipboard, ready to paste into another program, like Alt+PrintScreen.
    ''' </summary>
    Public Sub CopyPaste()
        ' The menu click leaves the main window active; without focus (as under Mono after a print
        ' preview, whose hidden forms stay open) the visible main window is taken.
        Dim f As Form = If(Form.ActiveForm, Application.OpenForms.OfType(Of frmPGT).Last(Function(x) x.Visible))
        ' Mono's DrawToBitmap paints only the form's background, so the window is copied from the
        ' screen, as far as it lies on it, after a repaint that clears what the closed menu left.
        Dim r As Rectangle = Rectangle.Intersect(f.RectangleToScreen(f.ClientRectangle), Screen.FromControl(f).Bounds)
        Dim bmp As New Bitmap(r.Width, r.Height)
        f.Refresh()
        ' The closed menu's area is repainted only once the pending paint messages have run.
        Application.DoEvents()
        Using g As Graphics = Graphics.FromImage(bmp)
            g.CopyFromScreen(r.Location, Point.Empty, r.Size)
        End Using
        Dim png As New IO.MemoryStream
        bmp.Save(png, Imaging.ImageFormat.Png)
        Dim d As New DataObject
        d.SetImage(bmp)
        ' Office programs and browsers also read "PNG". Mono's X11 clipboard carries no Bitmap, so
        ' there this is the copy that can be read back.
        d.SetData("PNG", png)
        Clipboard.SetDataObject(d, True)
    End Sub
End Module

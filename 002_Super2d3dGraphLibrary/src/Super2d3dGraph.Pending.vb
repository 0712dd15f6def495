Partial Public Class Super2d3dGraph
    Inherits UserControl
    Implements ICloneable

    ' Members the X/Y/Z, horizontal, radar and zoom work (issue 5) and the menu work (issue 6)
    ' write; until then they stop here.

    ' The style, series and language setters call this on every change, so until the menu is
    ' built it leaves the control's menu as it is.
    Private Sub m_RefreshContextualMenu()
    End Sub

    Private Function ContextMenu_SelectChart() As Integer
        Throw New NotImplementedException("ContextMenu_SelectChart")
    End Function
End Class

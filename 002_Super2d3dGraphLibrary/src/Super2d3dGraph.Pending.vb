Partial Public Class Super2d3dGraph
    Inherits UserControl
    Implements ICloneable

    ' Members the X/Y/Z, horizontal, radar and zoom work (issue 5) and the menu work (issue 6)
    ' write; until then they stop here.

    Private Sub m_RefreshGraphHorizontal(ByVal r As Rectangle)
        Throw New NotImplementedException("m_RefreshGraphHorizontal")
    End Sub

    Private Sub m_DrawRadarGraph(ByVal r As Rectangle)
        Throw New NotImplementedException("m_DrawRadarGraph")
    End Sub

    Private Sub m_DrawGridXYZ_Start(ByVal r As Rectangle, ByVal blnBack As Boolean, ByVal blnDraw As Boolean)
        Throw New NotImplementedException("m_DrawGridXYZ_Start")
    End Sub

    Private Sub m_DrawGridXYZ_Box(ByVal r As Rectangle, ByVal blnDraw As Boolean)
        Throw New NotImplementedException("m_DrawGridXYZ_Box")
    End Sub

    Friend Function m_transformToXY(ByVal r As Rectangle, ByVal z As Single, ByVal y As Single, ByVal x As Single) As PointF
        Throw New NotImplementedException("m_transformToXY")
    End Function

    Friend Function m_transformVector(ByVal z As Single, ByVal y As Single, ByVal x As Single) As vector
        Throw New NotImplementedException("m_transformVector")
    End Function

    Private Sub m_ZoomApply()
        Throw New NotImplementedException("m_ZoomApply")
    End Sub

    Private Sub m_DrawCalculationAverageSplineHorizontal(ByVal r As Rectangle)
        Throw New NotImplementedException("m_DrawCalculationAverageSplineHorizontal")
    End Sub

    ' The style, series and language setters call this on every change, so until the menu is
    ' built it leaves the control's menu as it is.
    Private Sub m_RefreshContextualMenu()
    End Sub

    Private Function ContextMenu_SelectChart() As Integer
        Throw New NotImplementedException("ContextMenu_SelectChart")
    End Function
End Class

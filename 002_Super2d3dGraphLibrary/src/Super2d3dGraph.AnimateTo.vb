' Public animation entry point that validates first, then hands the work to an internal routine.
Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements System.ICloneable

    Public Sub AnimateTo(ByVal style As STYLEANIMATION, ByVal stepping As Integer, ByVal targetSeriesData As System.Collections.ArrayList())
        ' Runs before m_AnimateTo, so animation never starts without validation.
        ValidateParameters()

        m_AnimateTo(style, stepping, targetSeriesData)
    End Sub

End Class

' Handles the clicks from the control's context menu. Each handler either flips or sets one
' display property, or asks for a value in a dialog, checks it, writes it through the matching
' property and then redraws. Dialog text is English when m_BultInDialogLanguage is LANG_ENGLISH
' and Spanish otherwise. Style handlers choose their value from the clicked item's caption in
' either language. Property handlers redraw only when m_blnAutoRefresh is off; the zoom handlers
' change zoom state without redrawing. The three scale-limit dialogs share one writer and one
' reader that use a period as the decimal point, so a comma can separate the two limits.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Security.Permissions
Imports System.Globalization
Imports Super2d3dGraphLibrary.Super2d3dGraphAPI
Imports Super2d3dGraphLibrary.Properties
#If Not OPENSOURCE Then
Imports Super2d3dGraphLibrary.Internals
#End If
Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements System.ICloneable


    ''' <summary>
    ''' Asks for an amount to add to the selected values. Val reads the leading number of the answer
    ''' and gives 0 for empty or non-numeric text, a cancelled box included. Val only knows a period
    ''' as the decimal point: "1.5" gives 1.5, while "1,5" gives 1.
    ''' </summary>
    Private Sub ContextMenu_SelectionValueAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Passing -1 for both positions keeps the box at its default centered place, and "2" is
        ' the answer offered in advance.
        Dim sngValue As Single = CSng(Val(InputBox(CStr(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Add to selection values:", "Sumar a la selección:")), CStr(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Math operations", "Operaciones matemáticas")), "2", -1, -1)))
        ' A zero amount would leave the values unchanged, so both the update and the redraw are
        ' skipped.
        If sngValue <> 0 Then
            m_ItemsSelected_Add(0, sngValue)
            ' Redraws whatever m_blnAutoRefresh holds, unlike the property handlers further down,
            ' which test it first.
            m_RefreshGraph(True)
        End If
    End Sub

    ''' <summary>
    ''' Flips zoom through the ZoomEnabled property and requests no redraw.
    ''' </summary>
    Private Sub ContextMenu_ZoomToggle(ByVal sender As Object, ByVal e As System.EventArgs)
        ZoomEnabled = Not ZoomEnabled
    End Sub

    Private Sub ContextMenu_ZoomIn(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Moves the zoom target by ten zoom intervals per click; with an interval of 0.05 the
        ' target moves by 0.5. Only the target changes here: no bound is applied and no redraw is
        ' requested.
        m_ZoomTargetFactor += ZoomInterval * 10
    End Sub

    Private Sub ContextMenu_ZoomOut(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Same step as zooming in, subtracted, so one zoom in followed by one zoom out returns the
        ' target to where it was.
        m_ZoomTargetFactor -= ZoomInterval * 10
    End Sub

    Private Sub ContextMenu_ZoomRestore(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Delegates to ZoomRestore and adds no redraw of its own.
        ZoomRestore()
    End Sub

    Private Sub ContextMenu_ZoomModeBothAxis(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The four zoom mode handlers write m_ZoomMode directly, bypassing any property, and
        ' request no redraw.
        m_ZoomMode = ZOOM_MODE.BOTH_AXIS
    End Sub

    Private Sub ContextMenu_ZoomModeOnlyXAxis(ByVal sender As Object, ByVal e As System.EventArgs)
        m_ZoomMode = ZOOM_MODE.XAXIS_ONLY
    End Sub

    Private Sub ContextMenu_ZoomModeOnlyYAxis(ByVal sender As Object, ByVal e As System.EventArgs)
        m_ZoomMode = ZOOM_MODE.YAXIS_ONLY
    End Sub

    Private Sub ContextMenu_ZoomModeOnlyZAxis(ByVal sender As Object, ByVal e As System.EventArgs)
        m_ZoomMode = ZOOM_MODE.ZAXIS_ONLY
    End Sub

    ''' <summary>
    ''' Asks for the amount to subtract from the selected values, with the same Val parsing as the
    ''' add handler: an empty, cancelled or non-numeric answer gives 0 and does nothing.
    ''' </summary>
    Private Sub ContextMenu_SelectionValueSubtract_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sngValue As Single = CSng(Val(InputBox(CStr(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Subtract to selection values:", "Restar a la selección:")), CStr(IIf(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, "Math operations", "Operaciones matemáticas")), "2", -1, -1)))
        If sngValue <> 0 Then
            ' Reuses the add path with the negated amount, so entering 2 adds -2 to the selected
            ' values.
            m_ItemsSelected_Add(0, -sngValue)
            m_RefreshGraph(True)
        End If
    End Sub

    ''' <summary>
    ''' The text a scale dialog offers: both limits with a period as the decimal point,
    ''' separated by a comma, as m_TryReadScaleLimits reads them.
    ''' </summary>
    Private Shared Function m_WriteScaleLimits(ByVal sngMinimum As Single, ByVal sngMaximum As Single) As String
        ' Under a culture whose decimal separator is a comma, current-culture text for -0.5 and
        ' 1.5 would read "-0,5,1,5" and split into four parts. Invariant text gives "-0.5,1.5",
        ' which splits back into the two limits.
        Return sngMinimum.ToString(CultureInfo.InvariantCulture) & "," & sngMaximum.ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Reads the first two parts of a scale dialog's answer with a period as the decimal point
    ''' whatever the culture. False when either part is not a number.
    ''' </summary>
    Private Shared Function m_TryReadScaleLimits(ByVal strParts() As String, ByRef sngMinimum As Single, ByRef sngMaximum As Single) As Boolean
        ' Callers guarantee at least two parts by checking for a comma before splitting.
        ' NumberStyles.Float accepts surrounding spaces, a leading sign, a period and an exponent,
        ' so " -5e2 , 1500" reads as -500 and 1500, while thousands separators are rejected.
        ' AndAlso skips the second parse when the first one fails.
        Return Single.TryParse(strParts(0), NumberStyles.Float, CultureInfo.InvariantCulture, sngMinimum) AndAlso Single.TryParse(strParts(1), NumberStyles.Float, CultureInfo.InvariantCulture, sngMaximum)
    End Function

    ''' <summary>
    ''' Lets the user fix the X range, offering the current limits in invariant form as the default
    ''' answer.
    ''' </summary>
    Private Sub ContextMenu_XAxisScaleFixed_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter minimum and maximum values separated by a comma (eg: -500,1500):", "Specify scale for X-axis", m_WriteScaleLimits(XAxisScaleMinimum, XAxisScaleMaximum))
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca los valores mínimo y máximo separados por una coma (ejemplo: -500,1500):", "Especificar escala para eje X", m_WriteScaleLimits(XAxisScaleMinimum, XAxisScaleMaximum))
        End If
        ' "-500,1500" splits into "-500" and "1500". Parts after the second are ignored. An
        ' empty or non-numeric part leaves the scale unchanged.
        If strInput.IndexOf(",") >= 0 Then
            Dim strParts() As String
            strParts = strInput.Split(","c)
            ' The limits are shown and read with a period as the decimal point whatever the
            ' culture, so the comma only separates them.
            Dim sngMinimum, sngMaximum As Single
            ' Both limits are parsed before any property is written, so a bad answer exits with
            ' the scale untouched rather than half updated.
            If Not m_TryReadScaleLimits(strParts, sngMinimum, sngMaximum) Then Exit Sub
            XAxisScaleMinimum = sngMinimum
            XAxisScaleMaximum = sngMaximum
            ' Both limits are written before the mode switches to fixed, so they are already in
            ' place when the switch happens.
            XAxisScaleMode = SCALEMODE.SCALEMODE_FIXED
            ' With auto refresh off, nothing in this handler would otherwise redraw, so it redraws
            ' itself; with auto refresh on, it leaves the redraw out. Every property handler below
            ' follows the same test.
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_YAxisScaleAutomatic_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Switches Y to automatic scaling; the fixed limits stay in their properties and are not
        ' cleared.
        YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC
        If Not m_blnAutoRefresh Then
            m_RefreshGraph(True)
        End If
    End Sub

    Private Sub ContextMenu_ZAxisScaleAutomatic_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Switches Z to automatic scaling; as with Y, the stored fixed limits are kept.
        ZAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC
        If Not m_blnAutoRefresh Then
            m_RefreshGraph(True)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the X-axis handler: an answer without a comma, or with a non-numeric part among
    ''' the first two, changes nothing.
    ''' </summary>
    Private Sub ContextMenu_YAxisScaleFixed_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter minimum and maximum values separated by a comma (eg: -500,1500):", "Specify scale for Y-axis", m_WriteScaleLimits(YAxisScaleMinimum, YAxisScaleMaximum))
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca los valores mínimo y máximo separados por una coma (ejemplo, -500,1500):", "Especificar escala para eje Y", m_WriteScaleLimits(YAxisScaleMinimum, YAxisScaleMaximum))
        End If
        If strInput.IndexOf(",") >= 0 Then
            Dim strParts() As String
            strParts = strInput.Split(","c)
            Dim sngMinimum, sngMaximum As Single
            If Not m_TryReadScaleLimits(strParts, sngMinimum, sngMaximum) Then Exit Sub
            YAxisScaleMinimum = sngMinimum
            YAxisScaleMaximum = sngMaximum
            YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the X-axis handler, applied to the Z limits and the Z scale mode.
    ''' </summary>
    Private Sub ContextMenu_ZAxisScaleFixed_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter minimum and maximum values separated by a comma (eg: -500,1500):", "Specify scale for Z-axis", m_WriteScaleLimits(ZAxisScaleMinimum, ZAxisScaleMaximum))
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca los valores mínimo y máximo separados por una coma (ejemplo, -500,1500):", "Especificar escala para eje Z", m_WriteScaleLimits(ZAxisScaleMinimum, ZAxisScaleMaximum))
        End If
        If strInput.IndexOf(",") >= 0 Then
            Dim strParts() As String
            strParts = strInput.Split(","c)
            Dim sngMinimum, sngMaximum As Single
            If Not m_TryReadScaleLimits(strParts, sngMinimum, sngMaximum) Then Exit Sub
            ZAxisScaleMinimum = sngMinimum
            ZAxisScaleMaximum = sngMaximum
            ZAxisScaleMode = SCALEMODE.SCALEMODE_FIXED
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_CastShadows_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Shadow casting, colored shadows and smooth shadows are plain toggles, so each click
        ' inverts the current setting.
        CastShadows = Not CastShadows
        If Not m_blnAutoRefresh Then
            m_RefreshGraph(True)
        End If
    End Sub

    Private Sub ContextMenu_ToggleColoredShadows_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShadowColored = Not ShadowColored
        If Not m_blnAutoRefresh Then
            m_RefreshGraph(True)
        End If
    End Sub

    Private Sub ContextMenu_ToggleShadowsSmooth_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShadowSmooth = Not ShadowSmooth
        If Not m_blnAutoRefresh Then
            m_RefreshGraph(True)
        End If
    End Sub

    Private Sub ContextMenu_SolidColors_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Solid colors and gradient fill set ShowSolidColors to fixed values instead of toggling
        ' it. Clicking the item already chosen keeps the setting and only redraws.
        ShowSolidColors = True
        If Not m_blnAutoRefresh Then
            m_RefreshGraph(True)
        End If
    End Sub

    Private Sub ContextMenu_GradientFill_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowSolidColors = False
        If Not m_blnAutoRefresh Then
            m_RefreshGraph(True)
        End If
    End Sub

    Private Sub ContextMenu_Surface_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Toggles the surface on or off on each click.
        ShowSurface = Not ShowSurface
        If Not m_blnAutoRefresh Then
            m_RefreshGraph(True)
        End If
    End Sub

    Private Sub ContextMenu_WallStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The wall style comes from the clicked item's caption in English or Spanish, so any
        ' caption change in the menu must be repeated here. The cast requires the sender to be a
        ' MenuItem.
        Dim strText As String = CType(sender, MenuItem).Text
        If strText = "Hidden" OrElse strText = "Ocultas" Then
            WallStyle = STYLEWALLS.STYLEWALLS_NOWALLS
        ElseIf strText = "Wire box" OrElse strText = "Alambre" Then
            WallStyle = STYLEWALLS.STYLEWALLS_BOXED
        ElseIf strText = "Visible" OrElse strText = "Visibles" Then
            WallStyle = STYLEWALLS.STYLEWALLS_VISIBLE
        End If
        ' A caption matching none of the three cases leaves WallStyle as it was, yet the redraw
        ' test still runs.
        If Not m_blnAutoRefresh Then
            m_RefreshGraph(True)
        End If
    End Sub

    Private Sub ContextMenu_GridBackgroundImage_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlgOpen As New OpenFileDialog()
        ' One filter entry covers all five extensions, separated by semicolons, so the dialog
        ' shows every supported picture type together.
        dlgOpen.Filter = "Pictures (*.gif,*.jpg,*.png,*.bmp,*.tif)|*.gif;*.jpg;*.png;*.bmp;*.tif"
        dlgOpen.CheckFileExists = True
        ' Cancelling the dialog leaves the background image and the display as they were.
        If dlgOpen.ShowDialog() = DialogResult.OK Then
            ' Image.FromFile keeps the file open for as long as the image is alive.
            GridBackgroundImage = System.Drawing.Image.FromFile(dlgOpen.FileName)
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_GridBackgroundImageTransparency_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' The current transparency is offered as the default answer, formatted by CStr in the
            ' current culture.
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter the transparency percentage of image (0-100)", "Specify transparency percentage for grid's background image", CStr(GridBackgroundImageTransparency))
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca el porcentaje de transparencia para la imagen de fondo de la rejilla (0-100)", "Especificar transparencia de imagen", CStr(GridBackgroundImageTransparency))
        End If
        ' IsNumeric and CInt use the current culture, like the CStr that built the default, so the
        ' offered answer reads back unchanged. CInt rounds halves to even: "50.5" gives 50 and
        ' "51.5" gives 52. The handler passes on any numeric value, including values outside
        ' 0-100.
        If IsNumeric(strInput) Then
            GridBackgroundImageTransparency = CInt(strInput)
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_GridStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Maps six captions, each in English or Spanish, to the wall background styles. The
        ' comparison is against the caption text exactly as written here.
        Dim strText As String = CType(sender, MenuItem).Text
        If strText = "Transparent" OrElse strText = "Transparente" Then
            WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_TRANSPARENT
        ElseIf strText = "Solid" OrElse strText = "Color sólido" Then
            WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID
        ElseIf strText = "Bands pattern" OrElse strText = "Bandas" Then
            WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_BANDS
        ElseIf strText = "Chess pattern" OrElse strText = "Efecto ajedrez" Then
            WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_CHESS
        ElseIf strText = "Vertical gradient" OrElse strText = "Gradente vertical" Then
            WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_GRADIENT
        ElseIf strText = "Vertical gradient (inverted)" OrElse strText = "Gradiente vertical (invertido)" Then
            WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_GRADIENT_INVERTED
        End If
        ' A caption matching none of the six cases leaves WallsBackStyle unchanged before the
        ' redraw test.
        If Not m_blnAutoRefresh Then
            m_RefreshGraph(True)
        End If
    End Sub

    Private Sub ContextMenu_PointStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Picks the point shape from the caption; "Squares" and "Cuadrados" map to the rectangle
        ' style.
        Dim strText As String = CType(sender, MenuItem).Text
        If strText = "Circles" OrElse strText = "Círculos" Then
            PointStyle = STYLEPOINT.STYLEPOINT_CIRCLE
        ElseIf strText = "Squares" OrElse strText = "Cuadrados" Then
            PointStyle = STYLEPOINT.STYLEPOINT_RECTANGLE
        ElseIf strText = "Triangles" OrElse strText = "Triángulos" Then
            PointStyle = STYLEPOINT.STYLEPOINT_TRIANGLE
        End If
        If Not m_blnAutoRefresh Then
            m_RefreshGraph(True)
        End If
    End Sub

    Private Sub ContextMenu_SlantX_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' The slant factor is offered with CStr and read back with CSng, both in the current
            ' culture, and no range is applied here.
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter the slant X factor", "Specify X rotation for chart", CStr(SlantX))
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca el factor de rotación X", "Especificar rotación X", CStr(SlantX))
        End If
        If IsNumeric(strInput) Then
            SlantX = CSng(strInput)
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_XAxisAngle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' Angles are stored in radians but shown and typed in degrees. An angle of 0.7854 is
            ' offered as about 45, and typing 90 stores about 1.5708.
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter the angle of rotation for X axis", "Specify X axis rotation angle", CStr(XAxisAngle * 180 / Math.PI))
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca el ángulo de rotación del eje X", "Especificar rotación del eje X", CStr(XAxisAngle * 180 / Math.PI))
        End If
        If IsNumeric(strInput) Then
            ' The conversion runs in Double, and the result is narrowed to Single only when it is
            ' assigned.
            XAxisAngle = CSng(CDbl(strInput) * Math.PI / 180)
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_YAxisAngle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' Same degree-to-radian round trip as the X axis, applied to YAxisAngle.
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter the angle of rotation for Y axis", "Specify Y axis rotation angle", CStr(YAxisAngle * 180 / Math.PI))
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca el ángulo de rotación del eje Y", "Especificar rotación del eje Y", CStr(YAxisAngle * 180 / Math.PI))
        End If
        If IsNumeric(strInput) Then
            YAxisAngle = CSng(CDbl(strInput) * Math.PI / 180)
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_ZAxisAngle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' Same degree-to-radian round trip as the X axis, applied to ZAxisAngle.
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter the angle of rotation for Z axis", "Specify Z axis rotation angle", CStr(ZAxisAngle * 180 / Math.PI))
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca el ángulo de rotación del eje Z", "Especificar rotación del eje Z", CStr(ZAxisAngle * 180 / Math.PI))
        End If
        If IsNumeric(strInput) Then
            ZAxisAngle = CSng(CDbl(strInput) * Math.PI / 180)
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_ShadowsDistance_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' The default answer is read from the m_intShadowOffset field, while the new value is
            ' written through the ShadowOffset property.
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter the distance of the shadow", "Shadow distance", CStr(m_intShadowOffset))
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca la distancia de la sombra", "Distancia de sombra", CStr(m_intShadowOffset))
        End If
        If IsNumeric(strInput) Then
            ' CInt rounds a fractional distance to the nearest integer, with halves to even, so
            ' "3.5" gives 4 and "2.5" gives 2.
            ShadowOffset = CInt(strInput)
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_SlantY_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' Same flow as the X slant: current-culture text in and out, with no range applied
            ' here.
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter the slant Y factor", "Specify Y rotation for chart", CStr(SlantY))
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca el factor de rotación Y", "Especificar rotación Y", CStr(SlantY))
        End If
        If IsNumeric(strInput) Then
            SlantY = CSng(strInput)
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_Thickness_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter thickness for cylinder, column and high-low charts", "Specify thickness", CStr(Thickness))
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca el grosor para las gráficas de cilindros, columnas y máximo/mínimo", "Especificar grosor", CStr(Thickness))
        End If
        If IsNumeric(strInput) Then
            ' Thickness is kept as a Single, so a fractional answer such as "0.75" is stored as
            ' typed.
            Thickness = CSng(strInput)
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_Depth_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter depth for doughnut and pie charts (only 3D)", "Specify depth", CStr(Depth))
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca la profundidad para las gráficas tarta y doughnut (sólo 3D)", "Especificar profundidad", CStr(Depth))
        End If
        If IsNumeric(strInput) Then
            ' Depth is rounded to an integer by CInt, so "2.6" gives 3.
            Depth = CInt(strInput)
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_HoleSize_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter size of hole for doughnut charts as a percentage (5-95)", "Specify hole size", CStr(HoleSize))
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca el tamaño en porcentage del agujero central para las gráficas doughnut (5-95)", "Especificar tamaño del agujero central", CStr(HoleSize))
        End If
        If IsNumeric(strInput) Then
            ' The prompt names 5-95, but the handler passes any numeric value on to HoleSize after
            ' rounding it with CInt.
            HoleSize = CInt(strInput)
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_TopMargin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' Each margin dialog offers the value of the backing field and writes the rounded
            ' integer answer through the matching Margin property.
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter height of top margin (in pixels):", "Change top margin", CStr(m_intMarginTop))
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca el tamaño en pixels del margen superior:", "Cambiar el tamaño del margen superior", CStr(m_intMarginTop))
        End If
        If IsNumeric(strInput) Then
            MarginTop = CInt(strInput)
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_BottomMargin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' Same flow as the top margin, using the bottom margin field and property.
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter height of bottom margin (in pixels):", "Change bottom margin", CStr(m_intMarginBottom))
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca el tamaño en pixels del margen inferior:", "Cambiar el tamaño del margen inferior", CStr(m_intMarginBottom))
        End If
        If IsNumeric(strInput) Then
            MarginBottom = CInt(strInput)
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_RightMargin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' Same flow as the top margin, using the right margin field and property.
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter width of right margin (in pixels):", "Change right margin", CStr(m_intMarginRight))
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca el tamaño en pixels del margen derecho:", "Cambiar el tamaño del margen derecho", CStr(m_intMarginRight))
        End If
        If IsNumeric(strInput) Then
            MarginRight = CInt(strInput)
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_LeftMargin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' Same flow as the top margin, using the left margin field and property.
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Enter width of left margin (in pixels):", "Change left margin", CStr(m_intMarginLeft))
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Introduzca el tamaño en pixels del margen izquierdo:", "Cambiar el tamaño del margen izquierdo", CStr(m_intMarginLeft))
        End If
        If IsNumeric(strInput) Then
            MarginLeft = CInt(strInput)
            If Not m_blnAutoRefresh Then
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub ContextMenu_ShowPoints_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Toggles point markers on each click.
        ShowPoints = Not ShowPoints
        If Not m_blnAutoRefresh Then
            m_RefreshGraph(True)
        End If
    End Sub

    Private Sub ContextMenu_Animate(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Starts the animation directly, with no redraw test in this handler.
        Animate()
    End Sub

End Class

Partial Public Class Super2d3dGraph
    Inherits UserControl
    Implements ICloneable

#Region "Built-in context menu"

    ''' <summary>
    ''' Builds the built-in context menu in the dialog language, wiring each ContextMenu_* handler.
    ''' The captions of the style, calculation, background, wall, grid and point entries are the
    ''' ones their handlers compare against. The chart styles listed are those that take data of
    ''' the current series' dimensions. The entries are built again each time the menu opens, so
    ''' their check marks follow the current settings.
    ''' </summary>
    Private Sub m_RefreshContextualMenu()
        ' Without the built-in dialog the method leaves at once, so no menu is created and any
        ' menu the control already has keeps its current items.
        If Not m_blnAllowBuiltinDialog Then Exit Sub
        ' The Popup handler is attached only when the menu is first created, so it is wired once.
        ' Each later opening runs this method again and rebuilds every entry from the settings at
        ' that moment.
        If Me.ContextMenu Is Nothing Then
            Me.ContextMenu = New ContextMenu
            AddHandler Me.ContextMenu.Popup, Sub(sender As Object, e As EventArgs) m_RefreshContextualMenu()
        End If
        Dim menu As ContextMenu = Me.ContextMenu
        ' Clearing first keeps each rebuild from adding a second copy of every entry to the menu.
        menu.MenuItems.Clear()
        Dim m As MenuItem
        ' The dimension count of the current series decides which chart types are offered in the
        ' loop below.
        Dim intDimensions As Integer = SeriesDimensions

        m = m_MenuItem(menu, "Chart type", "Tipo de gráfica")
        ' names, chartDimensions and values are read as parallel arrays, so the same index i gives
        ' a style's caption, its dimension count and its style value.
        For i As Integer = 0 To names.Length - 1
            ' A count of 0 offers every style. Otherwise only matching styles are offered: with
            ' 2-dimensional series, a style whose chartDimensions entry is 1 is left out.
            If intDimensions = 0 OrElse chartDimensions(i) = intDimensions Then
                ' The style caption is the same in both languages, and the check mark goes on the
                ' entry whose value equals m_lngStyle.
                m_MenuItem(m, names(i), names(i), AddressOf ContextMenu_Click, values(i) = m_lngStyle)
            End If
        Next
        m = m_MenuItem(menu, "Additional calculation", "Cálculo adicional")
        For i As Integer = 0 To additionalCalculations.Length - 1
            ' additionalCalculations and additionalCalculations_Values are paired by index in the
            ' same way, and the entry equal to m_CalculationStyle is checked.
            m_MenuItem(m, additionalCalculations(i), additionalCalculations(i), AddressOf ContextMenu_additionalCalculations_Click, additionalCalculations_Values(i) = m_CalculationStyle)
        Next
        m = m_MenuItem(menu, "Background", "Fondo")
        For i As Integer = 0 To backgroundStyles.Length - 1
            m_MenuItem(m, backgroundStyles(i), backgroundStyles(i), AddressOf ContextMenu_BackgroundStyle_Click, backgroundStyles_Values(i) = BackStyle)
        Next
        ' A menu caption of "-" is drawn by Windows Forms as a separator line rather than as a
        ' clickable item.
        m_MenuItem(m, "-", "-")
        m_MenuItem(m, "Background color...", "Color de fondo...", AddressOf ContextMenu_BackGroundColor_Click)

        m = m_MenuItem(menu, "Colors", "Colores")
        ' These two entries test opposite values of ShowSolidColors, so exactly one of them
        ' carries a check mark.
        m_MenuItem(m, "Solid colors", "Colores sólidos", AddressOf ContextMenu_SolidColors_Click, ShowSolidColors)
        m_MenuItem(m, "Gradient fill", "Gradiente", AddressOf ContextMenu_GradientFill_Click, Not ShowSolidColors)
        m_MenuItem(m, "Random series colors", "Colores de series aleatorios", AddressOf ContextMenu_RandomSeriesColors_Click)
        m_MenuItem(m, "-", "-")
        m_MenuItem(m, "Values color...", "Color de los valores...", AddressOf ContextMenu_ValuesColor_Click)
        m_MenuItem(m, "Values background color...", "Color de fondo de los valores...", AddressOf ContextMenu_ValuesBackgroundColor_Click)
        m_MenuItem(m, "Legend color...", "Color de la leyenda...", AddressOf ContextMenu_LegendColor_Click)
        m_MenuItem(m, "Data table background color...", "Color de fondo de la tabla de datos...", AddressOf ContextMenu_DatatableBackgroundColor_Click)

        m = m_MenuItem(menu, "Grid", "Rejilla")
        ' Each inner pair holds the English and then the Spanish caption. The position i is
        ' compared with WallsBackStyle, so the list order must follow the numeric values of the
        ' wall background styles: the third entry, "Bands pattern", is checked when WallsBackStyle
        ' is 2.
        Dim gridStyles()() As String = {New String() {"Transparent", "Transparente"}, New String() {"Solid", "Color sólido"}, New String() {"Bands pattern", "Bandas"}, New String() {"Chess pattern", "Efecto ajedrez"}, New String() {"Vertical gradient", "Gradente vertical"}, New String() {"Vertical gradient (inverted)", "Gradiente vertical (invertido)"}}
        For i As Integer = 0 To gridStyles.Length - 1
            m_MenuItem(m, gridStyles(i)(0), gridStyles(i)(1), AddressOf ContextMenu_GridStyle_Click, i = WallsBackStyle)
        Next
        m_MenuItem(m, "-", "-")
        m_MenuItem(m, "Primary color...", "Color principal...", AddressOf ContextMenu_PrimaryColor_Click)
        m_MenuItem(m, "Secondary color...", "Color secundario...", AddressOf ContextMenu_SecondaryColor_Click)
        m_MenuItem(m, "Background image...", "Imagen de fondo...", AddressOf ContextMenu_GridBackgroundImage_Click)
        m_MenuItem(m, "Background image transparency...", "Transparencia de la imagen de fondo...", AddressOf ContextMenu_GridBackgroundImageTransparency_Click)

        m = m_MenuItem(menu, "Walls", "Paredes")
        ' All three wall entries share one handler, and the one whose style equals WallStyle is
        ' checked.
        m_MenuItem(m, "Hidden", "Ocultas", AddressOf ContextMenu_WallStyle_Click, WallStyle = STYLEWALLS.STYLEWALLS_NOWALLS)
        m_MenuItem(m, "Wire box", "Alambre", AddressOf ContextMenu_WallStyle_Click, WallStyle = STYLEWALLS.STYLEWALLS_BOXED)
        m_MenuItem(m, "Visible", "Visibles", AddressOf ContextMenu_WallStyle_Click, WallStyle = STYLEWALLS.STYLEWALLS_VISIBLE)

        m = m_MenuItem(menu, "Points", "Puntos")
        ' Show points is a separate toggle, and the three shapes below share one handler, with a
        ' check on the shape equal to PointStyle.
        m_MenuItem(m, "Show points", "Mostrar puntos", AddressOf ContextMenu_ShowPoints_Click, ShowPoints)
        m_MenuItem(m, "-", "-")
        m_MenuItem(m, "Circles", "Círculos", AddressOf ContextMenu_PointStyle_Click, PointStyle = STYLEPOINT.STYLEPOINT_CIRCLE)
        m_MenuItem(m, "Squares", "Cuadrados", AddressOf ContextMenu_PointStyle_Click, PointStyle = STYLEPOINT.STYLEPOINT_RECTANGLE)
        m_MenuItem(m, "Triangles", "Triángulos", AddressOf ContextMenu_PointStyle_Click, PointStyle = STYLEPOINT.STYLEPOINT_TRIANGLE)

        m = m_MenuItem(menu, "Hot spots", "Puntos calientes")
        m_MenuItem(m, "Enabled", "Activados", AddressOf ContextMenu_HotSpot_Click, HotSpotsEnabled)
        m_MenuItem(m, "Show cross", "Mostrar cruz", AddressOf ContextMenu_HotSpotCross_Click, HotSpotShowCross)
        m_MenuItem(m, "Color...", "Color...", AddressOf ContextMenu_HotSpotColor_Click)
        m_MenuItem(m, "Background color...", "Color de fondo...", AddressOf ContextMenu_HotSpotBackColor_Click)

        m = m_MenuItem(menu, "Shadows", "Sombras")
        m_MenuItem(m, "Cast shadows", "Proyectar sombras", AddressOf ContextMenu_CastShadows_Click, CastShadows)
        m_MenuItem(m, "Colored", "Coloreadas", AddressOf ContextMenu_ToggleColoredShadows_Click, ShadowColored)
        m_MenuItem(m, "Smooth", "Suaves", AddressOf ContextMenu_ToggleShadowsSmooth_Click, ShadowSmooth)
        m_MenuItem(m, "Distance...", "Distancia...", AddressOf ContextMenu_ShadowsDistance_Click)

        m = m_MenuItem(menu, "3D", "3D")
        m_MenuItem(m, "Slant X...", "Rotación X...", AddressOf ContextMenu_SlantX_Click)
        m_MenuItem(m, "Slant Y...", "Rotación Y...", AddressOf ContextMenu_SlantY_Click)
        m_MenuItem(m, "X axis angle...", "Ángulo del eje X...", AddressOf ContextMenu_XAxisAngle_Click)
        m_MenuItem(m, "Y axis angle...", "Ángulo del eje Y...", AddressOf ContextMenu_YAxisAngle_Click)
        m_MenuItem(m, "Z axis angle...", "Ángulo del eje Z...", AddressOf ContextMenu_ZAxisAngle_Click)
        m_MenuItem(m, "Thickness...", "Grosor...", AddressOf ContextMenu_Thickness_Click)
        m_MenuItem(m, "Depth...", "Profundidad...", AddressOf ContextMenu_Depth_Click)
        m_MenuItem(m, "Hole size...", "Tamaño del agujero...", AddressOf ContextMenu_HoleSize_Click)
        m_MenuItem(m, "Surface", "Superficie", AddressOf ContextMenu_Surface_Click, ShowSurface)

        m = m_MenuItem(menu, "Scales", "Escalas")
        ' The X axis has only a fixed entry and it never carries a check mark, unlike the paired
        ' automatic and fixed entries for Y and Z.
        m_MenuItem(m, "X axis fixed...", "Eje X fijo...", AddressOf ContextMenu_XAxisScaleFixed_Click)
        m_MenuItem(m, "Y axis automatic", "Eje Y automático", AddressOf ContextMenu_YAxisScaleAutomatic_Click, YAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC)
        m_MenuItem(m, "Y axis fixed...", "Eje Y fijo...", AddressOf ContextMenu_YAxisScaleFixed_Click, YAxisScaleMode = SCALEMODE.SCALEMODE_FIXED)
        m_MenuItem(m, "Z axis automatic", "Eje Z automático", AddressOf ContextMenu_ZAxisScaleAutomatic_Click, ZAxisScaleMode = SCALEMODE.SCALEMODE_AUTOMATIC)
        m_MenuItem(m, "Z axis fixed...", "Eje Z fijo...", AddressOf ContextMenu_ZAxisScaleFixed_Click, ZAxisScaleMode = SCALEMODE.SCALEMODE_FIXED)

        m = m_MenuItem(menu, "Margins", "Márgenes")
        m_MenuItem(m, "Top...", "Superior...", AddressOf ContextMenu_TopMargin_Click)
        m_MenuItem(m, "Bottom...", "Inferior...", AddressOf ContextMenu_BottomMargin_Click)
        m_MenuItem(m, "Left...", "Izquierdo...", AddressOf ContextMenu_LeftMargin_Click)
        m_MenuItem(m, "Right...", "Derecho...", AddressOf ContextMenu_RightMargin_Click)

        m = m_MenuItem(menu, "Zoom", "Zoom")
        ' Entries built without a check argument, such as Zoom in, Zoom out and Restore, are
        ' always shown unchecked.
        m_MenuItem(m, "Enabled", "Activado", AddressOf ContextMenu_ZoomToggle, ZoomEnabled)
        m_MenuItem(m, "Zoom in", "Acercar", AddressOf ContextMenu_ZoomIn)
        m_MenuItem(m, "Zoom out", "Alejar", AddressOf ContextMenu_ZoomOut)
        m_MenuItem(m, "Restore", "Restaurar", AddressOf ContextMenu_ZoomRestore)
        m_MenuItem(m, "-", "-")
        ' The four mode entries each have their own handler. At most one is checked, since all of
        ' them compare the same m_ZoomMode value.
        m_MenuItem(m, "Both axes", "Ambos ejes", AddressOf ContextMenu_ZoomModeBothAxis, m_ZoomMode = ZOOM_MODE.BOTH_AXIS)
        m_MenuItem(m, "X axis only", "Sólo eje X", AddressOf ContextMenu_ZoomModeOnlyXAxis, m_ZoomMode = ZOOM_MODE.XAXIS_ONLY)
        m_MenuItem(m, "Y axis only", "Sólo eje Y", AddressOf ContextMenu_ZoomModeOnlyYAxis, m_ZoomMode = ZOOM_MODE.YAXIS_ONLY)
        m_MenuItem(m, "Z axis only", "Sólo eje Z", AddressOf ContextMenu_ZoomModeOnlyZAxis, m_ZoomMode = ZOOM_MODE.ZAXIS_ONLY)

        m = m_MenuItem(menu, "Selection", "Selección")
        m_MenuItem(m, "Add to values...", "Sumar a los valores...", AddressOf ContextMenu_SelectionValueAdd_Click)
        m_MenuItem(m, "Subtract from values...", "Restar a los valores...", AddressOf ContextMenu_SelectionValueSubtract_Click)

        ' The separator and Animate go straight onto the top-level menu instead of into a submenu.
        m_MenuItem(menu, "-", "-")
        m_MenuItem(menu, "Animate", "Animar", AddressOf ContextMenu_Animate)
    End Sub

    ''' <summary>
    ''' Any language other than English gets the Spanish caption. Without a handler the item only
    ''' holds a caption, which serves for submenu headers and separators. The item is returned so
    ''' that callers can hang child entries from it, because parent accepts either the ContextMenu
    ''' or a MenuItem.
    ''' </summary>
    Private Function m_MenuItem(ByVal parent As Menu, ByVal english As String, ByVal spanish As String, Optional ByVal handler As EventHandler = Nothing, Optional ByVal blnChecked As Boolean = False) As MenuItem
        ' The caption is fixed when the item is built. A change of m_BultInDialogLanguage
        ' therefore shows only from the next rebuild, which happens on the next Popup.
        Dim item As New MenuItem(If(m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH, english, spanish))
        If handler IsNot Nothing Then AddHandler item.Click, handler
        item.Checked = blnChecked
        parent.MenuItems.Add(item)
        Return item
    End Function

    ''' <summary>
    ''' The 1-based index of the chart a style chosen in the menu applies to: the only chart, or
    ''' the one the user names when charts are overlaid (1 when the answer is not one of them).
    ''' </summary>
    Private Function ContextMenu_SelectChart() As Integer
        ' With one chart, or none, the user is not asked and 1 is returned, even when m_Charts is
        ' empty.
        If m_Charts.Count <= 1 Then Return 1
        Dim strInput As String
        If m_BultInDialogLanguage = LANGUAGE.LANG_ENGLISH Then
            ' The prompt shows the valid range, such as "(1-3)" when three charts are overlaid,
            ' and offers "1" as the default answer.
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Apply the style to chart number (1-" & m_Charts.Count & "):", "Select chart", "1")
        Else
            strInput = MyInputBox.InputBox2(m_BultInDialogLanguage, "Aplicar el estilo a la gráfica número (1-" & m_Charts.Count & "):", "Seleccionar gráfica", "1")
        End If
        ' A decimal answer is rounded by CInt before the range check, so "2.6" selects chart 3.
        ' Non-numeric answers, and numbers outside 1 to the chart count, fall through to 1.
        If IsNumeric(strInput) AndAlso CInt(strInput) >= 1 AndAlso CInt(strInput) <= m_Charts.Count Then Return CInt(strInput)
        Return 1
    End Function

#End Region

End Class

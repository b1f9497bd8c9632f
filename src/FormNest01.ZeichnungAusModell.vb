' Builds a SolidWorks drawing for the active part or assembly from settings passed as parallel
' name and value arrays, and logs its progress to lstNestSw. It measures the model with a bounding
' box feature and sorts the three extents. From these it picks the first palette view and its
' turn, one of four templates and a standard sheet scale. On the first sheet it places a palette
' view, two projected views and a separately scaled fourth view, then spaces them evenly in
' millimetres. For assemblies with machining features the layout is repeated on the second sheet,
' and for sheet metal parts a dimensioned flat pattern goes there. Finally it hides or deletes the
' box sketch and restores the original configuration; the drawing is left unsaved.
Imports System.Data.SQLite
Imports System.IO
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports Microsoft.Win32.Registry
Imports Microsoft.VisualBasic.FileIO
Imports SolidWorks.Interop.swpublished
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' ArrEnumName and ArrEnumWert are read with the same index, so ArrEnumWert needs at least as
    ''' many entries as ArrEnumName. The fields swApp, IswModel, IswDrawing, ArrViews and lstNestSw
    ''' are shared with the rest of the form; IswModel and IswDrawing are overwritten here. Any
    ''' setting whose name is absent keeps its empty string.
    ''' </summary>
    Private Sub ZeichnungAusModell(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        Dim strRahmenSketchDelete As String = ""
        Dim strErsteAnsicht As String = ""
        Dim strVorlTe As String = ""
        Dim strVorlBe As String = ""
        Dim strVorlBg As String = ""
        Dim strVorlBg1 As String = ""
        Dim bolBgBeExist As Boolean
        Dim bolBoxExist As Boolean
        Dim bolBlechExist As Boolean
        Dim bolBlBigExist As Boolean
        Dim bolBgLange As Boolean
        Dim bolPalViewExist As Boolean
        Dim bolSelect As Boolean
        Dim strBigeBeHide As String = ""
        Dim strMittelKreuDelete As String = ""
        ' Names are compared exactly, including case and umlauts, and unknown names are ignored.
        ' If a name occurs twice, the later value wins because each match simply overwrites the
        ' variable.
        For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
            If ArrEnumName(i) = "Begrenzungsrahmen löschen" Then strRahmenSketchDelete = ArrEnumWert(i)
            If ArrEnumName(i) = "Bigebeschreibung hiden" Then strBigeBeHide = ArrEnumWert(i)
            If ArrEnumName(i) = "Mittelkreuze löschen" Then strMittelKreuDelete = ArrEnumWert(i)
            If ArrEnumName(i) = "Erste Ansicht" Then strErsteAnsicht = ArrEnumWert(i)
            If ArrEnumName(i) = "Vorlage Teil" Then strVorlTe = ArrEnumWert(i)
            If ArrEnumName(i) = "Vorlage Blech" Then strVorlBe = ArrEnumWert(i)
            If ArrEnumName(i) = "Vorlage Bg ohne Bearbeitung" Then strVorlBg = ArrEnumWert(i)
            If ArrEnumName(i) = "Vorlage Bg mit Bearbeitung" Then strVorlBg1 = ArrEnumWert(i)
        Next
        ' Everything below works on the document that is active in the application at call time. A
        ' drawing that is active passes this check and is turned away after the type test.
        IswModel = swApp.ActiveDoc
        If IsNothing(IswModel) Then
            MessageBox.Show("Kein Teil geöffnet!!")
            Exit Sub
        End If

        ' Every setting is echoed to the log before any work starts, so an empty value shows up as
        ' a label with nothing after it.
        lstNestSw.Items.Add("Zeichnung Erstellen: ")
        lstNestSw.Items.Add("Begrenzungsrahmen löschen: " & strRahmenSketchDelete)
        lstNestSw.Items.Add("Bigebeschreibung hiden: " & strBigeBeHide)
        lstNestSw.Items.Add("Mittelkreuze löschen: " & strMittelKreuDelete)
        lstNestSw.Items.Add("Erste Ansicht: " & strErsteAnsicht)
        lstNestSw.Items.Add("Vorlage Teil: " & strVorlTe)
        lstNestSw.Items.Add("Vorlage Blech: " & strVorlBe)
        lstNestSw.Items.Add("Vorlage Bg ohne Bearbeitung: " & strVorlBg)
        lstNestSw.Items.Add("Vorlage Bg mit Bearbeitung: " & strVorlBg1)
        ' A missing template is only logged. The run stops below if NewDocument then returns
        ' nothing.
        If Not File.Exists(strVorlTe) Then
            ' An unset template name stays empty. File.Exists returns False for an empty path, so
            ' a missing setting is logged the same way as a missing file.
            lstNestSw.Items.Add("Zeichnungsvorlage:   " & vbCrLf _
                                & strVorlTe & vbCrLf _
                                & "Existiert nicht!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!1!!")
        End If
        If Not File.Exists(strVorlBe) Then
            lstNestSw.Items.Add("Zeichnungsvorlage:   " & vbCrLf _
                                & strVorlBe & vbCrLf _
                                & "Existiert nicht!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!1!!")
        End If
        If Not File.Exists(strVorlBg) Then
            lstNestSw.Items.Add("Zeichnungsvorlage:   " & vbCrLf _
                                & strVorlBg & vbCrLf _
                                & "Existiert nicht!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!1!!")
        End If
        If Not File.Exists(strVorlBg1) Then
            lstNestSw.Items.Add("Zeichnungsvorlage:   " & vbCrLf _
                                & strVorlBg1 & vbCrLf _
                                & "Existiert nicht!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!1!!")
        End If
        Try
            Dim ModType As Integer
            ' The document type code decides which features are counted in the tree walk and which
            ' template family is chosen further down.
            ModType = IswModel.GetType
            ' Only parts and assemblies go on. Drawings and anything else end here.
            If ModType <> swDocumentTypes_e.swDocPART And ModType <> swDocumentTypes_e.swDocASSEMBLY Then
                lstNestSw.Items.Add("Nicht für .SLDDRW!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!! ")
                lstNestSw.Items.Add("  ")
                Exit Sub
            End If
            '\ Get the name of the active configuration so we can return to it later.
            Dim saveConfiguration As Configuration
            saveConfiguration = IswModel.GetActiveConfiguration()
            Dim saveConfigname As String
            saveConfigname = saveConfiguration.Name

            ' The model path feeds GenerateViewPaletteViews below. Both part and assembly
            ' extensions have six letters, so cutting six characters and appending SLDDRW turns
            ' Teil.SLDPRT into Teil.SLDDRW.
            Dim filename As String = IswModel.GetPathName

            Dim drawFileName As String
            drawFileName = Strings.Left(filename, Len(filename) - 6) & "SLDDRW"
            Dim Extension As ModelDocExtension
            Extension = IswModel.Extension

            Dim myCustPropMgr As CustomPropertyManager
            myCustPropMgr = Extension.CustomPropertyManager("")

            Dim strVorl As String = "FT"
            ' The sheet scale is always 1:ScaleArrayDrw(intScIndex). The fourth view uses the next
            ' larger denominator, so the index must stay one below the last entry.
            Dim ScaleArrayDrw() As Integer = {1, 2, 5, 10, 20, 50, 100, 200, 500}
            Dim InitialFeature As IFeature
            InitialFeature = IswModel.FirstFeature
            If InitialFeature Is Nothing Then
                lstNestSw.Items.Add("First Feature is nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!! ")
                Exit Sub
            End If
            Dim strFeatureType As String
            Dim BgBeAusFea As IFeature = Nothing
            ' Every feature in the tree is visited. If several box features exist, BgBeAusFea ends
            ' up holding the last one. Sheet metal flags are set only for parts and machining
            ' flags only for assemblies, because each type test guards its own checks.
            Do While (Not InitialFeature Is Nothing)
                strFeatureType = InitialFeature.GetTypeName2
                If strFeatureType = "BoundingBoxProfileFeat" Then
                    bolBoxExist = True
                    BgBeAusFea = InitialFeature
                End If
                If ModType = swDocumentTypes_e.swDocPART Then
                    If strFeatureType = "SMBaseFlange" Then bolBlechExist = True
                    If strFeatureType = "EdgeFlange" Then bolBlBigExist = True
                End If
                If ModType = swDocumentTypes_e.swDocASSEMBLY Then
                    If strFeatureType = "HoleWzd" Or strFeatureType = "HoleSeries" Or strFeatureType = "SketchHole" Or strFeatureType = "Cut" Then bolBgBeExist = True
                    If strFeatureType = "Fillet" Or strFeatureType = "Chamfer" Or strFeatureType = "SweepCut" Then bolBgBeExist = True
                End If
                InitialFeature = InitialFeature.GetNextFeature
            Loop
            Dim swSelMgr As SelectionMgr
            Dim SelData As SelectData
            Dim varBoxFeatureArray As Object
            Dim strFeatName As String
            Dim strSelFeaName As String
            Dim dblLA As Double
            Dim dblLB As Double
            Dim dblLC As Double
            Dim dblInhaltTeil As Double
            Dim dblLR As Double
            Dim dblLM As Double
            Dim strPalName As String
            Dim dblRotateAng As Double
            ' Without a box the code creates one with default options and then walks the tree
            ' again. bolBoxExist becomes True only if a box feature is now actually found, and
            ' BgBeAusFea holds whatever CreateFeature returned.
            If bolBoxExist = False Then
                lstNestSw.Items.Add("BoundingBox existiert nicht!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!! ")
                lstNestSw.Items.Add("  ")
                '\ BoundingBox erstellen
                Dim BBoxFeatureData As Object
                BBoxFeatureData = IswModel.FeatureManager.CreateDefinition(swFeatureNameID_e.swFmBoundingBox)
                BBoxFeatureData.IncludeHiddenBodies = False
                BBoxFeatureData.IncludeSurfaces = False
                BBoxFeatureData.ReferenceFaceOrPlane = 1
                BgBeAusFea = IswModel.FeatureManager.CreateFeature(BBoxFeatureData)
                IswModel.ClearSelection2(True)
                InitialFeature = IswModel.FirstFeature
                If InitialFeature Is Nothing Then
                    lstNestSw.Items.Add("First Feature is nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!! ")
                    Exit Sub
                End If
                Do While (Not InitialFeature Is Nothing)
                    If InitialFeature.GetTypeName2 = "BoundingBoxProfileFeat" Then
                        bolBoxExist = True
                        Exit Do
                    End If
                    InitialFeature = InitialFeature.GetNextFeature
                Loop
            End If
            lstNestSw.Items.Add("-------------------------------------------------------------------")
            lstNestSw.Items.Add("bolBoxExist: " & bolBoxExist)
            lstNestSw.Items.Add("bolBgBeaExist: " & bolBgBeExist)
            lstNestSw.Items.Add("bolBlechExist: " & bolBlechExist)
            lstNestSw.Items.Add("bolBlBigExist: " & bolBlBigExist)
            lstNestSw.Items.Add("--------------------------------------------------------------------")
            ' Reached when the box feature could not be created. The run ends here before any
            ' drawing exists.
            If bolBoxExist = False Then
                lstNestSw.Items.Add("BoundingBox is not created !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!! ")
                lstNestSw.Items.Add("  ")
                Exit Sub
            End If

            swSelMgr = IswModel.SelectionManager
            SelData = swSelMgr.CreateSelectData

            '\ Get bounding box parameters
            varBoxFeatureArray = Nothing
            ' GetBox fills the array with two opposite corners as x1, y1, z1, x2, y2, z2 in
            ' metres. A False return ends the run.
            If BgBeAusFea.GetBox(varBoxFeatureArray) = False Then
                lstNestSw.Items.Add("BoxFeatureArray is nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!! ")
                lstNestSw.Items.Add("  ")
                Exit Sub
            End If

            ' This selection name is used at the end to delete the box sketch.
            strFeatName = BgBeAusFea.GetTypeName2
            strSelFeaName = BgBeAusFea.GetNameForSelection(strFeatName)
            '\ Die Ausmaße der Box in den drei Richtungen
            dblLA = Math.Abs(varBoxFeatureArray(0) - varBoxFeatureArray(3))
            dblLB = Math.Abs(varBoxFeatureArray(1) - varBoxFeatureArray(4))
            dblLC = Math.Abs(varBoxFeatureArray(2) - varBoxFeatureArray(5))

            Dim arrMyLengths() As Double = {dblLA, dblLB, dblLC}
            ' After the ascending sort, dblInhaltTeil is the longest, dblLR the middle and dblLM
            ' the shortest extent. dblLA to dblLC keep their axis, so the equality tests below can
            ' still tell which axis each sorted value came from. With 0.3, 0.1, 0.05 the longest
            ' equals LA and the middle equals LB.
            Array.Sort(arrMyLengths)
            '\ Sorts them ascending by default
            dblInhaltTeil = arrMyLengths(2)
            dblLR = arrMyLengths(1)
            dblLM = arrMyLengths(0)
            strPalName = "*Vorderseite"

            dblRotateAng = 0
            ' A value matching none of the cases, including an empty setting, keeps the default
            ' "*Vorderseite" with no rotation. With a fixed view name bolBgLange stays False, so
            ' the first view is never turned.
            Select Case strErsteAnsicht
                Case "Vorderseite"
                    strPalName = "*Vorderseite"
                Case "Rückseite"
                    strPalName = "*Rückseite"
                Case "Oben"
                    strPalName = "*Oben"
                Case "Unten"
                    strPalName = "*Unten"
                Case "Rechts"
                    strPalName = "*Rechts"
                Case "Links"
                    strPalName = "*Links"
                ' Example: LA 0.3, LB 0.1, LC 0.05 match only the first block, giving
                ' "*Vorderseite" upright. When two extents are equal, more than one block matches
                ' and the later one wins. LA = LB = 0.2 with LC 0.05 ends as "*Vorderseite" turned
                ' by -90 degrees.
                Case "Automatisch"
                    If dblInhaltTeil = dblLA Then
                        bolBgLange = False
                        dblRotateAng = 0
                        If dblLR = dblLB Then strPalName = "*Vorderseite"
                        If dblLR = dblLC Then strPalName = "*Oben"
                    End If
                    If dblInhaltTeil = dblLB Then
                        bolBgLange = True
                        ' A longest extent along Y turns the first view by -90 degrees. bolBgLange
                        ' gates this when the first view is placed.
                        dblRotateAng = -Math.PI / 2
                        If dblLR = dblLA Then strPalName = "*Vorderseite"
                        If dblLR = dblLC Then strPalName = "*Rechts"
                    End If
                    ' A longest extent along Z with the middle one along X gives "*Oben" turned by
                    ' -90 degrees. A middle one along Y gives "*Rechts" upright.
                    If dblInhaltTeil = dblLC Then
                        bolBgLange = False
                        dblRotateAng = 0
                        If dblLR = dblLA Then
                            strPalName = "*Oben"
                            bolBgLange = True
                            dblRotateAng = -Math.PI / 2
                        End If
                        If dblLR = dblLB Then strPalName = "*Rechts"
                    End If
            End Select
            ' Later assignments override earlier ones. Parts therefore end as FT or BT and
            ' assemblies as BG or BgBe, since each flag can only be set for its own document type.
            If ModType = swDocumentTypes_e.swDocASSEMBLY Then strVorl = "BG"
            If bolBgBeExist Then strVorl = "BgBe"
            If ModType = swDocumentTypes_e.swDocPART Then strVorl = "FT"
            If bolBlechExist Then strVorl = "BT"

            ' The BG case keeps the default template, strVorlBg. The three other codes each
            ' replace it with their own template path.
            Dim strVorlDateiName As String = strVorlBg
            If strVorl = "BgBe" Then strVorlDateiName = strVorlBg1
            If strVorl = "FT" Then strVorlDateiName = strVorlTe
            If strVorl = "BT" Then strVorlDateiName = strVorlBe

            ' drawDoc and IswDrawing hold the same new document. The code uses drawDoc for
            ' selection, deletion and zoom, and IswDrawing for sheet and view calls.
            Dim drawDoc As IModelDoc2 = swApp.NewDocument(strVorlDateiName, 0, 0, 0)
            IswDrawing = drawDoc

            If IsNothing(IswDrawing) Then
                MessageBox.Show("Drawing Dokument Is nicht erstellt!" & vbCrLf _
                                & "Ist Zeichnungsvorlage vorhanden?" & vbCrLf _
                                & strVorlDateiName)
                Exit Sub
            End If
            ' GetSize returns the current sheet size in metres. It is used for both the scale
            ' estimate and the view positions.
            IswDrawing.EditRebuild()
            Dim swSheet As ISheet = IswDrawing.GetCurrentSheet
            Dim dblSheetWidth As Double
            Dim dblSheetHeight As Double
            swSheet.GetSize(dblSheetWidth, dblSheetHeight)
            Dim dblSheetVerhaeltniss As Double = dblSheetWidth
            ' The needed width defaults to twice the longest extent. For flat parts whose longest
            ' side is more than three times the shortest, it is longest + shortest + 0.08 m
            ' instead. Example: 0.5, 0.2 and 0.01 give 0.5 + 0.01 + 0.08 = 0.59 m.
            Dim dblInhaltWeite As Double = dblInhaltTeil * 2
            If dblInhaltTeil > dblLM * 3 Then dblInhaltWeite = dblInhaltTeil + dblLM + 0.08 'Inhal = Länge + 1/2 Breite + 1/2 Blechdicke
            If dblLB + dblLC > dblInhaltTeil + dblLC Then
                dblSheetVerhaeltniss = dblSheetHeight
                dblInhaltWeite = dblLB + dblLM + 0.05
            End If
            ' The scale factor is needed width over sheet width. Example: 0.59 m on a 0.42 m wide
            ' sheet gives about 1.405.
            Dim dblScaleDrw As Double = dblInhaltWeite / dblSheetVerhaeltniss
            Dim intScIndex As Integer = 0

            ' Only indices 0 to 7 are searched, so intScIndex + 1 below still falls inside the
            ' nine scale entries.
            For i As Integer = 0 To 7
                ' The first denominator larger than the factor is taken, so 1.405 picks index 1,
                ' which is 1:2. If none of the first eight entries is larger, intScIndex keeps its
                ' start value 0.
                If ScaleArrayDrw(i) > dblScaleDrw Then
                    intScIndex = i
                    Exit For
                End If
            Next i

            '\ Make certain that a drawing view exists in the palette
            If IswDrawing.GenerateViewPaletteViews(filename) = False Then
                MessageBox.Show("GenerateViewPaletteViews:" & vbCrLf _
                                & "Funktioniert nicht!")
                Exit Sub
            End If
            Dim varDrawPalViews As Object
            Dim arrDrawPalView() As String
            ' Palette names are copied into arrDrawPalView and logged. If the palette returns
            ' nothing, intAnzViewV stays -1, so both search loops below do nothing and the view
            ' check fails.
            varDrawPalViews = IswDrawing.GetDrawingPaletteViewNames
            ReDim arrDrawPalView(0)
            Dim intAnzViewV As Integer = -1
            Dim Element As Object
            If Not (IsNothing(varDrawPalViews)) Then
                For Each Element In varDrawPalViews
                    intAnzViewV += 1
                    ReDim Preserve arrDrawPalView(intAnzViewV)
                    arrDrawPalView(intAnzViewV) = Element
                    lstNestSw.Items.Add(Element & "       " & arrDrawPalView(intAnzViewV))
                Next
            End If
            For i As Integer = 0 To intAnzViewV
                If strPalName = arrDrawPalView(i) Then bolPalViewExist = True
            Next
            ' German view names are tried first. Only if none matches is the name swapped for its
            ' English counterpart, for example "*Oben" becomes "*Top", and the list is searched
            ' again.
            If Not (bolPalViewExist) Then
                If strPalName = "*Vorderseite" Then strPalName = "*Front"
                If strPalName = "*Rückseite" Then strPalName = "*Back"
                If strPalName = "*Oben" Then strPalName = "*Top"
                If strPalName = "*Unten" Then strPalName = "*Bottom"
                If strPalName = "*Rechts" Then strPalName = "*Right"
                If strPalName = "*Links" Then strPalName = "*Left"
            End If
            For i As Integer = 0 To intAnzViewV
                If strPalName = arrDrawPalView(i) Then bolPalViewExist = True
            Next
            If Not (bolPalViewExist) Then
                MessageBox.Show("Palettenview: " & strPalName & "   existirt nicht!")
                Exit Sub
            End If
            Dim VarSheetNames As Object
            ' The first sheet takes the standard views. The second sheet, if present, is used for
            ' the BgBe layout and the sheet metal flat pattern. With one sheet only, strSheetVL
            ' keeps "-x-".
            VarSheetNames = IswDrawing.GetSheetNames
            '\ Activate the current sheet to make sure changes are going to the right sheet.
            Dim strSheetName As String
            Dim strSheetVL As String
            If UBound(VarSheetNames) < 0 Then
                MessageBox.Show("Drawing Dokument - kein Blatt!")
                Exit Sub
            End If
            strSheetName = VarSheetNames(0)
            strSheetVL = "-x-"
            If UBound(VarSheetNames) > 0 Then strSheetVL = VarSheetNames(1)
            '\ Die zweite Seite ist extra für Bergbeschreibung erstellt wann, muß später auf erste gehen
            If IswDrawing.ActivateSheet(strSheetName) = False Then
                MessageBox.Show("Drawing Dokument Blatt ist nicht aktiviert!" & vbCrLf _
                                & strSheetName)
                Exit Sub
            End If

            ' SetScale takes numerator and denominator, so index 1 sets 1:2. A failed call only
            ' shows a message, and work continues with the template's scale.
            If swSheet.SetScale(1, ScaleArrayDrw(intScIndex), True, True) = False Then MessageBox.Show("SetScale = False")
            lstNestSw.Items.Add("  intScIndex:     " & intScIndex)
            IswDrawing.EditRebuild()
            lstNestSw.Items.Add("  intScIndex:     " & intScIndex)
            ' ArrViews gets four slots: 0 for the palette view, 1 for the view to its right, 2 for
            ' the view below and 3 for the separately scaled view. The later resize pass reaches
            ' the views through these slots.
            ReDim Preserve ArrViews(3)
            ' The first view is dropped at the centre of the upper left quarter of the sheet, in
            ' sheet metres.
            Dim dblX As Double = dblSheetWidth / 4
            Dim dblY As Double = dblSheetHeight / 4 * 3
            Dim dblZ As Double = 0
            Dim Outline As Object
            Dim Pos As Object
            Dim dblPosX() As Double
            Dim dblPosY() As Double
            Dim dblViewWidth() As Double
            Dim dblViewHeight() As Double
            Dim bSelected As Boolean
            Dim myCenterMark As SolidWorks.Interop.sldworks.ICenterMark
            Dim myAnnotation As SolidWorks.Interop.sldworks.IAnnotation
            Dim drwView As SolidWorks.Interop.sldworks.IView = IswDrawing.DropDrawingViewFromPalette2(strPalName, dblX, dblY, dblZ)
            ArrViews(0) = drwView

            ' The first view follows the sheet scale, so the later SetScale calls resize it with
            ' the sheet.
            drwView.UseSheetScale = 1
            If bolBgLange = True Then drwView.Angle = dblRotateAng

            ' The position and size arrays have three entries because only the first three views
            ' take part in the layout arithmetic.
            ReDim dblPosX(2), dblPosY(2), dblViewWidth(2), dblViewHeight(2)

            ' GetOutline returns xmin, ymin, xmax and ymax on the sheet, so width and height are
            ' max minus min. Position is the view centre.
            Outline = drwView.GetOutline
            Pos = drwView.Position
            dblPosX(0) = Pos(0)
            dblPosY(0) = Pos(1)
            dblViewWidth(0) = Outline(2) - Outline(0)
            dblViewHeight(0) = Outline(3) - Outline(1)

            ' The first Select3 call, with bSelected False, replaces the selection. Later calls append,
            ' so EditDelete removes all of this view's center marks at once.
            bSelected = False
            myCenterMark = drwView.GetFirstCenterMark
            Do Until myCenterMark Is Nothing
                myAnnotation = myCenterMark.GetAnnotation()
                If myAnnotation.Select3(bSelected, SelData) Then bSelected = True
                myCenterMark = myCenterMark.GetNext
            Loop
            ' The center marks placed on drop are deleted in one step. Depending on
            ' strMittelKreuDelete, AutoInsertCenterMarks2 then puts marks back on the view.
            drawDoc.EditDelete()
            If strMittelKreuDelete = False Then Call drwView.AutoInsertCenterMarks2(1,
                                    0,
                                    False,
                                    False,
                                    False,
                                    0,
                                    0,
                                    False,
                                    False,
                                    0)
            ' CreateUnfoldedViewAt3 projects from the view that is selected. The first view's name
            ' is kept so it can be selected again before each later projection.
            Dim drwViewName As String = drwView.Name
            drawDoc.Extension.SelectByID2(drwViewName, "DRAWINGVIEW", 0, 0, 0, False, 0, Nothing, 0)

            dblX = dblSheetWidth / 4 * 3
            dblY = dblSheetHeight / 4 * 3
            ' Placing the projection to the right of the first view, at the same height, yields
            ' the side view. Its size and position go into index 1.
            drwView = IswDrawing.CreateUnfoldedViewAt3(dblX, dblY, dblZ, False)
            ArrViews(1) = drwView
            drwView.UseSheetScale = 1
            Outline = drwView.GetOutline
            Pos = drwView.Position
            dblPosX(1) = Pos(0)
            dblPosY(1) = Pos(1)
            dblViewWidth(1) = Outline(2) - Outline(0)
            dblViewHeight(1) = Outline(3) - Outline(1)
            bSelected = False
            myCenterMark = drwView.GetFirstCenterMark
            Do Until myCenterMark Is Nothing
                myAnnotation = myCenterMark.GetAnnotation()
                If myAnnotation.Select3(bSelected, SelData) Then bSelected = True
                myCenterMark = myCenterMark.GetNext
            Loop
            drawDoc.EditDelete()
            If strMittelKreuDelete = False Then Call drwView.AutoInsertCenterMarks2(1,
                                    0,
                                    False,
                                    False,
                                    False,
                                    0,
                                    0,
                                    False,
                                    False,
                                    0)

            ' The first view is activated and selected again so that the projection below derives
            ' from it and not from the side view just created.
            IswDrawing.ActivateView(drwViewName)
            drawDoc.Extension.SelectByID2(drwViewName, "DRAWINGVIEW", 0, 0, 0, False, 0, Nothing, 0)

            dblX = dblSheetWidth / 4
            dblY = dblSheetHeight / 4
            ' The projection at the centre of the lower left quarter, straight below the first
            ' view, yields the view in index 2.
            drwView = IswDrawing.CreateUnfoldedViewAt3(dblX, dblY, dblZ, False)
            ArrViews(2) = drwView
            drwView.UseSheetScale = 1
            Outline = drwView.GetOutline
            Pos = drwView.Position
            dblPosX(2) = Pos(0)
            dblPosY(2) = Pos(1)
            dblViewWidth(2) = Outline(2) - Outline(0)
            dblViewHeight(2) = Outline(3) - Outline(1)
            bSelected = False
            myCenterMark = drwView.GetFirstCenterMark
            Do Until myCenterMark Is Nothing
                myAnnotation = myCenterMark.GetAnnotation()
                If myAnnotation.Select3(bSelected, SelData) Then bSelected = True
                myCenterMark = myCenterMark.GetNext
            Loop
            drawDoc.EditDelete()
            If strMittelKreuDelete = False Then Call drwView.AutoInsertCenterMarks2(1,
                                    0,
                                    False,
                                    False,
                                    False,
                                    0,
                                    0,
                                    False,
                                    False,
                                    0)
            ' The selection is cleared here so that the reselection below starts from nothing but
            ' the first view.
            drawDoc.ClearSelection2(True)

            IswDrawing.ActivateView(drwViewName)
            drawDoc.Extension.SelectByID2(drwViewName, "DRAWINGVIEW", 0, 0, 0, False, 0, Nothing, 0)

            ' The fourth view is placed off the sheet, diagonal to the first view. It is then
            ' rescaled and moved to the lower right quarter below.
            dblX = dblSheetWidth / 4 - dblSheetWidth / 2
            dblY = dblSheetHeight / 4 * 3 + dblSheetWidth / 2
            drwView = IswDrawing.CreateUnfoldedViewAt3(dblX, dblY, dblZ, False)
            ArrViews(3) = drwView
            ' This view uses its own scale instead of the sheet's. It is set below to the next
            ' coarser entry. Example: sheet 1:2 gives this view 1/5.
            drwView.UseSheetScale = 0

            drawDoc.ClearSelection2(True)
            IswDrawing.EditRebuild()
            ' The view is rebuilt before its own scale is set. At sheet index 0 (1:1) it gets 1/2.
            drwView.ScaleDecimal = 1 / ScaleArrayDrw(intScIndex + 1)

            ' The fourth view is moved to the centre of the lower right quarter. It is not part of
            ' the gap arithmetic below and keeps this position.
            dblX = dblSheetWidth / 4 * 3
            dblY = dblSheetHeight / 4
            Dim Mp As Object
            Mp = New Double() {dblX, dblY}
            drwView.Position = Mp
            drwView.AlignWithView(0, Nothing)

            ' The fourth view is switched to hidden lines removed, then the whole drawing is
            ' zoomed to fit and rebuilt.
            drwView.SetDisplayMode4(False, swViewDisplayMode_e.swViewDisplayMode_HiddenLinesRemoved, True, True, True)
            drawDoc.ViewZoomtofit2()
            IswDrawing.EditRebuild()
            drawDoc.ClearSelection2(True)
            ' Sizes are converted to whole millimetres by Int, which rounds down. For example,
            ' 0.1505 m becomes 150.
            For i As Integer = 0 To 2
                dblPosX(i) = Int(dblPosX(i) * 1000)
                dblPosY(i) = Int(dblPosY(i) * 1000)
                dblViewWidth(i) = Int(dblViewWidth(i) * 1000)
                dblViewHeight(i) = Int(dblViewHeight(i) * 1000)
            Next

            ' The sheet size is now held in millimetres. gapWidth is the free width beside the
            ' first two views and gapHeight the free height beside the first and third.
            dblSheetWidth *= 1000
            dblSheetHeight *= 1000
            Dim gapWidth As Integer = dblSheetWidth - dblViewWidth(0) - dblViewWidth(1)
            Dim gapHeight As Integer = dblSheetHeight - dblViewHeight(0) - dblViewHeight(2)
            ' If a quarter-sheet margin plus the two views no longer fits in either direction, the
            ' sheet goes one entry coarser, at most to 1:200, so that the fourth view can stay one
            ' entry coarser still. The views are then measured again at the new scale.
            If dblSheetWidth / 4 + dblViewWidth(0) + dblViewWidth(1) > dblSheetWidth Or
            dblSheetHeight / 4 + dblViewHeight(0) + dblViewHeight(2) > dblSheetHeight Then
                If intScIndex < 7 Then intScIndex += 1
                If swSheet.SetScale(1, ScaleArrayDrw(intScIndex), True, True) = False Then MessageBox.Show("SetScale = False")
                lstNestSw.Items.Add("  intScIndex:     " & intScIndex)
                ' After the sheet scale changes, the fourth view is moved along to the entry after
                ' the new sheet index. The three outlines are then read again; the old positions
                ' are not reread.
                ArrViews(3).ScaleDecimal = 1 / ScaleArrayDrw(intScIndex + 1)
                IswDrawing.EditRebuild()
                ' Only widths and heights are refreshed because the positions are set anew below
                ' from these sizes and the gaps.
                For i As Integer = 0 To 2
                    Outline = ArrViews(i).GetOutline
                    dblViewWidth(i) = Int((Outline(2) - Outline(0)) * 1000)
                    dblViewHeight(i) = Int((Outline(3) - Outline(1)) * 1000)
                Next
                gapWidth = dblSheetWidth - dblViewWidth(0) - dblViewWidth(1)
                gapHeight = dblSheetHeight - dblViewHeight(0) - dblViewHeight(2)
            End If
            '\ Die erste ansicht soll in der oberen Linkbox der Seite----------------------------------------

            Mp = New Double() {((gapWidth / 4) + dblViewWidth(0) / 2) / 1000, ((gapHeight / 4 * 3) + dblViewHeight(2) + dblViewHeight(0) / 2) / 1000}
            ' Positions are view centres, converted back to metres. Horizontally a quarter of
            ' gapWidth goes left, half between the views and a quarter right. Vertically a quarter
            ' of gapHeight goes below the third view, half between the views and a quarter above.
            ' Example: sheet 420 mm, widths 150 and 100 give a gap of 170 and a first view centre
            ' at 117.5 mm.
            ArrViews(0).Position = Mp

            '\ 2te Ansicht soll gleich rechts von erste hin---------------------------------------

            Mp = New Double() {((gapWidth / 4 * 3) + dblViewWidth(0) + dblViewWidth(1) / 2) / 1000, ((gapHeight / 4 * 3) + dblViewHeight(2) + dblViewHeight(0) / 2) / 1000}
            ' Continuing the example, the second view centre is 127.5 + 150 + 50 = 327.5 mm. Its
            ' right edge at 377.5 mm leaves the same 42.5 mm margin as on the left.
            ArrViews(1).Position = Mp


            '\ Und jetz die dritte Ansicht.-----------------------------------------------------
            Mp = New Double() {((gapWidth / 4) + dblViewWidth(0) / 2) / 1000, ((gapHeight / 4) + dblViewHeight(2) / 2) / 1000}
            ' The third view shares the first view's x, so it stays directly below it, with its
            ' centre a quarter of gapHeight plus half its own height above the bottom edge.
            ArrViews(2).Position = Mp

            IswDrawing.EditRebuild()
            '\ Dann die andere Seite wann als 'BgBe' es Vorhanden----------------------------------------
            If strVorl = "BgBe" Then
                ' The second sheet is laid out only when the second sheet can be activated.
                ' Otherwise this part is skipped, and the first sheet is still activated again
                ' afterwards.
                If IswDrawing.ActivateSheet(strSheetVL) Then

                    ' GetSize reloads the width and height in metres, replacing the millimetre
                    ' values from the first sheet. The scale starts from the index the first sheet
                    ' ended with, which may already have been raised.
                    swSheet = IswDrawing.GetCurrentSheet
                    swSheet.GetSize(dblSheetWidth, dblSheetHeight)

                    dblX = dblSheetWidth / 4
                    dblY = dblSheetHeight / 4 * 3
                    If swSheet.SetScale(1, ScaleArrayDrw(intScIndex), True, True) = False Then MessageBox.Show("SetScale = False")
                    IswDrawing.EditRebuild()
                    lstNestSw.Items.Add("  intScIndex:     " & intScIndex)

                    ' From here the same drop, project, rescale and space sequence as on the first
                    ' sheet is run, writing into the same ArrViews slots and arrays.
                    drwView = IswDrawing.DropDrawingViewFromPalette2(strPalName, dblX, dblY, dblZ)
                    ArrViews(0) = drwView
                    Outline = drwView.GetOutline
                    Pos = drwView.Position
                    dblPosX(0) = Pos(0)
                    dblPosY(0) = Pos(1)
                    dblViewWidth(0) = Outline(2) - Outline(0)
                    dblViewHeight(0) = Outline(3) - Outline(1)

                    bSelected = False
                    myCenterMark = drwView.GetFirstCenterMark
                    Do Until myCenterMark Is Nothing
                        myAnnotation = myCenterMark.GetAnnotation()
                        If myAnnotation.Select3(bSelected, SelData) Then bSelected = True
                        myCenterMark = myCenterMark.GetNext
                    Loop
                    drawDoc.EditDelete()
                    If strMittelKreuDelete = False Then Call drwView.AutoInsertCenterMarks2(1,
                                         0,
                                         False,
                                         False,
                                         False,
                                         0,
                                         0,
                                         False,
                                         False,
                                         0)
                    drwViewName = drwView.Name
                    drawDoc.Extension.SelectByID2(drwViewName, "DRAWINGVIEW", 0, 0, 0, False, 0, Nothing, 0)

                    dblX = dblSheetWidth / 4 * 3
                    dblY = dblSheetHeight / 4 * 3
                    drwView = IswDrawing.CreateUnfoldedViewAt3(dblX, dblY, dblZ, False)
                    ArrViews(1) = drwView
                    drwView.UseSheetScale = 1
                    Outline = drwView.GetOutline
                    Pos = drwView.Position
                    dblPosX(1) = Pos(0)
                    dblPosY(1) = Pos(1)
                    dblViewWidth(1) = Outline(2) - Outline(0)
                    dblViewHeight(1) = Outline(3) - Outline(1)
                    bSelected = False
                    myCenterMark = drwView.GetFirstCenterMark
                    Do Until myCenterMark Is Nothing
                        myAnnotation = myCenterMark.GetAnnotation()
                        If myAnnotation.Select3(bSelected, SelData) Then bSelected = True
                        myCenterMark = myCenterMark.GetNext
                    Loop
                    drawDoc.EditDelete()
                    If strMittelKreuDelete = False Then Call drwView.AutoInsertCenterMarks2(1,
                                         0,
                                         False,
                                         False,
                                         False,
                                         0,
                                         0,
                                         False,
                                         False,
                                         0)
                    IswDrawing.ActivateView(drwViewName)
                    drawDoc.Extension.SelectByID2(drwViewName, "DRAWINGVIEW", 0, 0, 0, False, 0, Nothing, 0)

                    dblX = dblSheetWidth / 4
                    dblY = dblSheetHeight / 4
                    drwView = IswDrawing.CreateUnfoldedViewAt3(dblX, dblY, dblZ, False)
                    ArrViews(2) = drwView
                    drwView.UseSheetScale = 1
                    Outline = drwView.GetOutline
                    Pos = drwView.Position
                    dblPosX(2) = Pos(0)
                    dblPosY(2) = Pos(1)
                    dblViewWidth(2) = Outline(2) - Outline(0)
                    dblViewHeight(2) = Outline(3) - Outline(1)
                    bSelected = False
                    myCenterMark = drwView.GetFirstCenterMark
                    Do Until myCenterMark Is Nothing
                        myAnnotation = myCenterMark.GetAnnotation()
                        If myAnnotation.Select3(bSelected, SelData) Then bSelected = True
                        myCenterMark = myCenterMark.GetNext
                    Loop
                    drawDoc.EditDelete()
                    If strMittelKreuDelete = False Then Call drwView.AutoInsertCenterMarks2(1,
                                            0,
                                            False,
                                            False,
                                            False,
                                            0,
                                            0,
                                            False,
                                            False,
                                            0)

                    drawDoc.ClearSelection2(True)

                    IswDrawing.ActivateView(drwViewName)
                    drawDoc.Extension.SelectByID2(drwViewName, "DRAWINGVIEW", 0, 0, 0, False, 0, Nothing, 0)

                    dblX = dblSheetWidth / 4 - dblSheetWidth / 2
                    dblY = dblSheetHeight / 4 * 3 + dblSheetWidth / 2
                    drwView = IswDrawing.CreateUnfoldedViewAt3(dblX, dblY, dblZ, False)
                    ArrViews(3) = drwView
                    drwView.UseSheetScale = 0

                    drawDoc.ClearSelection2(True)
                    IswDrawing.EditRebuild()
                    drwView.ScaleDecimal = 1 / ScaleArrayDrw(intScIndex + 1)

                    dblX = dblSheetWidth / 4 * 3
                    dblY = dblSheetHeight / 4
                    Mp = New Double() {dblX, dblY}
                    drwView.Position = Mp
                    drwView.AlignWithView(0, Nothing)

                    drwView.SetDisplayMode4(False, swViewDisplayMode_e.swViewDisplayMode_HiddenLinesRemoved, True, True, True)
                    drawDoc.ViewZoomtofit2()
                    IswDrawing.EditRebuild()
                    drawDoc.ClearSelection2(True)
                    For i As Integer = 0 To 2
                        dblPosX(i) = Int(dblPosX(i) * 1000)
                        dblPosY(i) = Int(dblPosY(i) * 1000)
                        dblViewWidth(i) = Int(dblViewWidth(i) * 1000)
                        dblViewHeight(i) = Int(dblViewHeight(i) * 1000)
                    Next

                    dblSheetWidth *= 1000
                    dblSheetHeight *= 1000
                    gapWidth = dblSheetWidth - dblViewWidth(0) - dblViewWidth(1)
                    gapHeight = dblSheetHeight - dblViewHeight(0) - dblViewHeight(2)
                    If dblSheetWidth / 4 + dblViewWidth(0) + dblViewWidth(1) > dblSheetWidth Or
                    dblSheetHeight / 4 + dblViewHeight(0) + dblViewHeight(2) > dblSheetHeight Then
                        ' The index can rise once more here from the value the first sheet
                        ' reached. The limit of 7 keeps intScIndex + 1 inside the table.
                        If intScIndex < 7 Then intScIndex += 1
                        If swSheet.SetScale(1, ScaleArrayDrw(intScIndex), True, True) = False Then MessageBox.Show("SetScale = False")
                        lstNestSw.Items.Add("  intScIndex:     " & intScIndex)
                        ArrViews(3).ScaleDecimal = 1 / ScaleArrayDrw(intScIndex + 1)
                        IswDrawing.EditRebuild()
                        For i As Integer = 0 To 2
                            Outline = ArrViews(i).GetOutline
                            dblViewWidth(i) = Int((Outline(2) - Outline(0)) * 1000)
                            dblViewHeight(i) = Int((Outline(3) - Outline(1)) * 1000)
                        Next
                        gapWidth = dblSheetWidth - dblViewWidth(0) - dblViewWidth(1)
                        gapHeight = dblSheetHeight - dblViewHeight(0) - dblViewHeight(2)
                    End If
                    '\ Die erste ansicht soll in der oberen Linkbox der Seite----------------------------------------

                    Mp = New Double() {((gapWidth / 4) + dblViewWidth(0) / 2) / 1000, ((gapHeight / 4 * 3) + dblViewHeight(2) + dblViewHeight(0) / 2) / 1000}
                    ArrViews(0).Position = Mp

                    '\ 2te Ansicht soll gleich rechts von erste hin---------------------------------------

                    Mp = New Double() {((gapWidth / 4 * 3) + dblViewWidth(0) + dblViewWidth(1) / 2) / 1000, ((gapHeight / 4 * 3) + dblViewHeight(2) + dblViewHeight(0) / 2) / 1000}
                    ArrViews(1).Position = Mp


                    '\ Und jetz die dritte Ansicht.-----------------------------------------------------
                    Mp = New Double() {((gapWidth / 4) + dblViewWidth(0) / 2) / 1000, ((gapHeight / 4) + dblViewHeight(2) / 2) / 1000}
                    ArrViews(2).Position = Mp

                    IswDrawing.EditRebuild()

                End If
                ' The first sheet is made active again at the end of the BgBe branch, whether or
                ' not the second sheet was laid out.
                IswDrawing.ActivateSheet(strSheetName)
                IswDrawing.EditRebuild()
            End If

            Dim swConfMgr As ConfigurationManager
            swConfMgr = IswModel.ConfigurationManager
            Dim swConf As Configuration
            ' The active configuration's name is kept so the model can be returned to it after the
            ' configuration switches below.
            swConf = IswModel.IGetActiveConfiguration
            Dim swOriginalConfig As String
            swOriginalConfig = swConf.Name
            Dim ConfigNames() As String
            ConfigNames = IswModel.GetConfigurationNames

            '\ Die BoundingBox aus Blech sag als Blech und Bugsirt ausgurechnet, müssing aber nehme als Unfolded Blech
            '\ Jetzt wird BoundingBox aus UnfoldedKonfig bestitmmt.

            If strVorl = "BT" Then
                ' Configurations are shown in turn until the first one whose Type is 3. In that
                ' one, the first box feature in the tree is replaced by a new one and measured.
                ' Exit For stops after that configuration even when it has no box. If no
                ' configuration matches, the extents from the first box remain.
                Try
                    Dim BBoxFeatureDat As Object
                    For i As Integer = 0 To ConfigNames.GetUpperBound(0)
                        IswModel.ShowConfiguration2(ConfigNames(i))

                        swConf = IswModel.IGetActiveConfiguration
                        If swConf.Type = 3 Then
                            InitialFeature = IswModel.FirstFeature
                            If InitialFeature Is Nothing Then
                                lstNestSw.Items.Add("First Feature is nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!! ")
                                Exit Sub
                            End If
                            Do While (Not InitialFeature Is Nothing)
                                strFeatureType = InitialFeature.GetTypeName2
                                If strFeatureType = "BoundingBoxProfileFeat" Then

                                    BgBeAusFea = InitialFeature
                                    ' Any existing box sketch is deleted before a new box feature
                                    ' is created in this configuration. The new sketch is deleted
                                    ' again below once its size has been read.
                                    If IswModel.Extension.SelectByID2(BgBeAusFea.Name, "BBOXSKETCH", 0, 0, 0, False, 0, Nothing, 0) Then
                                        IswModel.EditDelete()
                                    End If

                                    BBoxFeatureDat = IswModel.FeatureManager.CreateDefinition(swFeatureNameID_e.swFmBoundingBox)
                                    BBoxFeatureDat.IncludeHiddenBodies = False
                                    BBoxFeatureDat.IncludeSurfaces = False
                                    BBoxFeatureDat.ReferenceFaceOrPlane = 1
                                    BgBeAusFea = IswModel.FeatureManager.CreateFeature(BBoxFeatureDat)

                                    varBoxFeatureArray = Nothing
                                    If BgBeAusFea.GetBox(varBoxFeatureArray) = False Then
                                        lstNestSw.Items.Add("BoxFeatureArray is nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!! ")
                                        lstNestSw.Items.Add("  ")
                                        Exit Sub
                                    End If

                                    ' As before, the sorted extents give the longest, middle and
                                    ' shortest side of the new box.
                                    Dim myDimensionArray(2) As Double
                                    myDimensionArray(0) = Math.Abs(varBoxFeatureArray(0) - varBoxFeatureArray(3))
                                    myDimensionArray(1) = Math.Abs(varBoxFeatureArray(1) - varBoxFeatureArray(4))
                                    myDimensionArray(2) = Math.Abs(varBoxFeatureArray(2) - varBoxFeatureArray(5))
                                    Array.Sort(myDimensionArray)
                                    '\ Sorts them ascending by default
                                    dblInhaltTeil = myDimensionArray(2)
                                    dblLR = myDimensionArray(1)
                                    dblLM = myDimensionArray(0)
                                    If IswModel.Extension.SelectByID2(BgBeAusFea.Name, "BBOXSKETCH", 0, 0, 0, False, 0, Nothing, 0) Then
                                        IswModel.EditDelete()
                                    End If
                                    Exit Do
                                End If
                                InitialFeature = InitialFeature.GetNextFeature
                            Loop
                            Exit For
                        End If

                    Next

                    '\ Zurück zur ursprünglichen Konfiguration
                    IswModel.ShowConfiguration2(swOriginalConfig)
                    ' The model is rebuilt in its original configuration before the drawing is
                    ' switched to the second sheet for the flat pattern.
                    IswModel.EditRebuild3()
                    IswDrawing.ActivateSheet(strSheetVL)

                    swSheet = IswDrawing.GetCurrentSheet
                    swSheet.GetSize(dblSheetWidth, dblSheetHeight)
                    ' The factor is the larger of longest over sheet width and middle over sheet
                    ' height. Example: 0.8 by 0.3 m on 0.42 by 0.297 m gives 1.905 and 1.01, so
                    ' 1.905 picks 1:2. If no entry among the first eight is larger, intScIndex
                    ' keeps its earlier value.
                    dblScaleDrw = dblInhaltTeil / dblSheetWidth
                    If dblLR / dblSheetHeight > dblInhaltTeil / dblSheetWidth Then dblScaleDrw = dblLR / dblSheetHeight
                    For i As Integer = 0 To 7
                        If ScaleArrayDrw(i) > dblScaleDrw Then
                            intScIndex = i
                            Exit For
                        End If
                    Next i
                    swSheet.SetScale(1, ScaleArrayDrw(intScIndex), True, True)
                    IswDrawing.EditRebuild()
                    lstNestSw.Items.Add("  intScIndex:     " & intScIndex)

                    '\ Ab hier arbeit mit der Blechzeichnung.die selbst create werden muß---------------------------------

                    filename = IswModel.GetPathName

                    ' The flat pattern is placed at the centre of the current sheet. Its position
                    ' and outline are logged in millimetres.
                    drwView = IswDrawing.CreateFlatPatternViewFromModelView3(IswModel.GetPathName, "", dblSheetWidth / 2, dblSheetHeight / 2, 0, False, True)
                    drwViewName = drwView.Name
                    Outline = drwView.GetOutline
                    Pos = drwView.Position
                    lstNestSw.Items.Add("  Pos = (" & Pos(0) * 1000 & ",      " & Pos(1) * 1000 & ") mm")
                    lstNestSw.Items.Add("  Min = (" & Outline(0) * 1000 & ",      " & Outline(1) * 1000 & ") mm")
                    lstNestSw.Items.Add("  Max = (" & Outline(2) * 1000 & ",      " & Outline(3) * 1000 & ") mm")
                    bolBgLange = False
                    ' A flat pattern taller than it is wide is selected and turned by 90 degrees
                    ' so that its long side runs horizontally. Example: an outline 0.2 wide and
                    ' 0.4 high is turned.
                    If (Outline(2) - Outline(0)) < (Outline(3) - Outline(1)) Then bolBgLange = True
                    If bolBgLange = True Then
                        If drawDoc.Extension.SelectByID2(drwViewName, "DRAWINGVIEW", 0, 0, 0, False, 0, Nothing, 0) Then
                            IswDrawing.DrawingViewRotate(Math.PI / 2)
                        End If
                    End If
                    IswDrawing.EditRebuild()
                    IswDrawing.ActivateView(drwViewName)
                    drwView.UseSheetScale = 1
                    ' Only the exact strings "False" and "True" change the bend notes. Any other
                    ' value leaves the view's default.
                    If strBigeBeHide = "False" Then drwView.ShowSheetMetalBendNotes = True
                    If strBigeBeHide = "True" Then drwView.ShowSheetMetalBendNotes = False

                    '\ Selektiere Rahmen und lege eine Bemaßung auf somit von gesetzte Position.

                    Dim RootDrawingComponent As DrawingComponent
                    ' The root component name and view name complete the selection path
                    ' "Line1@Rahmen2@component@view" used for the sketch lines.
                    RootDrawingComponent = drwView.RootDrawingComponent
                    Dim strComponentName As String
                    strComponentName = RootDrawingComponent.Name
                    Dim varPosition As Double()
                    varPosition = drwView.Position

                    ' The sheet metal flat pattern must contain a sketch "Rahmen2" with lines
                    ' Line1 and Line3. If a selection fails, linLine1 is Nothing, the next access
                    ' throws, and the Catch of this block shows the message.
                    bolSelect = drawDoc.Extension.SelectByID2("Line1@Rahmen2@" & strComponentName & "@" & drwViewName, "EXTSKETCHSEGMENT", 0, 0, 0, False, 0, Nothing, 0)
                    Dim swSelMgrD As SelectionMgr
                    swSelMgrD = drawDoc.SelectionManager
                    Dim linLine1 As ISketchLine
                    linLine1 = swSelMgrD.GetSelectedObject6(1, -1)
                    lstNestSw.Items.Add(" linLine1 Angle =   " & linLine1.Angle)
                    Dim splPoint1 As ISketchPoint
                    splPoint1 = linLine1.GetStartPoint2
                    Dim splPoint2 As ISketchPoint
                    splPoint2 = linLine1.GetEndPoint2
                    Dim doubX1 As Double
                    doubX1 = (splPoint1.X + splPoint2.X) / 2
                    Dim doubY1 As Double
                    doubY1 = (splPoint1.Y + splPoint2.Y) / 2
                    ' The line is selected again before AddDimension2, so the dimension applies to
                    ' that line. The text is placed at the view centre read before either
                    ' dimension was added.
                    bolSelect = drawDoc.Extension.SelectByID2("Line1@Rahmen2@" & strComponentName & "@" & drwViewName, "EXTSKETCHSEGMENT", 0, 0, 0, False, 0, Nothing, 0)
                    Dim myDisplayDimension As IDisplayDimension
                    myDisplayDimension = drawDoc.AddDimension2(varPosition(0), varPosition(1), 0)
                    myDisplayDimension.CenterText = True

                    ' The same steps for Line3 add the second dimension, starting at the same view
                    ' centre as the first.
                    bolSelect = drawDoc.Extension.SelectByID2("Line3@Rahmen2@" & strComponentName & "@" & drwViewName, "EXTSKETCHSEGMENT", 0, 0, 0, False, 0, Nothing, 0)

                    swSelMgrD = drawDoc.SelectionManager
                    linLine1 = swSelMgrD.GetSelectedObject6(1, -1)
                    lstNestSw.Items.Add(" linLine2 Angle =   " & linLine1.Angle)
                    splPoint1 = linLine1.GetStartPoint2
                    splPoint2 = linLine1.GetEndPoint2
                    doubX1 = (splPoint1.X + splPoint2.X) / 2
                    doubY1 = (splPoint1.Y + splPoint2.Y) / 2
                    bolSelect = drawDoc.Extension.SelectByID2("Line3@Rahmen2@" & strComponentName & "@" & drwViewName, "EXTSKETCHSEGMENT", 0, 0, 0, False, 0, Nothing, 0)

                    myDisplayDimension = drawDoc.AddDimension2(varPosition(0), varPosition(1), 0)
                    myDisplayDimension.CenterText = True

                    ' In the flat pattern view, center marks are only deleted here when the
                    ' setting is the string "True", and none are inserted again.
                    If strMittelKreuDelete = "True" Then
                        bSelected = False
                        myCenterMark = drwView.GetFirstCenterMark
                        Do Until myCenterMark Is Nothing
                            myAnnotation = myCenterMark.GetAnnotation()
                            If myAnnotation.Select3(bSelected, SelData) Then bSelected = True
                            myCenterMark = myCenterMark.GetNext
                        Loop
                        drawDoc.EditDelete()
                    End If
                Catch ex As Exception
                    ' A failure anywhere in the flat pattern steps only shows this message. The
                    ' run continues with zoom, rebuild and the box sketch handling.
                    MessageBox.Show("Zeichnung Erstellung - Blechteil: " & vbCrLf _
                                    & ex.Message)
                End Try

                drawDoc.ViewZoomtofit2()
                IswDrawing.EditRebuild()
                drawDoc.ClearSelection2(True)
            End If

            '\ Deleted BoundingBoxSketch from FeatureTreeBestücken so jeder Konfig Auch von Modell wird gelösche
            '\ Bzw. auf unterdrucken gesetzt.
            If strRahmenSketchDelete = "False" Then
                ' With "False", a further box feature is created in the original configuration.
                ' Its sketch is then unsuppressed and hidden in every other configuration whose
                ' Type is not 3.
                Dim BBoxFeatureData As Object
                BBoxFeatureData = IswModel.FeatureManager.CreateDefinition(swFeatureNameID_e.swFmBoundingBox)
                BBoxFeatureData.IncludeHiddenBodies = False
                BBoxFeatureData.IncludeSurfaces = False
                BBoxFeatureData.ReferenceFaceOrPlane = 1
                BgBeAusFea = IswModel.FeatureManager.CreateFeature(BBoxFeatureData)

                For i As Integer = 0 To ConfigNames.GetUpperBound(0)
                    ' The original configuration is skipped here. ShowConfiguration2 below
                    ' returns to it afterwards.
                    If ConfigNames(i) <> swOriginalConfig Then
                        ' Each configuration is shown and rebuilt before its box sketch is
                        ' selected, so the selection works on that configuration's tree.
                        IswModel.ShowConfiguration2(ConfigNames(i))

                        swConf = IswModel.IGetActiveConfiguration
                        IswModel.EditRebuild3()

                        ' Each action first selects the sketch by the feature name. If a selection
                        ' fails, only that action is skipped.
                        If Not (swConf.Type = 3) Then
                            ' ----Checken ob der BoundingSketchvorhanden ist----------------------------------

                            If IswModel.Extension.SelectByID2(BgBeAusFea.Name, "BBOXSKETCH", 0, 0, 0, False, 0, Nothing, 0) Then
                                IswModel.EditUnsuppress2()
                            End If
                            If IswModel.Extension.SelectByID2(BgBeAusFea.Name, "BBOXSKETCH", 0, 0, 0, False, 0, Nothing, 0) Then
                                IswModel.BlankSketch()
                            End If
                        End If
                    End If
                Next
            Else
                ' Any other value, including an empty setting, deletes the box sketch found or
                ' created at the start, in the active configuration only.
                If IswModel.Extension.SelectByID2(strSelFeaName, "BBOXSKETCH", 0, 0, 0, False, 0, Nothing, 0) Then
                    IswModel.EditDelete()
                End If
            End If
            ' The model returns to its original configuration and is rebuilt. The drawing itself
            ' is never saved by this method.
            IswModel.ShowConfiguration2(swOriginalConfig)
            IswModel.EditRebuild3()
            lstNestSw.Items.Add("--------------------------------------------------------------------")
            lstNestSw.Items.Add("Fertig!" & vbCrLf _
                  & "Zeichnung ist noch zu speichern!")
            lstNestSw.Items.Add("--------------------------------------------------------------------")
        Catch ex As Exception
            ' Any exception in the main block ends the run with this message. Features and the
            ' drawing created up to that point stay in place.
            MessageBox.Show("Zeichnung Erstellung " & vbCrLf _
                                & ex.Message)
        End Try
    End Sub


End Class

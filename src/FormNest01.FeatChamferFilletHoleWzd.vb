' Rebuilds chamfer, fillet and hole-wizard features of the model in IswModel into simpler forms
' and logs each step to lstNestSw. BolFeatChamferFillet works in two passes: the first (bolNeuFeat
' True) gathers the feature's edges and chamfer flip states, suppresses it, builds a copy and
' calls itself on that copy with bolNeuFeat False. The second pass keeps only straight edges whose
' rounded length equals dblBlechDicke and whose direction matches a reference vector in
' dblRefMateVect, and rewrites the feature to use just those. BolFeatHoleWzd first widens child
' hole-wizard features through ChildFeatDell. It then suppresses the hole or turns it into a blind
' drill or slot through BolBohrung or BolLangloch. Every edit follows the order AccessSelections,
' change, ModifyDefinition, rebuild, ReleaseSelectionAccess.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Math

Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when at least one edge of the feature failed the length or direction test and
    ''' the feature was then rewritten. The result of that rewrite becomes the return value.
    ''' strOneBendName must hold at least intOneBend + 1 names, and dblRefMateVect must have one
    ''' column per name, with the direction in rows 0 to 2.
    ''' </summary>
    Private Function BolFeatChamferFillet(ByVal feaChamferFillet As IFeature, ByVal dblRefMateVect(,) As Double, ByVal strOneBendName() As String,
                                        ByVal intOneBend As Integer, ByVal dblBlechDicke As Double, bolNeuFeat As Boolean, ByVal bolIsFliped() As Boolean) As Boolean
        BolFeatChamferFillet = False
        Dim intEdgeMatch As Integer = -1
        Dim intFacesFound As Integer = 0
        Dim swModel As Object = IswModel
        Dim swSelMgr As ISelectionMgr = IswModel.SelectionManager
        Dim swSelData As SelectData = swSelMgr.CreateSelectData
        Dim swChFe As IChamferFeatureData2
        Dim swFilFe As ISimpleFilletFeatureData2
        Dim swFilSp As ISimpleFilletFeatureData2
        Dim vEdges As Object = Nothing
        Dim swEdge As Edge
        Dim lngEdgeCnt As Integer
        Dim lngLoopCount As Integer
        Dim lngFaceCnt As Integer
        Dim bolSelect As Boolean
        Dim iEdgi As Integer
        Dim ii As Integer
        ' Starts at -1 so that the first edge gathered lands at index 0 of vChild and bolIsFliped.
        Dim lngFeaCnt As Integer = -1
        Dim vLoops() As Object = Nothing
        Dim vFaces() As Object = Nothing
        Dim swFace As IFace2
        Dim swLoop As [Loop]
        Dim vChild As Object = Nothing
        Dim vChildItem As Object
        Dim varEdges() As Object
        Dim bolSetModDef As Boolean
        Dim feaNameOriginal As String = feaChamferFillet.Name

        Dim bolIsFlipedFilSplit() As Boolean = Nothing

        lstNestSw.Items.Add("Feature Name: " & feaNameOriginal)

        ' Only "Chamfer" and "Fillet" fill vChild; any other type name leaves vChild Nothing, so
        ' the second pass finds nothing to test.
        Select Case feaChamferFillet.GetTypeName2
            ' Chamfer
            Case "Chamfer"
                swChFe = feaChamferFillet.GetDefinition
                swChFe.AccessSelections(IswModel, Nothing)
                vEdges = swChFe.Edges
                lngEdgeCnt = swChFe.GetEdgeCount
                vLoops = swChFe.Loops
                lngLoopCount = swChFe.LoopCount
                lngFaceCnt = swChFe.GetFaceCount
                vFaces = swChFe.Faces
                lstNestSw.Items.Add("Edge Anzahl : " & lngEdgeCnt)
                lstNestSw.Items.Add("Loop Anzahl : " & lngLoopCount)
                lstNestSw.Items.Add("Face Anzahl : " & lngFaceCnt)
                lstNestSw.Items.Add("---")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                'ChamferEdge
                For iEdgi = 0 To lngEdgeCnt - 1
                    lngFeaCnt = lngFeaCnt + 1
                    ReDim Preserve vChild(lngFeaCnt)
                    ' Grows bolIsFliped only on the first pass, so its indices stay in step with
                    ' vChild and the recursive pass keeps the flip states it is given. Direct edges
                    ' keep the default False.
                    If bolNeuFeat = True Then ReDim Preserve bolIsFliped(lngFeaCnt)
                    vChild(lngFeaCnt) = vEdges(iEdgi)
                    swEdge = vEdges(iEdgi)
                Next
                lstNestSw.Items.Add("---")
                'ChamferFace
                For iEdgi = 0 To lngFaceCnt - 1
                    swFace = vFaces(iEdgi)
                    varEdges = swFace.GetEdges
                    For ii = 0 To varEdges.GetUpperBound(0)
                        lngFeaCnt = lngFeaCnt + 1
                        ReDim Preserve vChild(lngFeaCnt)
                        If bolNeuFeat = True Then ReDim Preserve bolIsFliped(lngFeaCnt)
                        vChild(lngFeaCnt) = varEdges(ii)
                        swEdge = varEdges(ii)
                        If bolNeuFeat = True Then bolIsFliped(lngFeaCnt) = swChFe.GetIsFlipped(swEdge)

                    Next
                Next
                lstNestSw.Items.Add("---")

                'ChamferLoop
                For iEdgi = 0 To lngLoopCount - 1
                    swLoop = vLoops(iEdgi)
                    varEdges = swLoop.GetEdges()
                    For ii = 0 To varEdges.GetUpperBound(0)
                        lngFeaCnt = lngFeaCnt + 1
                        ReDim Preserve vChild(lngFeaCnt)
                        If bolNeuFeat = True Then ReDim Preserve bolIsFliped(lngFeaCnt)
                        vChild(lngFeaCnt) = varEdges(ii)
                        swEdge = varEdges(ii)
                        If bolNeuFeat = True Then bolIsFliped(lngFeaCnt) = swChFe.GetIsFlipped(swEdge)
                        lstNestSw.Items.Add("    Fliped           = " & bolIsFliped(lngFeaCnt))
                    Next
                Next
                lstNestSw.Items.Add("---")
                lstNestSw.Items.Add("Edge Insgesamt Anzahl : " & lngEdgeCnt)

                lstNestSw.Items.Add("---")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

            ' Fillet
            Case "Fillet"
                swFilFe = feaChamferFillet.GetDefinition
                swFilFe.AccessSelections(IswModel, Nothing)
                vEdges = swFilFe.Edges
                lngEdgeCnt = swFilFe.GetEdgeCount
                lngLoopCount = swFilFe.GetLoopCount
                vLoops = swFilFe.Loops
                lngFaceCnt = swFilFe.GetFaceCount(0)
                vFaces = swFilFe.GetFaces(0)
                swFilSp = swFilFe

                'FilletEdge
                lngEdgeCnt = lngEdgeCnt - 1
                For iEdgi = 0 To lngEdgeCnt
                    ReDim Preserve vChild(iEdgi)
                    vChild(iEdgi) = vEdges(iEdgi)
                Next iEdgi

                'FilletFace
                For iEdgi = 0 To lngFaceCnt - 1
                    swFace = vFaces(iEdgi)
                    varEdges = swFace.GetEdges
                    For ii = 0 To varEdges.GetUpperBound(0)
                        lngEdgeCnt = lngEdgeCnt + 1
                        ReDim Preserve vChild(lngEdgeCnt)
                        vChild(lngEdgeCnt) = varEdges(ii)
                    Next ii
                Next iEdgi
                ' A fillet has no flip state: bolIsFliped stays False, in step with vChild.
                ReDim Preserve bolIsFliped(lngEdgeCnt)

        End Select

        ' vEdgeLi collects the edges that pass both tests in the second pass; feaWertArr holds the
        ' rounded direction of the edge being tested.
        Dim vEdgeLi() As Edge = Nothing
        Dim feaWertArr(2) As Double
        ' First pass: the feature is not changed here, only copied, so the return value stays
        ' False here. The copy is filtered by the recursive call.
        If bolNeuFeat = True Then
            BolFeatChamferFillet = False
            ' The original is suppressed before the copy is created, so only the copy shapes the
            ' model from here on.
            feaChamferFillet.SetSuppression2(swFeatureSuppressionAction_e.swSuppressFeature, swInConfigurationOpts_e.swThisConfiguration, Nothing)
            If IsNothing(vEdges) = False Then
                Dim oEntity As Entity
                oEntity = vEdges(0)
                ' The first entity is selected with Append False, which replaces any earlier
                ' selection; the later ones are appended. bolSelect records that a fresh selection
                ' has begun, so the loops and faces below append instead of replacing it.
                If oEntity.Select4(False, swSelData) = True Then bolSelect = True
                For iEdgi = 1 To vEdges.GetUpperBound(0)
                    oEntity = vEdges(iEdgi)
                    oEntity.Select4(True, swSelData)
                Next iEdgi
            End If
            If lngLoopCount > 0 Then
                Dim oEntity As Entity
                oEntity = vLoops(0)
                If bolSelect = True Then
                    oEntity.Select4(True, swSelData)
                Else
                    If oEntity.Select4(False, swSelData) = True Then bolSelect = True
                End If
                For iEdgi = 1 To vLoops.GetUpperBound(0)
                    oEntity = vLoops(iEdgi)
                    oEntity.Select4(True, swSelData)
                Next iEdgi
            End If
            If lngFaceCnt > 0 Then
                Dim oEntity As Entity
                oEntity = vFaces(0)
                If bolSelect = True Then
                    oEntity.Select4(True, swSelData)
                Else
                    oEntity.Select4(False, swSelData)
                End If
                For iEdgi = 1 To vFaces.GetUpperBound(0)
                    oEntity = vFaces(iEdgi)
                    oEntity.Select4(True, swSelData)
                Next iEdgi
            End If

            ' Lesen
            ' A chamfer is copied as a new chamfer that takes the original's definition, a fillet as a
            ' new fillet made from its own definition.
            Dim feaCopy As IFeature = If(IsNothing(swFilFe), IswModel.FeatureManager.InsertFeatureChamfer(0, 0, 0.001, 0.5, 0, 0, 0, 0), IswModel.FeatureManager.CreateFeature(swFilFe))
            ' The copy takes the definition and the name of the original plus " LKT". It is then
            ' filtered by the second pass, which reuses the flip states gathered here. The
            ' recursive call's return value is not used.
            If Not IsNothing(feaCopy) Then
                feaCopy.ModifyDefinition(swChFe, swModel, Nothing)
                feaCopy.Name = feaChamferFillet.Name & " LKT"

                BolFeatChamferFillet(feaCopy, dblRefMateVect, strOneBendName, intOneBend, dblBlechDicke, False, bolIsFliped)
            End If

        Else
            ' Second pass: each gathered edge is tested. intFacesFound counts edges visited, so
            ' intFacesFound - 1 is the edge's index in vChild and in bolIsFliped.
            If IsNothing(vChild) = False Then


                For Each vChildItem In vChild
                    intFacesFound = intFacesFound + 1
                    Dim bolEdgeOrient As Boolean = False
                    Dim intFeatMatch As Integer = -1

                    swEdge = vChildItem

                    Dim swCurve As Curve = swEdge.GetCurve

                    ' Only straight edges are tested; curved ones are dropped at once and mark the
                    ' feature for rewriting.
                    If swCurve.IsLine = True Then
                        Dim objV As Object
                        Dim objF As Object
                        ' The start vertex must touch at least three faces, since indices 0 to 2
                        ' are read. The largest of those three by area decides which bend entry
                        ' the edge belongs to.
                        objV = swEdge.GetStartVertex
                        Dim swVertex As IVertex = objV
                        objF = swVertex.GetAdjacentFaces
                        Dim faceModel As Face2
                        Dim face As Face2
                        'AdjacentFaces
                        face = objF(0)
                        faceModel = objF(1)
                        If faceModel.GetArea > face.GetArea Then face = objF(1)
                        faceModel = objF(2)
                        If faceModel.GetArea > face.GetArea Then face = objF(2)
                        'AdjacentFace Search Bend
                        For iEdgi = 0 To intOneBend
                            If FeatName(face, strOneBendName(iEdgi)) = True Then
                                intFeatMatch = iEdgi
                                Exit For
                            End If
                        Next

                        Dim dblEdgeLeng As Double
                        Dim lngEdgeLengRo As Long

                        Dim dblParmStartOption As Double
                        Dim dblParEndOption As Double
                        Dim bolParaStartClos As Boolean
                        Dim bolParEndPeri As Boolean
                        swCurve.GetEndParams(dblParmStartOption, dblParEndOption, bolParaStartClos, bolParEndPeri)

                        'Edge länge
                        dblEdgeLeng = swCurve.GetLength3(dblParmStartOption, dblParEndOption)
                        ' Rounds the length to five decimals, so small numeric noise still
                        ' compares equal. For example, 0.0019999999 becomes CLng(199.99999) = 200,
                        ' which is 0.002. CLng rounds half to even.
                        lngEdgeLengRo = CLng(dblEdgeLeng * 100000)
                        dblEdgeLeng = lngEdgeLengRo / 100000
                        ' Elements 3 to 5 of LineParams are the line's direction; each is rounded
                        ' to five decimals like the length.
                        Dim varC As Object = swCurve.LineParams
                        Dim lngBuffer As Long
                        'Richtung Vektor
                        lngBuffer = varC(3) * 100000
                        feaWertArr(0) = lngBuffer / 100000
                        lngBuffer = varC(4) * 100000
                        feaWertArr(1) = lngBuffer / 100000
                        lngBuffer = varC(5) * 100000
                        feaWertArr(2) = lngBuffer / 100000
                        If intFeatMatch >= 0 Then
                            ' An edge running along the reference vector counts as oriented. The
                            ' next line also accepts the exact opposite: for a reference (0, 1,
                            ' 0), a direction (0, -1, 0) passes, because -1 * 0 is -0 and compares
                            ' equal to 0.
                            If dblRefMateVect(0, intFeatMatch) = feaWertArr(0) And dblRefMateVect(1, intFeatMatch) = feaWertArr(1) And dblRefMateVect(2, intFeatMatch) = feaWertArr(2) Then bolEdgeOrient = True

                            ' Gegengleih Vector
                            If bolEdgeOrient = False Then If dblRefMateVect(0, intFeatMatch) = -1 * feaWertArr(0) And dblRefMateVect(1, intFeatMatch) = -1 * feaWertArr(1) And dblRefMateVect(2, intFeatMatch) = -1 * feaWertArr(2) Then bolEdgeOrient = True
                        End If
                        ' Both tests must pass for the edge to be kept. It then keeps the flip
                        ' state gathered for its position in the first pass.
                        If dblEdgeLeng = dblBlechDicke And bolEdgeOrient = True Then
                            intEdgeMatch = intEdgeMatch + 1
                            ReDim Preserve vEdgeLi(intEdgeMatch)
                            ReDim Preserve bolIsFlipedFilSplit(intEdgeMatch)
                            bolIsFlipedFilSplit(intEdgeMatch) = bolIsFliped(intFacesFound - 1)


                            vEdgeLi(intEdgeMatch) = swEdge
                        Else
                            ' Any rejected edge sets the return to True, which triggers the
                            ' rewrite below. If every edge passes, the feature is left as it is
                            ' and False is returned.
                            BolFeatChamferFillet = True
                        End If
                    Else
                        BolFeatChamferFillet = True
                    End If
                Next vChildItem

            End If
        End If

        ' Runs only when the second pass rejected at least one edge.
        If BolFeatChamferFillet = True Then
            Select Case feaChamferFillet.GetTypeName2()
                Case "Chamfer"
                    ' With no edge left, the chamfer is suppressed. Otherwise its edge list is
                    ' replaced by the kept edges, each with its stored flip state. Faces and loops
                    ' are cleared so only those edges remain, and the result of IModifyDefinition2
                    ' is returned.
                    If IsNothing(vEdgeLi) = True Then
                        feaChamferFillet.SetSuppression2(swFeatureSuppressionAction_e.swSuppressFeature, swInConfigurationOpts_e.swThisConfiguration, Nothing)
                    Else

                        swChFe.AccessSelections(IswModel, Nothing)
                        swChFe.Edges = vEdgeLi
                        For iEdgi = 0 To vEdgeLi.GetUpperBound(0)
                            swEdge = vEdgeLi(iEdgi)
                            swChFe.SetIsFlipped(swEdge, bolIsFlipedFilSplit(iEdgi))
                            lstNestSw.Items.Add("    Fliped           = " & bolIsFlipedFilSplit(iEdgi))
                        Next iEdgi
                        swChFe.ISetFaces(0, Nothing)
                        swChFe.ISetLoops(0, Nothing)
                        BolFeatChamferFillet = feaChamferFillet.IModifyDefinition2(swChFe, swModel, Nothing)

                        swChFe.ReleaseSelectionAccess()

                    End If

                    ' Moves the rollback bar to the end after either chamfer outcome.
                    IswModel.FeatureManager.EditRollback(swMoveRollbackBarTo_e.swMoveRollbackBarToEnd, "")

                ' fillet
                Case "Fillet"
                    ' With no kept edge, the fillet is not changed and True is returned.
                    If IsNothing(vEdgeLi) = True Then
                        bolSetModDef = True
                    Else

                        ' Edits the original fillet and moves the freeze bar to it. It then
                        ' suppresses the fillet, selects the kept edges and builds a new fillet
                        ' from the definition, with faces and loops cleared.
                        feaChamferFillet.ModifyDefinition(swFilFe, swModel, Nothing)
                        IswModel.FeatureManager.EditFreeze2(swMoveFreezeBarTo_e.swMoveFreezeBarToFeature, feaNameOriginal, False, False)
                        bolSetModDef = True

                        feaChamferFillet.SetSuppression2(swFeatureSuppressionAction_e.swSuppressFeature, swInConfigurationOpts_e.swThisConfiguration, Nothing)
                        Dim oEntity As Entity
                        oEntity = vEdgeLi(0)
                        oEntity.Select4(False, swSelData)
                        Dim feaTempFil As Feature

                        For iEdgi = 1 To vEdgeLi.GetUpperBound(0)
                            oEntity = vEdgeLi(iEdgi)
                            oEntity.Select4(True, swSelData)
                        Next iEdgi


                        swFilFe.SetFaces(0, Nothing)
                        swFilFe.Loops = Nothing
                        feaChamferFillet.SetSuppression2(swFeatureSuppressionAction_e.swSuppressFeature, swInConfigurationOpts_e.swThisConfiguration, Nothing)
                        feaTempFil = IswModel.FeatureManager.CreateFeature(swFilFe)
                        ' Reset before the new fillet is checked, so failing to create it returns
                        ' False.
                        BolFeatChamferFillet = False
                        If IsNothing(feaTempFil) = False Then
                            ' The kept edges are set and applied twice: once through the earlier
                            ' definition object, and once through the definition re-read from the
                            ' new feature. The last ModifyDefinition decides the return value. The
                            ' new fillet is named like the original plus " LKT".
                            swFilSp.Edges = vEdgeLi
                            swFilSp.SetFaces(0, Nothing)
                            feaTempFil.ModifyDefinition(swFilSp, swModel, Nothing)

                            swFilSp = feaTempFil.GetDefinition
                            swFilSp.AccessSelections(IswModel, Nothing)
                            swFilSp.Edges = vEdgeLi
                            swFilSp.SetFaces(0, Nothing)
                            BolFeatChamferFillet = feaTempFil.ModifyDefinition(swFilSp, swModel, Nothing)
                            feaTempFil.Name = feaChamferFillet.Name & " LKT"

                            swFilSp.ReleaseSelectionAccess()
                        End If


                    End If

            End Select
        End If
        ' The selection access opened above is released on every path.
        If IsNothing(swChFe) = False Then swChFe.ReleaseSelectionAccess()
        If IsNothing(swFilFe) = False Then swFilFe.ReleaseSelectionAccess()
        ' Rebuilds the whole model after every pass, so each recursion level rebuilds once.
        IswModel.ForceRebuild3(True)
        Return (BolFeatChamferFillet)
    End Function

    'Tap, Wizard Bohrung
    Private Function BolFeatHoleWzd(ByVal feaFeat As IFeature, ByVal swWizHole As IWizardHoleFeatureData2, ByVal dblBlechDicke As Double, ByVal strWizHole As String) As Boolean
        Dim strFeatNam As String

        BolFeatHoleWzd = False
        strFeatNam = feaFeat.Name

        If strWizHole = "True" Then

        End If
        Dim intChildCount As Integer
        intChildCount = feaFeat.IGetChildCount()
        ' EndConditon Surface=4, ThroughAll=3, Distance=0
        Dim intHoleEndCon As Integer
        intHoleEndCon = swWizHole.EndCondition

        Dim dblHoleDiam As Double
        Dim dblHoleDepth As Double
        ' Child features are widened first, using the largest of the hole's three diameter values.
        ' For example, with HoleDiameter 0.005 and TapDrillDiameter 0.0066, 0.0066 is passed on.
        If intChildCount > 0 Then
            Dim dblVorDia As Double = swWizHole.HoleDiameter
            Dim StrDiaTyp As String = "HoleDiameter"
            If swWizHole.TapDrillDiameter > dblVorDia Then
                dblVorDia = swWizHole.TapDrillDiameter
                StrDiaTyp = "TapDrillDiameter"
            End If
            If swWizHole.ThruTapDrillDiameter > dblVorDia Then
                dblVorDia = swWizHole.ThruTapDrillDiameter
                StrDiaTyp = "ThruTapDrillDiameter "
            End If
            ChildFeatDell(feaFeat, dblVorDia)

        End If

        ' Each case picks its own diameter and depth pair. With end condition 4, a depth below
        ' dblBlechDicke is raised to it. For example, with a thickness of 0.003, a depth of 0.002
        ' under end condition 4 becomes 0.003 and is rewritten. Under end condition 0 it stays
        ' 0.002 and the feature is suppressed.
        Select Case swWizHole.Type
            'Blind holes
            Case 10, 11, 12, 13, 22, 23, 24, 43

                dblHoleDiam = swWizHole.HoleDiameter
                dblHoleDepth = swWizHole.HoleDepth

                If intHoleEndCon = 4 And dblHoleDepth < dblBlechDicke Then dblHoleDepth = dblBlechDicke

                If dblHoleDepth >= dblBlechDicke Then
                    ' Type 22 is the type BolBohrung writes, so a hole already of that type is
                    ' left as it is.
                    If swWizHole.Type = 22 Then
                    Else
                        If BolBohrung(dblHoleDiam, dblHoleDepth, swWizHole, feaFeat) = True Then BolFeatHoleWzd = True
                    End If
                Else
                    If feaFeat.SetSuppression2(swFeatureSuppressionAction_e.swSuppressFeature, swInConfigurationOpts_e.swThisConfiguration, Nothing) = True Then BolFeatHoleWzd = True
                End If

                ' Tap hole
            Case 31, 32, 46, 47
                dblHoleDiam = swWizHole.TapDrillDiameter
                dblHoleDepth = swWizHole.TapDrillDepth

                If intHoleEndCon = 4 And dblHoleDepth < dblBlechDicke Then dblHoleDepth = dblBlechDicke

                If dblHoleDepth >= dblBlechDicke Then
                    If BolBohrung(dblHoleDiam, dblHoleDepth, swWizHole, feaFeat) = True Then BolFeatHoleWzd = True
                Else
                    If feaFeat.SetSuppression2(swFeatureSuppressionAction_e.swSuppressFeature, swInConfigurationOpts_e.swThisConfiguration, Nothing) = True Then BolFeatHoleWzd = True
                End If

            ' Through hole
            Case 14, 15, 16, 17, 18, 19, 20, 21, 25, 26, 27, 28, 29, 30, 44, 45
                dblHoleDiam = swWizHole.ThruHoleDiameter
                dblHoleDepth = swWizHole.ThruHoleDepth

                If intHoleEndCon = 4 And dblHoleDepth < dblBlechDicke Then dblHoleDepth = dblBlechDicke
                ' Type 25 is rewritten only with end condition 4 or 3; any other end condition
                ' leaves it unchanged and returns False.
                If swWizHole.Type = 25 Then
                    If intHoleEndCon = 4 Or intHoleEndCon = 3 Then
                        If BolBohrung(dblHoleDiam, dblHoleDepth, swWizHole, feaFeat) = True Then BolFeatHoleWzd = True
                    End If
                Else
                    If BolBohrung(dblHoleDiam, dblHoleDepth, swWizHole, feaFeat) = True Then BolFeatHoleWzd = True
                End If

            'Through hole Tapped
            Case 48, 49, 50, 51, 52, 53, 54, 55, 56
                dblHoleDiam = swWizHole.ThruTapDrillDiameter
                dblHoleDepth = swWizHole.ThruTapDrillDepth

                If intHoleEndCon = 4 And dblHoleDepth < dblBlechDicke Then dblHoleDepth = dblBlechDicke

                If BolBohrung(dblHoleDiam, dblHoleDepth, swWizHole, feaFeat) = True Then BolFeatHoleWzd = True

            Case 57, 58, 59, 60, 69, 70, 71, 78
                dblHoleDiam = swWizHole.HoleDiameter
                dblHoleDepth = swWizHole.HoleDepth

                If intHoleEndCon = 4 And dblHoleDepth < dblBlechDicke Then dblHoleDepth = dblBlechDicke

                If dblHoleDepth >= dblBlechDicke Then
                    ' Type 69 is the type BolLangloch writes, so a slot already of that type is
                    ' left as it is.
                    If swWizHole.Type = 69 Then
                    Else
                        If BolLangloch(dblHoleDiam, dblHoleDepth, swWizHole, feaFeat) = True Then BolFeatHoleWzd = True
                    End If
                Else
                    If feaFeat.SetSuppression2(swFeatureSuppressionAction_e.swSuppressFeature, swInConfigurationOpts_e.swThisConfiguration, Nothing) = True Then BolFeatHoleWzd = True
                End If

            ' Through Slot
            Case 61, 62, 63, 64, 65, 66, 67, 68, 72, 73, 74, 75, 76, 77, 79, 90

                dblHoleDiam = swWizHole.ThruHoleDiameter
                dblHoleDepth = swWizHole.ThruHoleDepth

                If intHoleEndCon = 4 And dblHoleDepth < dblBlechDicke Then dblHoleDepth = dblBlechDicke

                ' Type 72 is rewritten only with end condition 4 or 3, as with type 25 above.
                If swWizHole.Type = 72 Then
                    If intHoleEndCon = 4 Or intHoleEndCon = 3 Then
                        If BolLangloch(dblHoleDiam, dblHoleDepth, swWizHole, feaFeat) = True Then BolFeatHoleWzd = True
                    End If
                Else
                    If BolLangloch(dblHoleDiam, dblHoleDepth, swWizHole, feaFeat) = True Then BolFeatHoleWzd = True
                End If

        End Select

        IswModel.EditRebuild3()
        Return (BolFeatHoleWzd)
    End Function
    ''' <summary>
    ''' For each child of type "HoleWzd", deletes all relations in the sketch that holds its first
    ''' sketch point. It then raises the child's largest diameter value to dblFeatDiaA if it is
    ''' smaller. For example, a child with HoleDiameter 0.005 under a parent value of 0.0066 gets
    ''' HoleDiameter 0.0066. Only the value found largest is changed.
    ''' </summary>
    Private Sub ChildFeatDell(ByVal swFeatA As IFeature, ByVal dblFeatDiaA As Double)
        Dim strDiaName As String
        Dim intChildCount As Integer = swFeatA.IGetChildCount()

        Dim varChildFeature As Object = swFeatA.GetChildren
        Dim varChildItem As Object
        Dim swChildFeature As [Feature]
        Dim i As Integer

        For i = 0 To intChildCount - 1
            swChildFeature = varChildFeature(i)
        Next

        If IsNothing(varChildFeature) = False Then
            For Each varChildItem In varChildFeature
                swChildFeature = varChildItem
                ' Children of other types are skipped; each hole-wizard child must have at least
                ' one sketch point.
                If swChildFeature.GetTypeName2 = "HoleWzd" Then
                    Dim swWizCh As IWizardHoleFeatureData2 = swChildFeature.GetDefinition
                    Dim varSketchPoint() As Object = swWizCh.GetSketchPoints
                    Dim swSkPoint As ISketchPoint = varSketchPoint(0)
                    Dim swPoiSk As ISketch = swSkPoint.GetSketch
                    Dim swSkRelMgr As ISketchRelationManager = swPoiSk.RelationManager
                    If IsNothing(swSkRelMgr) = False Then
                        swSkRelMgr.DeleteAllRelations()
                    End If

                    Dim swWizard As IWizardHoleFeatureData2 = swChildFeature.GetDefinition

                    strDiaName = "HoleDiameter"
                    Dim dblVorDia As Double = swWizard.HoleDiameter

                    If swWizard.TapDrillDiameter > dblVorDia Then

                        dblVorDia = swWizard.TapDrillDiameter
                        strDiaName = "TapDrillDiameter"
                    End If
                    If swWizard.ThruTapDrillDiameter > dblVorDia Then
                        dblVorDia = swWizard.ThruTapDrillDiameter
                        strDiaName = "ThruTapDrillDiameter"
                    End If

                    If dblVorDia < dblFeatDiaA Then

                        swWizard.AccessSelections(IswModel, Nothing)


                        If strDiaName = "HoleDiameter" Then
                            swWizard.HoleDiameter = dblFeatDiaA * 1.0
                        End If

                        If strDiaName = "TapDrillDiameter" Then
                            swWizard.TapDrillDiameter = dblFeatDiaA * 1.0
                        End If
                        If strDiaName = "ThruTapDrillDiameter" Then
                            swWizard.ThruTapDrillDiameter = dblFeatDiaA * 1.0
                        End If

                        swChildFeature.ModifyDefinition(swWizard, IswModel, Nothing)
                        IswModel.EditRebuild3()
                        swChildFeature.ReleaseSelectionAccess()

                    End If

                    ' The definition is applied and the model rebuilt for every hole-wizard child,
                    ' whether or not a diameter changed.
                    swChildFeature.ModifyDefinition(swWizard, IswModel, Nothing)
                    IswModel.EditRebuild3()
                    swChildFeature.ReleaseSelectionAccess()

                End If

            Next

        End If


    End Sub
    ''' <summary>
    ''' Rewrites the hole as type 69 with a blind end condition, the same drill angle as BolBohrung,
    ''' and the given depth and diameter. It returns ModifyDefinition's result. The values logged
    ''' afterwards are read back from the definition object after its selections were released.
    ''' </summary>
    Private Function BolLangloch(ByVal dblDia As Double, ByVal dblLng As Double, ByVal swWizHole As IWizardHoleFeatureData2, ByVal feaFeat As IFeature) As Boolean
        swWizHole.AccessSelections(IswModel, Nothing)
        swWizHole.Type = 69
        swWizHole.EndCondition = swEndConditions_e.swEndCondBlind
        swWizHole.DrillAngle = 2.0594885477777778
        swWizHole.HoleDepth = dblLng
        swWizHole.HoleDiameter = dblDia
        Dim Bol As Boolean = feaFeat.ModifyDefinition(swWizHole, IswModel, Nothing)
        lstNestSw.Items.Add("ModifyDefinition = " & Bol)
        IswModel.EditRebuild3()
        swWizHole.ReleaseSelectionAccess()
        lstNestSw.Items.Add("  swWizHole.Type             = " & swWizHole.Type)
        lstNestSw.Items.Add("  swWizHole.HoleDepth        = " & swWizHole.HoleDepth)
        lstNestSw.Items.Add("  swWizHole.HoleDiameter     = " & swWizHole.HoleDiameter)
        lstNestSw.Items.Add("Langloch Updated =  " & Bol)
        Return (Bol)
    End Function
    ''' <summary>
    ''' Rewrites the hole as type 22, blind, with the given diameter and depth. Selections are
    ''' opened before the edits and released only after ModifyDefinition and the rebuild. The return
    ''' value is the success reported by ModifyDefinition.
    ''' </summary>
    Private Function BolBohrung(ByVal dblDia As Double, ByVal dblLng As Double, ByVal swWizHole As IWizardHoleFeatureData2, ByVal feaFeat As IFeature) As Boolean
        swWizHole.AccessSelections(IswModel, Nothing)

        swWizHole.Type = 22
        swWizHole.EndCondition = swEndConditions_e.swEndCondBlind
        swWizHole.DrillAngle = 2.0594885477777778 ' (118°)
        swWizHole.HoleDiameter = dblDia
        swWizHole.HoleDepth = dblLng

        Dim bol As Boolean = feaFeat.ModifyDefinition(swWizHole, IswModel, Nothing)
        IswModel.EditRebuild3()
        swWizHole.ReleaseSelectionAccess()
        lstNestSw.Items.Add("  swWizHole.Type             = " & swWizHole.Type)
        lstNestSw.Items.Add("  swWizHole.HoleDiameter     = " & swWizHole.HoleDiameter)
        lstNestSw.Items.Add("  swWizHole.HoleDepth        = " & swWizHole.HoleDepth)
        lstNestSw.Items.Add("Bohrung updated = " & bol)

        Return (bol)
    End Function
    ''' <summary>
    ''' Returns False when Dir finds no matching file. Otherwise it resets the attributes to normal,
    ''' so a read-only file can also be deleted, deletes it and returns True. An exception from
    ''' DeleteFile is passed on to the caller.
    ''' </summary>
    Private Shared Function KillFile(ByVal StrFilePath As String) As Boolean
        KillFile = False
        If Dir(StrFilePath, vbNormal) = "" Then
        Else
            SetAttr(StrFilePath, vbNormal)
            My.Computer.FileSystem.DeleteFile(StrFilePath)

            KillFile = True
        End If
    End Function

End Class

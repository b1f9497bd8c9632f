' Reads the open SolidWorks document through the interop API and writes what it finds to the
' lstNestSw list box. TraverseDrawing walks a drawing's feature tree and lists features, view
' components and nested sub-features. ModDocArtAuto classifies a part or assembly by its
' sheet-metal features and writes the type and thickness as properties for each configuration,
' using property names read from tblMakroKetteCommandEnum. GetBereich stores the current selection
' in objSelObj and lngSelectedType, then fills ArrViews and strBlatt with the views chosen by
' strBereichPub. These arrays are class fields that each GetBereich call erases first, so they
' only ever hold the latest call's result.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by GetBereich in step with lngSelectedType, so index k of both arrays describes
    ''' selection k+1. After Erase, or with an empty selection, it is Nothing.
    ''' </summary>
    Private objSelObj As Object()


    ''' <summary>
    ''' The outer loop follows GetNextFeature through the top-level features and the inner loop
    ''' follows GetNextSubFeature through their sub-features. Nested sub-features are listed only
    ''' below sub-features whose type name is exactly "AbsoluteView".
    ''' </summary>
    Private Sub TraverseDrawing(ByVal IswDraw As IDrawingDoc)

        Dim IswDrawingModel As IModelDoc2
        Dim IswFeature As IFeature
        Dim IswSubFeature As IFeature
        Dim IswSubSubSubFeature As IFeature
        Dim IswSubSubFeature As IFeature

        Dim IswModExt As IModelDocExtension
        Dim Iswselectmgr As ISelectionMgr
        Dim Iswselectdata As ISelectData
        Dim IswView As IView
        Dim BoolStatus As Boolean
        Dim swRootDrawComp As DrawingComponent
        Dim swDrawingComp As DrawingComponent

        Dim swComp As Component2
        Dim varChildComp As Object
        Dim Vstate As Integer
        Dim Iswdoc As ModelDoc2
        Dim LineThickness As Double


        'Tranverse Drawing document to get the component and its sub-components.
        'And list out all its properties


        IswDrawingModel = CType(IswDraw, IModelDoc2)
        IswFeature = CType(IswDrawingModel.FirstFeature(), IFeature)

        Do While Not IsNothing(IswFeature)

            lstNestSw.Items.Add("Feature Name: " & IswFeature.Name & "   Feat Typ: " & IswFeature.GetTypeName2)
            lstNestSw.Items.Add("")
            ' Moving SelectedIndex to the last item scrolls the list box to the newest entry.
            ' Every listing block below ends this way.
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

            IswSubFeature = CType(IswFeature.GetFirstSubFeature(), IFeature)

            Do While Not IsNothing(IswSubFeature)

                If IswSubFeature.GetTypeName2 = "AbsoluteView XXXXX" Then

                    IswModExt = IswDrawingModel.Extension
                    Iswselectmgr = IswDrawingModel.SelectionManager
                    Iswselectdata = Iswselectmgr.CreateSelectData


                    BoolStatus = IswDrawing.ActivateView(IswSubFeature.Name)
                    ' Append is False, so this selection replaces any earlier one. That is why
                    ' GetSelectedObject6(1, -1) on the next line returns this view.
                    BoolStatus = IswModExt.SelectByID2(IswSubFeature.Name, "DRAWINGVIEW", 0, 3, 0, False, 0, Nothing, 0)

                    IswView = CType(Iswselectmgr.GetSelectedObject6(1, -1), IView)
                    ' A view's component tree starts at RootDrawingComponent. Its Component can be
                    ' Nothing, which the check below covers.
                    swRootDrawComp = IswView.RootDrawingComponent
                    lstNestSw.Items.Add("      swRootDrawComp                            = " & swRootDrawComp.Name)
                    lstNestSw.Items.Add("     ChildernCount                     = " & swRootDrawComp.GetChildrenCount())

                    swDrawingComp = swRootDrawComp
                    swDrawingComp.GetType()
                    swComp = swDrawingComp.Component

                    If Not IsNothing(swComp) Then

                        lstNestSw.Items.Add("  swRootDrawComp    Component  ReferencedDisplayState2                          = " & swComp.ReferencedDisplayState2)
                        lstNestSw.Items.Add("   swRootDrawComp   Component       GetPathName                     = " & swComp.GetPathName)
                        lstNestSw.Items.Add("   swRootDrawComp   Configuration                        = " & swComp.ReferencedConfiguration)

                    End If

                    varChildComp = swRootDrawComp.GetChildren()
                    ' Runs from 0 to GetChildrenCount - 1, matching the array from GetChildren.
                    ' With no children the loop body is skipped.
                    For i As Integer = 0 To swRootDrawComp.GetChildrenCount - 1

                        swDrawingComp = varChildComp(i)
                        ' Select(True, ...) appends the child to the selection, and the returned
                        ' Boolean is what gets listed.
                        lstNestSw.Items.Add(" Drawing component selected = " & CStr(swDrawingComp.Select(True, Nothing)))
                        swComp = swDrawingComp.Component


                        If Not IsNothing(swComp) Then

                            ' GetModelDoc2 can return Nothing, for example when the referenced
                            ' model is not loaded. The check further down guards the file line.
                            Iswdoc = CType(swComp.GetModelDoc2(), ModelDoc2)
                            lstNestSw.Items.Add("      Component                            = " & swComp.Name2)
                            lstNestSw.Items.Add("      Component  ReferencedDisplayState2                          = " & swComp.ReferencedDisplayState2)
                            lstNestSw.Items.Add("      Component       GetPathName                     = " & swComp.GetPathName)
                            lstNestSw.Items.Add("      Configuration                        = " & swComp.ReferencedConfiguration)
                            ' UseDocumentDefaults is switched off before it is read back, so the
                            ' listed value reflects this assignment.
                            swDrawingComp.UseDocumentDefaults = False
                            lstNestSw.Items.Add("      Default component line font in use   = " & CStr(swDrawingComp.UseDocumentDefaults))
                            lstNestSw.Items.Add("        Line weight style and thickness for visible edges = " & CStr(Vstate) & ", " & CStr((LineThickness * 1000)) & " mm")

                            If Not IsNothing(Iswdoc) Then
                                lstNestSw.Items.Add("      File                                 = " & Iswdoc.GetPathName)
                                lstNestSw.Items.Add(" ")
                            End If

                        End If

                    Next i


                End If


                ' The innermost loop runs before the SubSubFeature line is added. Each sub-sub
                ' feature's own children therefore appear above it in the list.
                If IswSubFeature.GetTypeName2 = "AbsoluteView" Then

                    IswSubSubFeature = CType(IswSubFeature.GetFirstSubFeature(), IFeature)

                    lstNestSw.Items.Add("       SubFeature Name: " & IswSubFeature.Name & "   SubFeat Typ: " & IswSubFeature.GetTypeName2)
                    lstNestSw.Items.Add("")
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                    Do While Not IsNothing(IswSubSubFeature)

                        IswSubSubSubFeature = CType(IswSubSubFeature.GetFirstSubFeature(), IFeature)

                        Do While Not IsNothing(IswSubSubSubFeature)

                            lstNestSw.Items.Add("                       SubSubSubFeature Name: " & IswSubSubSubFeature.Name & "   SubSubSubFeat Typ: " & IswSubSubSubFeature.GetTypeName2)
                            lstNestSw.Items.Add("")
                            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                            IswSubSubSubFeature = CType(IswSubSubSubFeature.GetNextSubFeature(), IFeature)
                        Loop

                        lstNestSw.Items.Add("               SubSubFeature Name: " & IswSubSubFeature.Name & "   SubSubFeat Typ: " & IswSubSubFeature.GetTypeName2)
                        lstNestSw.Items.Add("")
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                        IswSubSubFeature = CType(IswSubSubFeature.GetNextSubFeature(), IFeature)

                    Loop
                End If

                IswSubFeature = CType(IswSubFeature.GetNextSubFeature(), IFeature)

            Loop

            IswFeature = CType(IswFeature.GetNextFeature(), IFeature)

        Loop

    End Sub

    ''' <summary>
    ''' MaccCommName selects rows of tblMakroKetteCommandEnum that supply property names. Drawings
    ''' are rejected straight after ActivatedDoc, so only parts and assemblies reach the feature
    ''' scan.
    ''' </summary>
    Private Sub ModDocArtAuto(ByVal MaccCommName As String)
        ActivatedDoc(lstNestSw)
        If ActDocTyp = swDocumentTypes_e.swDocDRAWING Then MessageBox.Show("Nicht für SLDDRW !!!") : Exit Sub

        Dim swRootCompFeat As IFeature
        Dim swRootCompFeatSub As IFeature
        Dim swBaseFlangeFeatData As IBaseFlangeFeatureData
        Dim dblBlechDicke As Double = 0.0
        Dim lngAnz As Long

        Dim strDocArt As String = "-x-"
        Dim strBAsketch_LabKab As String

        Dim arrEnumGetComm As Array
        Dim arrEnumGetMaßWertComm As Array
        Dim arrEnumGetBoolComm As Array
        Dim arrConfigNames() As String
        Dim intConfigAnz As Integer
        Dim z As Integer


        swRootCompFeat = IswModel.FirstFeature()
        Do While Not IsNothing(swRootCompFeat)

            ' The dblBlechDicke = 0 test means only the first SMBaseFlange sets the type and
            ' thickness. A later base flange is ignored.
            If swRootCompFeat.GetTypeName2 = "SMBaseFlange" And dblBlechDicke = 0.0 Then
                strDocArt = "LT"
                strBAsketch_LabKab = swRootCompFeat.Name
                swBaseFlangeFeatData = swRootCompFeat.IGetDefinition()
                dblBlechDicke = swBaseFlangeFeatData.Thickness
                ' Thickness is in metres. Converting thickness × 1,000,000 to Long rounds it to
                ' whole micrometres. For example, 0.0015000000002 becomes 1500 and then 0.0015
                ' again on the next line.
                lngAnz = (dblBlechDicke * 1000000)
                dblBlechDicke = lngAnz / 1000000
            End If

            If swRootCompFeat.GetTypeName2 = "SMBaseFlange" Or swRootCompFeat.GetTypeName2 = "EdgeFlange" Or swRootCompFeat.GetTypeName2 = "FlattenBends" Or swRootCompFeat.GetTypeName2 = "ProcessBends" Then

                swRootCompFeatSub = swRootCompFeat.GetFirstSubFeature


                Do While Not IsNothing(swRootCompFeatSub)

                    If swRootCompFeatSub.GetTypeName2 = "SketchBend" Or swRootCompFeatSub.GetTypeName2 = "OneBend" Then strDocArt = "LKT"

                    swRootCompFeatSub = swRootCompFeatSub.GetNextSubFeature
                Loop

            End If

            swRootCompFeat = swRootCompFeat.GetNextFeature
        Loop

        Dim strEnum As String

        ' The three calls read the Enum, EnumWert and EnumBool columns of the rows matching
        ' MaccCommName. Below, only the EnumWert array is read: index 0 for the type property, and
        ' index 1 only for LT or LKT.
        arrEnumGetComm = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "Enum", "MaccComm", MaccCommName, "-x-", "-x-", "ID") 'fill array with all in tabelle with sub data
        arrEnumGetMaßWertComm = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumWert", "MaccComm", MaccCommName, "-x-", "-x-", "ID") 'fill array with all in tabelle with sub data
        arrEnumGetBoolComm = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumBool", "MaccComm", MaccCommName, "-x-", "-x-", "ID") 'fill array with all in tabelle with sub data


        Select Case ActDocTyp

            ' The range covers the part and assembly document types.
            Case swDocumentTypes_e.swDocPART To swDocumentTypes_e.swDocASSEMBLY
                arrConfigNames = IswModel.GetConfigurationNames
                ' intConfigAnz ends as the number of configurations, which is also the upper bound
                ' once one empty name is appended. With two configurations it is 2, and the
                ' loop below runs for indexes 0, 1 and 2, the last with an empty name.
                intConfigAnz = arrConfigNames.GetUpperBound(0) + 1
                ' The appended empty name gives the loop at 228 one more pass besides one per
                ' configuration.
                ReDim Preserve arrConfigNames(intConfigAnz)
                arrConfigNames(intConfigAnz) = ""
            Case swDocumentTypes_e.swDocDRAWING
                ReDim Preserve arrConfigNames(0)
                arrConfigNames(0) = ""
            Case Else
                MessageBox.Show("Dokument Typ unbekant !!!")

        End Select


        For z = 0 To intConfigAnz
            ' The document type string is written for each name in arrConfigNames, the empty name
            ' included.
            strEnum = EigAdd3(arrEnumGetMaßWertComm(0), 30, strDocArt, 0, arrConfigNames(z))


            If strDocArt = "LT" Or strDocArt = "LKT" Then 'wenn es LT oder LKT ist dann macht auch eine Eigenschaft für die Dicke ohne Pr+ Kz-
                ' The value is written in millimetres. A thickness of 0.0015 m becomes 1.5.
                strEnum = EigAdd3(arrEnumGetMaßWertComm(1), 30, dblBlechDicke * 1000, 0, arrConfigNames(z))
            End If
        Next z


        lstNestSw.Items.Add("******************* ModDocArtAuto ********************************* ")
        lstNestSw.Items.Add("Modell Dokument Art  = " & strDocArt)
        lstNestSw.Items.Add("dblBlechDicke = " & CStr(dblBlechDicke))
        lstNestSw.Items.Add("******************* ModDocArtAuto ********************************* ")
        lstNestSw.Items.Add("")
        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
    End Sub

    ''' <summary>
    ''' IswModel is treated as a drawing. If it is not one, the cast at 258 throws and the Catch
    ''' lists the message. BOM features in the selection are reported first, then the whole
    ''' selection is saved. "Ansicht" keeps the selected drawing views, "Blatt" the visible views of
    ''' the current sheet, and "Dokument" the visible views of every sheet. Any other value of
    ''' strBereichPub leaves ArrViews and strBlatt erased.
    ''' </summary>
    Private Sub GetBereich()

        Try


            Dim IswSheet As ISheet
            Dim IswView As IView
            Dim swSelMgr As ISelectionMgr
            Dim swSelType As Long
            Dim swBomFeature As BomFeature
            Dim lngIndex As Integer = -1

            IswDrawing = CType(IswModel, IDrawingDoc)
            IswSheet = CObj(IswModel).GetCurrentSheet
            strBlattAkt = IswSheet.GetName
            IswView = CObj(IswModel).ActiveDrawingView
            swSelMgr = IswModel.SelectionManager
            ' SolidWorks selection indexes start at 1, and mark -1 counts selections of any mark,
            ' hence the loops from 1 to lngCountAll.
            Dim lngCountAll As Integer = swSelMgr.GetSelectedObjectCount2(-1)

            For n = 1 To lngCountAll
                swSelType = swSelMgr.GetSelectedObjectType3(n, -1)
                If swSelType = swSelectType_e.swSelBOMFEATURES Then

                    swBomFeature = swSelMgr.GetSelectedObject(n)
                    ' With several BOM features selected, strBomName keeps the last one's name.
                    strBomName = swBomFeature.Name
                    lstNestSw.Items.Add("BomFeature Selected:   " & strBomName)

                End If

            Next n


            ' Erase sets the shared arrays to Nothing, so no views or selections from an earlier
            ' call remain.
            Erase ArrViews
            Erase strBlatt
            Erase objSelObj
            Erase lngSelectedType
            Dim lngAnz As Integer = -1

            For n = 1 To lngCountAll
                lngAnz += 1
                ' Both arrays grow by one on each pass, keeping equal lengths. Three selected
                ' objects give indexes 0 to 2.
                ReDim Preserve objSelObj(lngAnz), lngSelectedType(lngAnz)
                objSelObj(lngAnz) = CObj(swSelMgr.GetSelectedObject6(n, -1))
                lngSelectedType(lngAnz) = CType(swSelMgr.GetSelectedObjectType3(n, -1), Long)

            Next n


            Select Case strBereichPub
                Case "Ansicht"


                    ' With nothing selected, the Ansicht mode stops with all four arrays Nothing.
                    If lngCountAll = 0 Then
                        Erase ArrViews
                        Erase strBlatt
                        Erase objSelObj
                        Erase lngSelectedType
                        lstNestSw.Items.Add("-----------------------------Kein Object selected!-----------------------")
                        Exit Sub
                    End If


                    For n = 1 To lngCountAll
                        swSelType = swSelMgr.GetSelectedObjectType3(n, -1)
                        ' Only drawing-view selections are kept, and lngIndex numbers them without
                        ' gaps. Each gets the current sheet's name, the sheet read at 259.
                        If swSelType = swSelectType_e.swSelDRAWINGVIEWS Then


                            lngIndex += 1
                            ReDim Preserve ArrViews(lngIndex), strBlatt(lngIndex)

                            ArrViews(lngIndex) = swSelMgr.GetSelectedObject6(n, -1)
                            strBlatt(lngIndex) = IswSheet.GetName
                        End If


                    Next n


                Case "Blatt"

                    If IsNothing(IswSheet) Then
                        MessageBox.Show("Kein Blatt selected!!!")
                        ' Restores the default cursor before leaving on this path.
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    Dim DummyViews
                    DummyViews = IswSheet.GetViews() 'Array aller Ansichten

                    If IsNothing(DummyViews) Then Exit Sub 'Wenn ein aktives Blatt ohne Ansicht vorliegt

                    Dim IndexSichtbar As Integer = -1
                    For Each objVarView In DummyViews
                        IswView = CType(objVarView, IView)


                        ' Hidden views are skipped. IndexSichtbar grows only for visible ones, so
                        ' ArrViews stays dense.
                        If IswView.GetVisible Then
                            IndexSichtbar += 1
                            ReDim Preserve ArrViews(IndexSichtbar), strBlatt(IndexSichtbar)
                            ArrViews(IndexSichtbar) = IswView
                            strBlatt(IndexSichtbar) = IswSheet.GetName
                            lstNestSw.Items.Add("     ViewName:   " & IswView.Name)

                        End If


                    Next


                Case "Dokument"

                    'Alle Sheets Loopen....
                    Dim varSheetName
                    Dim Index As Integer = -1
                    varSheetName = IswDrawing.GetSheetNames
                    For i As Integer = 0 To UBound(varSheetName)

                        ' Each sheet is activated in turn, so the last sheet in GetSheetNames
                        ' remains active afterwards.
                        IswDrawing.ActivateSheet(CStr(varSheetName(i)))
                        IswSheet = CType(IswDrawing.Item(CStr(varSheetName(i))), ISheet) 'Akt. Blatt
                        Dim DummyViews
                        DummyViews = IswSheet.GetViews() 'Array aller Ansichten
                        If Not IsNothing(DummyViews) Then

                            For Each objVarView In DummyViews
                                IswView = CType(objVarView, IView)


                                If IswView.GetVisible Then
                                    ' Index carries on across sheets. If sheet one has two visible
                                    ' views and sheet two has one, indexes 0 and 1 get sheet one's
                                    ' name and index 2 gets sheet two's.
                                    Index += 1
                                    ReDim Preserve ArrViews(Index), strBlatt(Index)
                                    ArrViews(Index) = IswView
                                    strBlatt(Index) = IswSheet.GetName
                                    lstNestSw.Items.Add("   IActView.Type: --- " & IswView.Name)

                                End If
                            Next

                        End If

                    Next


            End Select


        Catch ex As Exception
            ' Errors are only listed, and the arrays keep whatever was filled before the
            ' exception.
            lstNestSw.Items.Add("GetBereich: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)

        End Try

    End Sub

End Class

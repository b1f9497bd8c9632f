' Prepares the active sheet-metal part for export: it reads settings from parallel name and value
' arrays, checks the open document, adds a non-active derived configuration whose name ends in
' "LKT", and hands the part's hole wizard, fillet and chamfer features to BolFeatHoleWzd and
' BolFeatChamferFillet. Data moves through three passes over the feature tree. The first checks
' that a base flange exists. The second collects flange names, the sheet thickness and the normals
' of the reference planes that flange sketches sit on. The third sorts the features to be
' processed. After processing, a copy is saved as "<name>_Part.SLDPRT" in the output folder and a
' document is reopened. All of this works through the form's shared IswModel, swApp and lstNestSw,
' which is also the progress log. FeatName is a separate helper that tests whether a face borders
' faces of a named feature.
Imports System.Runtime.InteropServices
Imports System.IO
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands

Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ArrEnumName and ArrEnumWert are read as parallel arrays: the value at index i belongs to the
    ''' setting named at index i, so ArrEnumWert must be at least as long as ArrEnumName. Any check
    ''' that fails shows a message or adds a list entry and leaves the method before the part is
    ''' changed.
    ''' </summary>
    Private Sub BlechStepSave(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        'Einstellungen aus der Tabele
        'Export Ordner
        'Export Unterordner
        'Log File (open file after finish)
        'Neues Teil öffnen

        Dim strFolderPath = My.Application.Info.DirectoryPath

        ' "-x-" marks a setting that was not found. The read-only check treats any value other
        ' than "False" as "required", so a missing setting also demands a read-only document.
        Dim strBolSolidWorksReadOnlyOption As String = "-x-"
        Dim strLogFileOrdner As String = "-x-"
        Dim strLogFileUnterordner As String = "-x-"
        Dim strLogFileLogOpen As String = "-x-"
        Dim strLogFileStepErstellen As String = "-x-"
        Dim strLogFileNewTeilOpen As String = "-x-"
        Dim strBolWizardHoleFeatureData As String = "False"


        Dim bolBuffer As Boolean

        Dim intModelType As Integer
        Dim intCount As Integer
        ' Names are matched exactly, and if a name appears twice the later value wins.
        For intCount = 0 To ArrEnumName.GetUpperBound(0)
            If ArrEnumName(intCount) = "Dokument muss schreibgeschützt sein" Then strBolSolidWorksReadOnlyOption = ArrEnumWert(intCount)
            If ArrEnumName(intCount) = "Export Ordner" Then strLogFileOrdner = ArrEnumWert(intCount)
            If ArrEnumName(intCount) = "Export Unterordner" Then strLogFileUnterordner = ArrEnumWert(intCount)
            If ArrEnumName(intCount) = "Log File Open" Then strLogFileLogOpen = ArrEnumWert(intCount)
            If ArrEnumName(intCount) = "STEP erstellen" Then strLogFileStepErstellen = ArrEnumWert(intCount)
            If ArrEnumName(intCount) = "Neues Teil öffnen" Then strLogFileNewTeilOpen = ArrEnumWert(intCount)
            If ArrEnumName(intCount) = "WizardHoleFeatureData in Log File" Then strBolWizardHoleFeatureData = ArrEnumWert(intCount)
            If ArrEnumName(intCount) = "WizardHoleFeatureData in Log File" Then strBolWizardHoleFeatureData = ArrEnumWert(intCount)
        Next


        ' ActiveDoc gives Nothing when no document is open, which is caught here.
        IswModel = swApp.ActiveDoc
        If IsNothing(IswModel) Then
            MessageBox.Show("Kein Teil geöffnet!!")
            Exit Sub
        End If


        'Read-Only-------------------------------------
        If strBolSolidWorksReadOnlyOption <> "False" Then
            ' With the option active, the method stops unless the document was opened read-only.
            If IswModel.IsOpenedReadOnly = False Then
                MessageBox.Show("Option schreibgeschütz = True")
                Exit Sub
            End If
        End If


        'Teil -----------------------------------------
        intModelType = IswModel.GetType

        ' Assemblies and drawings are refused because everything below uses part features and
        ' PartDoc.
        If intModelType <> swDocumentTypes_e.swDocPART Then
            MessageBox.Show("Nur für Teile!")
            Exit Sub
        End If

        ' The copy and log names are made from the part's file name, so an unsaved part is refused
        ' before anything is changed.
        If IswModel.GetPathName = "" Then
            lstNestSw.Items.Add("Teil ist nicht gespeichert!")
            Exit Sub
        End If


        'LogFileOrdner---------------------------------

        Dim strNestOrdner() As String
        Dim strNestOrdnerName As String
        ' "Dokument Ordner" rebuilds the part's folder by joining every path piece except the
        ' last. For example, "C:\Teile\A\Blech.SLDPRT" splits into 4 pieces, and pieces 0 to 2
        ' join to "C:\Teile\A".
        If strLogFileOrdner = "Dokument Ordner" Then
            strNestOrdner = Split(IswModel.GetPathName, "\")
            strNestOrdnerName = strNestOrdner(0)
            For intNestOrdner = 1 To strNestOrdner.GetUpperBound(0) - 1
                strNestOrdnerName = strNestOrdnerName & "\" & strNestOrdner(intNestOrdner)
            Next
            strLogFileOrdner = strNestOrdnerName
        End If

        ' "Makro Ordner" uses the application's own directory instead.
        If strLogFileOrdner = "Makro Ordner" Then
            strLogFileOrdner = strFolderPath
        End If

        ' "0~0" means that no subfolder is added.
        If strLogFileUnterordner <> "0~0" Then
            strLogFileOrdner = strLogFileOrdner & "\" & strLogFileUnterordner
        End If

        ' Directory.CreateDirectory also creates any missing parent folders.
        If Directory.Exists(strLogFileOrdner) = False Then
            Directory.CreateDirectory(strLogFileOrdner)
        End If
        ' The trailing backslash lets file names be appended directly later on. It is added only
        ' when the folder exists.
        If Directory.Exists(strLogFileOrdner) Then
            strLogFileOrdner = strLogFileOrdner & "\"
        End If


        'Konfiguration Standard ---------------------------------------
        Dim swConfMgr As IConfigurationManager = IswModel.ConfigurationManager
        Dim swConf As IConfiguration = swConfMgr.ActiveConfiguration
        Dim strTeilKonfName As String = swConf.Name
        Dim intKonfType As Integer = swConf.Type

        ' Only the configuration type 0 is accepted, as the existing comment notes; derived and
        ' other types stop here.
        If intKonfType <> 0 Then                     '0 = Standart Konfiguration, 
            MessageBox.Show("Nur für Konfiguration Typ = 0 (Standard)   Konfiguration Typ=" & intKonfType)
            Exit Sub
        End If

        'Neue Derived Konfiguration  ---------------------------------------

        Dim strTeilKonfNameEnd As String = Strings.Right(strTeilKonfName, 3)

        ' Strings.Right takes the last 3 characters, so "Blech1LKT" gives "LKT". A derived
        ' configuration with that ending is refused.
        If strTeilKonfNameEnd = "LKT" And swConf.IsDerived = True Then
            MessageBox.Show("Unsugelassene Kombination: Konfigurationsname endet mit LKT und Derived Konfiguration")
            Exit Sub
        End If

        Dim strNestKonfName As String = swConf.Name
        ' The new configuration is named after the active one plus "LKT", has the active
        ' configuration as its parent and is not activated, so the active configuration stays
        ' current.
        Dim swNestConf As IConfiguration = swConfMgr.AddConfiguration(strNestKonfName & "LKT", "", "", swConfigurationOptions2_e.swConfigOption_DontActivate, swConf.Name, "Nur für Laser- Kantteile")

        ' AddConfiguration gives Nothing when it cannot create the configuration. The message
        ' assumes that the name already exists.
        If IsNothing(swNestConf) Then
            MessageBox.Show("Derived Configurations is nothing. Gibt es schon Derived Konfiguration mit LKT am Ende?")
            Exit Sub
        End If

        ' intFlangeCount and intFlangesMax hold the last used index of their arrays, so -1 means
        ' "empty". The arrays are declared with one slot and overwritten from index 0.
        Dim dblBlechDicke As Double = 0
        Dim strFlangeName(0) As String
        Dim intFlangeCount As Integer = -1
        Dim intFlangesMax As Integer = -1
        Dim lngRefEntityTyp As Long = 0

        Dim strSketchName(0) As String
        Dim swSketchPlane(0) As Entity
        Dim dblSketchNamePlanePunkte(2, 0) As Double
        Dim swFeatMan As FeatureManager = IswModel.FeatureManager
        Dim swMatrix As MathTransform
        Dim swModExt As ModelDocExtension = IswModel.Extension
        Dim strSelInfo As String = ""
        Dim strNameLayoutSkizze As String = ""
        Dim swSelMgr As SelectionMgr = IswModel.SelectionManager
        Dim swPartDoc As PartDoc = IswModel
        Dim strPartName As String = IswModel.GetPathName
        Dim strPartNameShort() As String = Split(IswModel.GetPathName, "\")
        Dim strStepName As String = strPartNameShort(strPartNameShort.GetUpperBound(0))
        Dim strLogFileNameInop As String = strPartNameShort(strPartNameShort.GetUpperBound(0))
        ' Removing 7 characters strips a ".SLDPRT" extension, so "Bracket.SLDPRT" becomes "Log -
        ' Bracket.txt" in the output folder.
        strLogFileNameInop = Strings.Left(strLogFileNameInop, Len(strLogFileNameInop) - 7)
        strLogFileNameInop = strLogFileOrdner & "Log -  " & strLogFileNameInop & ".txt"


        lstNestSw.Items.Add("Benutzerdefinierte Eigenschaften Teileart: " & strSelInfo)

        Dim bolBlechExist, bolBlBigExist As Boolean
        Dim swFeat8 As IFeature
        Dim strFeatTypeName8 As String

        ' The first pass only records whether a base flange and an edge flange exist. A part
        ' without a base flange is refused.
        swFeat8 = IswModel.FirstFeature

        Do While Not swFeat8 Is Nothing                                                                                        'Durch alle Features durchgehen

            strFeatTypeName8 = swFeat8.GetTypeName2

            If intModelType = swDocumentTypes_e.swDocPART Then
                If strFeatTypeName8 = "SMBaseFlange" Then bolBlechExist = True

                If strFeatTypeName8 = "EdgeFlange" Then bolBlBigExist = True

            End If

            swFeat8 = swFeat8.GetNextFeature
        Loop

        If bolBlechExist = False Then
            lstNestSw.Items.Add(" ")
            lstNestSw.Items.Add("Blechfeature sind nicht zu finden!!")
            lstNestSw.Items.Add(" ")
            Exit Sub
        End If
        lstNestSw.Items.Add("bolBlechExist =  " & bolBlechExist)
        lstNestSw.Items.Add("bolBlBigExist =  " & bolBlBigExist)


        lstNestSw.Items.Add("EditFreeze2:  " & swFeatMan.EditFreeze2(4, "", True, False) & " (0-MoveToTop)")


        Dim swMathUtil As MathUtility = swApp.GetMathUtility()

        Dim coord(2) As Double
        Dim vec(2) As Double
        Dim arrInputCoord
        Dim arrInputVec
        Dim arrOutput
        Dim swMatpoint As MathPoint
        Dim swMatpoint2 As MathPoint
        Dim swMatvect As MathVector
        Dim swMatvect2 As MathVector

        Dim swRefPlane As RefPlane
        Dim swSketchPtVectArr(2) As Object

        Dim swFeat As IFeature
        Dim swFeat2 As IFeature
        Dim swFeat3 As Feature
        Dim swSketch As ISketch
        Dim swSketchDefinition As RefPlaneFeatureData
        Dim lngBuffer As Long
        Dim bolStepExportErfolg As Boolean

        lstNestSw.Items.Add("---")
        ' The second pass walks the sub-features of each base flange and edge flange. Sketches
        ' that lie on a reference plane add one entry each to the parallel plane arrays.
        swFeat = swPartDoc.IFirstFeature
        Do Until IsNothing(swFeat)
            If swFeat.GetTypeName2 = "SMBaseFlange" Or swFeat.GetTypeName2 = "EdgeFlange" Then


                swFeat2 = swFeat.GetFirstSubFeature
                Do While Not swFeat2 Is Nothing
                    lstNestSw.Items.Add("swSubFeate Name : " & swFeat2.Name & " ---  GetTypeName2: " & swFeat2.GetTypeName2)
                    If swFeat2.GetTypeName2 = "ProfileFeature" Then
                        swSketch = swFeat2.GetSpecificFeature2

                        strNameLayoutSkizze = swFeat2.Name

                        With swSketch
                            ' A sketch on a model face, or with no reference, gives Nothing and is
                            ' passed over.
                            swRefPlane = TryCast(.GetReferenceEntity(lngRefEntityTyp), RefPlane)

                            If IsNothing(swRefPlane) Then
                            Else
                                swFeat3 = swRefPlane
                                swSketchDefinition = swFeat3.GetDefinition
                                ' The definition's selections are opened and then released by
                                ' ReleaseSelectionAccess further down, so the pair must stay
                                ' together.
                                swSketchDefinition.AccessSelections(IswModel, Nothing)

                                swSketchPtVectArr(0) = swSketchDefinition(0)
                                swSketchPtVectArr(1) = swSketchDefinition(1)
                                swSketchPtVectArr(2) = swSketchDefinition(2)
                                swSketchDefinition.ReleaseSelectionAccess

                                ' intFlangeCount indexes three parallel arrays (strSketchName,
                                ' dblSketchNamePlanePunkte, swSketchPlane). All three are grown
                                ' together so they stay the same length. strSketchName holds the
                                ' name of the owning flange feature.
                                intFlangeCount = intFlangeCount + 1
                                ReDim Preserve strSketchName(intFlangeCount)
                                ReDim Preserve dblSketchNamePlanePunkte(2, intFlangeCount)
                                ReDim Preserve swSketchPlane(intFlangeCount)

                                swSketchPlane(intFlangeCount) = swFeat3
                                strSketchName(intFlangeCount) = swFeat.Name
                                ' The plane's transform maps plane coordinates to model
                                ' coordinates. Transforming the local unit vector (0,0,1)
                                ' therefore gives the plane's normal in model space.
                                swMatrix = swRefPlane.Transform

                                coord(0) = 0 : coord(1) = 0 : coord(2) = 0
                                arrInputCoord = coord
                                swMatpoint = swMathUtil.CreatePoint(arrInputCoord)
                                swMatpoint2 = swMatpoint.MultiplyTransform(swMatrix)
                                vec(0) = 0 : vec(1) = 0 : vec(2) = 1
                                arrInputVec = vec

                                swMatvect = swMathUtil.CreateVector(arrInputVec)
                                swMatvect2 = swMatvect.MultiplyTransform(swMatrix)

                                arrOutput = swMatvect2.ArrayData
                                ' Assigning to a Long rounds, so multiplying and then dividing by
                                ' 100000 keeps 5 decimals. For example, 0.7071067 becomes 70711
                                ' and then 0.70711, and 1E-12 becomes 0. This lets nearly equal
                                ' normals compare equal.
                                lngBuffer = arrOutput(0) * 100000
                                arrOutput(0) = lngBuffer / 100000
                                lngBuffer = arrOutput(1) * 100000
                                arrOutput(1) = lngBuffer / 100000
                                lngBuffer = arrOutput(2) * 100000
                                arrOutput(2) = lngBuffer / 100000

                                dblSketchNamePlanePunkte(0, intFlangeCount) = arrOutput(0)
                                dblSketchNamePlanePunkte(1, intFlangeCount) = arrOutput(1)
                                dblSketchNamePlanePunkte(2, intFlangeCount) = arrOutput(2)
                            End If
                        End With
                    End If

                    ' This check sits inside the sub-feature loop. The base flange's thickness is
                    ' therefore read, and its name appended, once for each of its sub-features. A
                    ' base flange with no sub-features adds neither.
                    If swFeat.GetTypeName2 = "SMBaseFlange" Then                'Blechfeature
                        Dim swBlechFD As IBaseFlangeFeatureData
                        swBlechFD = swFeat.IGetDefinition
                        dblBlechDicke = swBlechFD.Thickness
                        intFlangesMax = intFlangesMax + 1
                        ReDim Preserve strFlangeName(intFlangesMax)

                        strFlangeName(intFlangesMax) = swFeat.Name
                    End If

                    ' Each OneBend sub-feature is added by its own name after the flange names.
                    If swFeat2.GetTypeName2 = "OneBend" Then
                        intFlangesMax = intFlangesMax + 1
                        ReDim Preserve strFlangeName(intFlangesMax)
                        strFlangeName(intFlangesMax) = swFeat2.Name
                    End If
                    swFeat2 = swFeat2.GetNextSubFeature
                Loop
            End If


            swFeat = swFeat.GetNextFeature
        Loop
        lstNestSw.Items.Add("-")
        For intFlangeListCount = 0 To intFlangesMax
            lstNestSw.Items.Add("strFlangeName(" & intFlangeListCount & ") = " & strFlangeName(intFlangeListCount))
        Next
        lstNestSw.Items.Add("---------------------------")


        ' The third pass sorts features by type name, checking both GetTypeName2 and GetTypeName.
        ' Fillets and chamfers share one list, and hole wizard features get another. Tree order is
        ' kept in both.
        Dim feaCuts() As IFeature = Nothing
        Dim intCutsNameMax As Integer = -1

        Dim feaFeCha() As IFeature = Nothing
        Dim intFeChaMax As Integer = -1

        'Reihenfolge Eckausschnitte:swFeat8
        swFeat8 = swPartDoc.IFirstFeature
        Do Until IsNothing(swFeat8)
            If swFeat8.GetTypeName2 = "Chamfer" Or swFeat8.GetTypeName = "Chamfer" Then
                intFeChaMax = intFeChaMax + 1
                ReDim Preserve feaFeCha(intFeChaMax)
                feaFeCha(intFeChaMax) = swFeat8
            End If

            If swFeat8.GetTypeName2 = "Fillet" Or swFeat8.GetTypeName = "Fillet" Then
                intFeChaMax = intFeChaMax + 1
                ReDim Preserve feaFeCha(intFeChaMax)
                feaFeCha(intFeChaMax) = swFeat8
            End If
            If swFeat8.GetTypeName2 = "HoleWzd" Or swFeat8.GetTypeName = "HoleWzd" Then
                intCutsNameMax = intCutsNameMax + 1
                ReDim Preserve feaCuts(intCutsNameMax)
                feaCuts(intCutsNameMax) = swFeat8
            End If
            swFeat8 = swFeat8.GetNextFeature
        Loop
        For intCutsNameCount = 0 To intCutsNameMax
            lstNestSw.Items.Add("HoleWizard: " & feaCuts(intCutsNameCount).GetTypeName2 & "          " & feaCuts(intCutsNameCount).Name)
        Next

        For intFeChaCount = 0 To intFeChaMax
            lstNestSw.Items.Add("Fillet/Chamfer: " & feaFeCha(intFeChaCount).GetTypeName2 & "          " & feaFeCha(intFeChaCount).Name)
        Next


        ' Each hole wizard feature goes to BolFeatHoleWzd with the sheet thickness and the log
        ' setting. A single True result sets bolStepExportErfolg, which is only written to the
        ' list.
        For intCutsNameCount = 0 To intCutsNameMax
            Dim swWizHoleFeatData As WizardHoleFeatureData2
            swWizHoleFeatData = feaCuts(intCutsNameCount).GetDefinition
            bolBuffer = BolFeatHoleWzd(feaCuts(intCutsNameCount), swWizHoleFeatData, dblBlechDicke, strBolWizardHoleFeatureData)
            If bolBuffer = True Then bolStepExportErfolg = True
            lstNestSw.Items.Add("HoleWizard: " & feaCuts(intCutsNameCount).Name & "  bolReturn: " & bolBuffer)
            lstNestSw.Items.Add("---")
            ' Selecting the last item scrolls the list so the newest entries stay visible.
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
        Next

        ' Every fillet is processed before any chamfer. Both get the plane normals, the flange
        ' names and intFlangeCount as the last valid index, which is -1 when no sketch plane was
        ' found.
        For intFeChaCount = 0 To intFeChaMax
            If feaFeCha(intFeChaCount).GetTypeName2 = "Fillet" Or feaFeCha(intFeChaCount).GetTypeName = "Fillet" Then
                bolBuffer = BolFeatChamferFillet(feaFeCha(intFeChaCount), dblSketchNamePlanePunkte, strSketchName, intFlangeCount, dblBlechDicke, True, Nothing)
                If bolBuffer = True Then bolStepExportErfolg = True
                lstNestSw.Items.Add("Fillet/Chamfer:: " & feaFeCha(intFeChaCount).Name & "  bolReturn: " & bolBuffer)
                lstNestSw.Items.Add("---")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            End If
        Next

        For intFeChaCount = 0 To intFeChaMax
            If feaFeCha(intFeChaCount).GetTypeName2 = "Chamfer" Or feaFeCha(intFeChaCount).GetTypeName = "Chamfer" Then
                bolBuffer = BolFeatChamferFillet(feaFeCha(intFeChaCount), dblSketchNamePlanePunkte, strSketchName, intFlangeCount, dblBlechDicke, True, Nothing)
                If bolBuffer = True Then bolStepExportErfolg = True
                lstNestSw.Items.Add("Fillet/Chamfer:: " & feaFeCha(intFeChaCount).Name & "  bolReturn: " & bolBuffer)
                lstNestSw.Items.Add("---")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            End If
        Next

        lstNestSw.Items.Add("---")
        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

        lstNestSw.Items.Add("bolStepSave= " & bolStepExportErfolg)
        lstNestSw.Items.Add("---")
        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
        'Step und Part Name---------------------------------------------------------------------------------------------------------------
        Dim strSplitChar() As String = Split(strStepName, ".")
        strStepName = strSplitChar(0)
        For intCountSt = 1 To strSplitChar.GetUpperBound(0) - 1
            strStepName = strStepName & "." & strSplitChar(intCountSt)
        Next

        ' The copy is named "<name>_Part.SLDPRT" in the output folder, next to a
        ' "<name>_Step.STEP" name.
        Dim strStepNameLong As String = strLogFileOrdner & strStepName & "_Step.STEP"

        Dim strPartNameLong As String = strLogFileOrdner & strStepName & "_Part.SLDPRT"

        IswModel.SaveAs3(strPartNameLong, 0, 0)
        ' CloseDoc is given the name without its extension.
        swApp.CloseDoc(strStepName)

        Dim bolDocBuffer As Boolean
        Dim lngDocBuffer As Long

        ' If activating by that name finds no open document, the original path is opened silently.
        ' IswModel therefore points to a document again before the rebuild.
        IswModel = swApp.ActivateDoc2(strStepName, False, bolDocBuffer)
        If IsNothing(IswModel) Then IswModel = swApp.OpenDoc6(strPartName, swDocumentTypes_e.swDocPART, swOpenDocOptions_e.swOpenDocOptions_Silent, "", bolDocBuffer, lngDocBuffer)


        ' With "Neues Teil öffnen" set to "True", the saved copy becomes IswModel instead, and it
        ' is activated or opened.
        If strLogFileNewTeilOpen = "True" Then
            IswModel = swApp.ActivateDoc2(strPartNameLong, False, bolDocBuffer)
            If IsNothing(IswModel) Then IswModel = swApp.OpenDoc6(strPartNameLong, swDocumentTypes_e.swDocPART, swOpenDocOptions_e.swOpenDocOptions_Silent, "", bolDocBuffer, lngDocBuffer)
        End If

        ' The rebuild runs on whichever document IswModel now points to.
        IswModel.EditRebuild3()

    End Sub

    ''' <summary>
    ''' Goes through the edges of fceFace and returns True at the first edge where either of the two
    ''' faces sharing it belongs to a feature with exactly the name strFeatName. fceFace itself is
    ''' always one of those two faces, so the result is also True when fceFace belongs to that
    ''' feature. A face without edges gives False.
    ''' </summary>
    Private Function FeatName(fceFace As SolidWorks.Interop.sldworks.IFace2, strFeatName As String) As Boolean
        ' Liefert ob angrenzender Fläche von fceFace den Namen strFeatName hat
        Dim bolFeatName As Boolean = False
        For Each swEdge As IEdge In fceFace.GetEdges
            ' GetTwoAdjacentFaces gives an array whose elements 0 and 1 are the two faces sharing
            ' the edge.
            Dim swAdjaFace As Object = swEdge.GetTwoAdjacentFaces
            Dim swFace1 As IFace2 = swAdjaFace(0)
            Dim swFace2 As IFace2 = swAdjaFace(1)
            Dim swFeature As IFeature

            swFeature = swFace1.GetFeature
            If swFeature.Name = strFeatName Then bolFeatName = True : Exit For

            swFeature = swFace2.GetFeature
            If swFeature.Name = strFeatName Then bolFeatName = True : Exit For

        Next
        Return bolFeatName
    End Function

End Class

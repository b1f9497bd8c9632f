' Four SolidWorks batch jobs for the form, each driven by three parallel arrays of enumeration
' names, values and flags that share one index. One links the visible drawing views in ArrViews to
' a selected bill of materials. Two walk the feature tree to set or remove the colour of hole
' wizard features. The fourth saves, closes and reopens the active document, replacing the shared
' field IswModel that the other three read without a check. Progress and errors go to the list box
' lstNestSw, and the view and colour jobs keep swApp.CommandInProgress raised only while they run.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Links each visible view in ArrViews to the bill of materials picked in the current
    ''' selection. The BOM name is kept in the field strBomName, and the sheet that was active
    ''' before, strBlattAkt, is shown again at the end.
    ''' </summary>
    Private Sub AnsichteAnStueckliste(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        ' Drawings only: the cast to IDrawingDoc below depends on this check.
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        ' IswDrawing and IswModel refer to the same document object; IswDrawing only exposes the
        ' drawing calls used below.
        IswDrawing = IswModel

        Try

            ' CommandInProgress is held True during the batch of API calls. It is set back to
            ' False at every exit, in the Finally.
            If swApp.CommandInProgress = False Then
                swApp.CommandInProgress = True
            End If

            ' An Exit Sub inside the Try still runs the Finally, so CommandInProgress is lowered
            ' on this path too.
            If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
                lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
                Exit Sub
            End If

            If ArrEnumName.GetUpperBound(0) < 0 Then
                MessageBox.Show("Keine Enumeration !!!")
                ' Early exits reset the wait cursor, since the caller may have set it for the
                ' batch.
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            Dim strWert As String = ""
            ' The loop does not stop at the first match, so when several entries are named
            ' "Bereich" the last one wins.
            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Bereich" Then
                    strWert = ArrEnumWert(i)
                End If
            Next

            Dim swSelMgr As ISelectionMgr
            Dim bolStatus As Boolean

            Dim swView As IView
            swSelMgr = IswModel.SelectionManager
            Dim bomTypeSel As Long
            IswDrawing = IswModel

            Dim swBomFeature As IBomFeature = Nothing
            ' Selection indices start at 1 in the selection manager, and GetSelectedObjectType3 is
            ' called with mark -1 so the type is read whatever mark an item has. An empty
            ' selection skips the loop and leaves strBomName as it was before the call.
            For index = 1 To swSelMgr.GetSelectedObjectCount2(0)
                bomTypeSel = swSelMgr.GetSelectedObjectType3(index, -1)
                ' A BOM feature picked in the tree sets the name directly, without the check for
                ' more than one list that table selections go through.
                If bomTypeSel = swSelectType_e.swSelBOMFEATURES Then
                    swBomFeature = swSelMgr.GetSelectedObject(index)
                    strBomName = swBomFeature.Name
                    lstNestSw.Items.Add("BomFeature Selected:   " & strBomName)
                End If
                If bomTypeSel = swSelectType_e.swSelANNOTATIONTABLES Then
                    Dim swRefBomTable As IBomTableAnnotation
                    swRefBomTable = swSelMgr.GetSelectedObject(index)
                    ' A table annotation is resolved to its owning BOM feature, and that feature's
                    ' name is what SetKeepLinkedToBOM receives.
                    swBomFeature = swRefBomTable.BomFeature
                    ' A table selection is accepted only while strBomName still holds "-x-" or
                    ' Nothing, the markers for no list chosen yet. A second table, or a list already
                    ' named, aborts the run. The field is not reset in this method, so it keeps its
                    ' value between calls.
                    If Not IsNothing(strBomName) AndAlso strBomName <> "-x-" Then
                        MessageBox.Show("Mehr als eine Stückliste gewählt!!!")
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    strBomName = swBomFeature.Name
                    lstNestSw.Items.Add(" BomTableAnnotation:   " & strBomName)

                End If
            Next index

            ' Nothing and "-x-" both mean that neither the selection nor an earlier call supplied
            ' a list name.
            If IsNothing(strBomName) Then
                MessageBox.Show("Keine Stückliste gewählt!!!")
                Me.Cursor = Cursors.Default
                If swApp.CommandInProgress = True Then
                    swApp.CommandInProgress = False
                End If
                Exit Sub
            End If

            If strBomName = "-x-" Then
                MessageBox.Show("Keine Stückliste gewählt!!!")
                Me.Cursor = Cursors.Default
                If swApp.CommandInProgress = True Then
                    swApp.CommandInProgress = False
                End If
                Exit Sub
            End If

            swApp.CommandInProgress = True
            ' strBlatt and ArrViews are parallel, so strBlatt(iView) names the sheet of view iView
            ' and needs at least as many entries as ArrViews. The sheet is activated first so the
            ' view is then looked up by name on that sheet.
            For iView As Integer = 0 To ArrViews.GetUpperBound(0)
                IswDrawing.ActivateSheet(strBlatt(iView))

                If IswDrawing.ActivateView(ArrViews(iView).GetName2) = True Then
                    swView = IswDrawing.ActiveDrawingView

                    ' Hidden views are skipped without a log line; only visible ones are linked.
                    If swView.GetVisible = True Then
                        bolStatus = swView.SetKeepLinkedToBOM(True, strBomName)
                        ' The log line shows the returned status next to the expected True, so
                        ' failed links can be spotted in the list.
                        lstNestSw.Items.Add(swView.Name & " verbinden mit:  " & strBomName & " = " & bolStatus & " Soll sein " & True)
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    End If
                Else
                    lstNestSw.Items.Add(ArrViews(iView).GetName2 & "  ist nicht activieret!!!")
                End If

            Next

            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

            ' Clearing the selection drops the picked BOM, so the next run starts from a fresh
            ' selection.
            IswModel.ClearSelection2(True)

            ' EditRebuild3 is called late-bound through CObj on the drawing object to rebuild
            ' after all links are set.
            CObj(IswDrawing).EditRebuild3()
            IswDrawing.ActivateSheet(strBlattAkt)

            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If


        Catch ex As Exception

            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If
            ' Any exception ends the view loop, so views after the failing one stay unlinked. The
            ' message is only written to the list.
            lstNestSw.Items.Add("MittelKreuze: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)
        Finally
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
        End Try

    End Sub

    ''' <summary>
    ''' Colours each hole wizard feature whose hole type matches an enumeration entry. The name
    ''' holds the type before its first "-", and the value holds the colour before its first "÷",
    ''' either as "R.G.B" from 0 to 255 or as one of two special codes.
    ''' </summary>
    Private Sub BohrungsassistentFarbe(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)

        Dim arrNenn(0) As String
        Dim arrVert(0) As String
        Dim ArrToken() As String
        ' ArrEnumWert needs at least as many entries as ArrEnumName. Example: name "3 - Text"
        ' gives type "3", and value "255.128.0÷x" gives colour "255.128.0". Text without the
        ' separator is taken whole.
        For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
            ReDim Preserve arrNenn(i), arrVert(i)
            ArrToken = Split(ArrEnumName(i), "-")
            arrNenn(i) = Trim(ArrToken(0))
            ArrToken = Split(ArrEnumWert(i), "÷")
            arrVert(i) = ArrToken(0)
        Next
        ' The format right-aligns each text in 120 characters, so the feature names and types line
        ' up in the log.
        Dim strFormat As String = "{0,120}"
        Dim swSelMgr As SelectionMgr
        Dim swModelExt As IModelDocExtension = IswModel.Extension
        swSelMgr = IswModel.SelectionManager
        Dim swFeature As IFeature = IswModel.IFirstFeature

        ' Every material call below passes these names from GetConfigurationNames together with
        ' swThisConfiguration.
        Dim varConfNames As Object = IswModel.GetConfigurationNames
        Dim swWizardHoleFeatureData As IWizardHoleFeatureData2

        Dim varR As Object
        Try

            If swApp.CommandInProgress = False Then
                swApp.CommandInProgress = True
            End If

            ' IFirstFeature and GetNextFeature walk the top-level features in tree order. Only
            ' features with type name "HoleWzd" and a wizard definition are handled.
            Do Until IsNothing(swFeature)
                If swFeature.GetTypeName2 = "HoleWzd" Then
                    swWizardHoleFeatureData = swFeature.GetDefinition
                    If Not IsNothing(swWizardHoleFeatureData) Then
                        lstNestSw.Items.Add("Gefundene WizHole:   " & swFeature.Name & "     Type: " & swWizardHoleFeatureData.Type)
                        For i As Integer = 0 To arrNenn.GetUpperBound(0)
                            ' The text type is compared with the numeric Type of the wizard data.
                            ' Under VB's implicit conversion, text that is not a number throws,
                            ' and the Catch then ends the whole run.
                            If arrNenn(i) = swWizardHoleFeatureData.Type Then

                                ' "-1.-1.-1" removes the colour and "0~0" leaves the feature as
                                ' it is. Continue For moves on to the next enumeration entry, so a
                                ' later entry for the same type is still applied.
                                Select Case arrVert(i)
                                    Case "-1.-1.-1"
                                        swFeature.RemoveMaterialProperty2(swInConfigurationOpts_e.swThisConfiguration, varConfNames)
                                        IswModel.GraphicsRedraw2()
                                        Continue For
                                    Case "0~0"
                                        Continue For
                                End Select
                                ArrToken = Split(arrVert(i), ".")
                                If ArrToken.GetUpperBound(0) = 2 Then
                                    Dim dblR As Double = ArrToken(0)
                                    Dim dblG As Double = ArrToken(1)
                                    Dim dblB As Double = ArrToken(2)
                                    ' The bounds are exclusive at -1 and 256, so whole values 0 to
                                    ' 255 pass, and fractions such as 255.5 pass as well.
                                    If dblR > -1 And dblR < 256 And dblG > -1 And dblG < 256 And dblB > -1 And dblB < 256 Then
                                        ' The current values are read first so the array keeps its
                                        ' other entries when written back. Only the first three,
                                        ' red, green and blue on a 0 to 1 scale, are replaced.
                                        varR = swFeature.GetMaterialPropertyValues2(swInConfigurationOpts_e.swThisConfiguration, varConfNames)
                                        If IsNothing(varR) Then
                                            Continue For
                                        End If
                                        Dim strName As String

                                        Dim R As Integer
                                        Dim G As Integer
                                        Dim Bi As Integer

                                        strName = String.Format(strFormat, "Feature Name: " & swFeature.Name) & String.Format(strFormat, "   WizHole.Type: " & swWizardHoleFeatureData.Type)
                                        ' The values are scaled back to 0 to 255 for the log.
                                        ' Assigning to Integer rounds, so 0.50196 × 255 = 127.9998
                                        ' becomes 128.
                                        R = varR(0) * 255
                                        G = varR(1) * 255
                                        Bi = varR(2) * 255
                                        lstNestSw.Items.Add("Alt: " & strName & "        dblR: " & R & "   dblG: " & G & " dblB:  " & Bi)

                                        lstNestSw.Items.Add("Soll: " & strName & "        dblR: " & dblR & "   dblG: " & dblG & " dblB:  " & dblB)
                                        ' Example: "255.128.0" becomes 1, 0.50196 and 0.
                                        varR(0) = dblR / 255
                                        varR(1) = dblG / 255
                                        varR(2) = dblB / 255

                                        ' The old colour is removed and redrawn before the new
                                        ' values are set, then the model is rebuilt.
                                        swFeature.RemoveMaterialProperty2(swInConfigurationOpts_e.swThisConfiguration, varConfNames)

                                        IswModel.GraphicsRedraw2()

                                        swFeature.SetMaterialPropertyValues2(varR, swInConfigurationOpts_e.swThisConfiguration, varConfNames)
                                        IswModel.GraphicsRedraw2()
                                        IswModel.EditRebuild3()

                                        ' The values are read back after the rebuild, so the "Neu"
                                        ' line shows what the model now holds next to the "Alt"
                                        ' and "Soll" lines.
                                        varR = swFeature.GetMaterialPropertyValues2(swInConfigurationOpts_e.swThisConfiguration, varConfNames)
                                        If IsNothing(varR) Then
                                            Continue For
                                        End If

                                        R = varR(0) * 255
                                        G = varR(1) * 255
                                        Bi = varR(2) * 255
                                        lstNestSw.Items.Add("Neu: " & strName & "        dblR: " & R & "   dblG: " & G & " dblB:  " & Bi)
                                        lstNestSw.Items.Add("...............")
                                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                                    End If
                                End If
                            End If


                        Next

                    End If
                End If
                ' GetNextFeature returns Nothing after the last feature, which ends the Do loop.
                swFeature = swFeature.GetNextFeature
            Loop

            lstNestSw.Items.Add(".")

            ' On success the flag is lowered before the final redraw and rebuild. Errors lower it
            ' in the Catch instead.
            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If
            IswModel.GraphicsRedraw2()
            IswModel.EditRebuild3()

        Catch ex As Exception

            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If
            lstNestSw.Items.Add("BohrungsassistentFarbe: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Removes the colour from every hole wizard feature that has material values, whatever its
    ''' type, and logs old, target and new values. The target is shown as -1 for each channel, the
    ''' same code the colouring method treats as removal.
    ''' </summary>
    Private Sub BohrungsassistentFarbeLoeschen(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)


        Dim strFormat As String = "{0,120}"
        Dim swSelMgr As SelectionMgr
        Dim swModelExt As IModelDocExtension = IswModel.Extension
        swSelMgr = IswModel.SelectionManager
        Dim swFeature As IFeature = IswModel.IFirstFeature

        Dim varConfNames As Object = IswModel.GetConfigurationNames
        Dim swWizardHoleFeatureData As IWizardHoleFeatureData2

        Dim varR As Object

        Dim strName As String
        ' These three values are only written to the "Soll" log line and never applied to the
        ' model.
        Dim Rsoll As Double = -1
        Dim Gsol As Double = -1
        Dim Bsol As Double = -1

        Dim R As Integer
        Dim G As Integer
        Dim Bi As Integer
        Try

            If swApp.CommandInProgress = False Then
                swApp.CommandInProgress = True
            End If

            Do Until IsNothing(swFeature)
                If swFeature.GetTypeName2 = "HoleWzd" Then
                    swWizardHoleFeatureData = swFeature.GetDefinition
                    If Not IsNothing(swWizardHoleFeatureData) Then


                        ' Features whose material values come back as Nothing are left untouched
                        ' and get no log lines.
                        varR = swFeature.GetMaterialPropertyValues2(swInConfigurationOpts_e.swThisConfiguration, varConfNames)
                        If Not IsNothing(varR) Then

                            strName = String.Format(strFormat, "Feature Name: " & swFeature.Name) & String.Format(strFormat, "   WizHole.Type: " & swWizardHoleFeatureData.Type)
                            R = varR(0) * 255
                            G = varR(1) * 255
                            Bi = varR(2) * 255
                            lstNestSw.Items.Add("Alt: " & strName & "        dblR: " & R & "   dblG: " & G & " dblB:  " & Bi)

                            lstNestSw.Items.Add("Soll: " & strName & "        dblR: " & Rsoll & "   dblG: " & Gsol & " dblB:  " & Bsol)
                            swFeature.RemoveMaterialProperty2(swInConfigurationOpts_e.swThisConfiguration, varConfNames)

                            ' The values are read again after removal. If Nothing comes back, no
                            ' "Neu" line is written, but the redraw and rebuild still run.
                            varR = swFeature.GetMaterialPropertyValues2(swInConfigurationOpts_e.swThisConfiguration, varConfNames)
                            If Not IsNothing(varR) Then

                                R = varR(0) * 255
                                G = varR(1) * 255
                                Bi = varR(2) * 255
                                lstNestSw.Items.Add("Neu: " & strName & "        dblR: " & R & "   dblG: " & G & " dblB:  " & Bi)
                                lstNestSw.Items.Add("...............")
                                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                            End If
                            ' The model is rebuilt after each changed feature and once more after
                            ' the loop.
                            IswModel.GraphicsRedraw2()
                            IswModel.EditRebuild3()
                        End If
                    End If
                End If
                swFeature = swFeature.GetNextFeature
            Loop

            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If
            IswModel.GraphicsRedraw2()
            IswModel.EditRebuild3()

        Catch ex As Exception

            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If
            lstNestSw.Items.Add("BohrungsassistentFarbeLoeschen: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Saves, closes and reopens the active document in that order, following three enumeration
    ''' entries named "Speichern", "Schliessen" and "Öffnen". Each step runs only when its value is
    ''' exactly the text "True".
    ''' </summary>
    Private Sub SpeichernSchliessenOffnen(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)

        Dim strSpeichern As String = ""
        Dim strSchliessen As String = ""
        Dim strÖffnen As String = ""
        ' A name that is missing leaves its flag as "", so that step is skipped. For duplicate
        ' names the last entry wins.
        For i As Integer = 0 To ArrEnumName.GetUpperBound(0)

            If ArrEnumName(i) = "Speichern" Then
                strSpeichern = ArrEnumWert(i)
            End If
            If ArrEnumName(i) = "Schliessen" Then
                strSchliessen = ArrEnumWert(i)
            End If
            If ArrEnumName(i) = "Öffnen" Then
                strÖffnen = ArrEnumWert(i)
            End If
        Next


        ' The path is taken before any close, because the reopen below needs it after the document
        ' is gone.
        Dim SSPfad As String = IswModel.GetPathName


        Dim sgErrors As Integer
        Dim sgWarnings As Integer
        Try
            ' A read-only document stops the whole sequence before saving, so it is neither closed
            ' nor reopened.
            If IswModel.IsOpenedReadOnly Then
                lstNestSw.Items.Add("Dokument ist ReadInly geöffnet!    ")
                lstNestSw.Items.Add(SSPfad)
                lstNestSw.Items.Add("  **********************   Abgebrochen !!!   *****************************  ")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Exit Sub
            End If
            If strSpeichern = "True" Then
                ' A failed save returns before the close, so the document is not closed with its
                ' changes unsaved.
                If IswModel.Save3(swSaveAsOptions_e.swSaveAsOptions_Silent, sgErrors, sgWarnings) = False Then
                    lstNestSw.Items.Add("Dokument ist nicht gespeichert !    " & SSPfad)

                    lstNestSw.Items.Add("  **********************   Abgebrochen !!!   *****************************  ")
                    lstNestSw.Items.Add("")
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If

            If strSchliessen = "True" Then
                ' The document is closed by ActDocName, and IswModel still refers to the closed
                ' document until the open step replaces it.
                swApp.CloseDoc(ActDocName)
            End If

            If strÖffnen = "True" Then
                Dim myModelDoc As Object
                ' ActivateDoc returns Nothing when the document isn't open, for example after the
                ' close above. The document is then reopened silently from the stored path.
                myModelDoc = swApp.ActivateDoc(ActDocName)

                If IsNothing(myModelDoc) Then
                    ' OpenDoc6 opens silently with the stored type ActDocTyp and reports its error
                    ' and warning codes in sgErrors and sgWarnings.
                    IswModel = swApp.OpenDoc6(SSPfad, ActDocTyp, swOpenDocOptions_e.swOpenDocOptions_Silent, "", sgErrors, sgWarnings)
                Else
                    IswModel = myModelDoc
                End If

                ' When opening fails, IswModel is left Nothing, and the other methods of this form
                ' read it without a check.
                If IsNothing(IswModel) Then
                    MessageBox.Show("Kann nicht öffnen: " & ActDocName)
                End If
            End If

        Catch ex As Exception

            ' This method never touches CommandInProgress. Errors are only logged, and steps after
            ' the failing one are skipped.
            lstNestSw.Items.Add("SpeichernSchliessenOffnen: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)

        End Try

    End Sub
End Class

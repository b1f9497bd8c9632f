' Adds three SolidWorks routines to FormNest01: saving the active model together with its
' same-named drawing, saving a selected assembly component and storing its drawing under the top
' assembly's name, and handing out the active document's folder. They share form state (swApp,
' IswModel, IswDrawing, ActDocTyp, ActDocExt, ActDocNameExt, strActDocOrdner) and call
' ActivatedDoc(lstNestSw) before reading it. Options arrive as parallel name and value arrays,
' matched by exact name text, with the value compared as the string "True". Progress and failures
' go to lstNestSw, and each message block selects the last entry so the newest line is visible.
Imports BlechBO
Imports System
Imports System.IO
Imports System.Windows.Forms
Imports System.Data.SQLite
Imports System.Drawing
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.swcommands

Partial Public Class FormNest01
    Inherits Form

#Region "Eigenschaften"
#Region "SpeichernAlsNeu"
    ''' <summary>
    ''' Saves the active part or assembly, then, if asked, saves the drawing that sits beside it
    ''' with the same base name. The drawing is looked up and opened before the model is saved, so
    ''' the read-only check can cover both documents.
    ''' </summary>
    Private Sub SpeichernAlsNeu(ByVal ArrEnumName As Array,
                                       ByVal ArrEnumWert As Array,
                                       ByVal ArrEnumbol As Array)
        ' Drawings are rejected here, before the Try, based on the document type that ActivatedDoc
        ' leaves in ActDocTyp.
        ActivatedDoc(lstNestSw)
        If ActDocTyp = swDocumentTypes_e.swDocDRAWING Then MessageBox.Show("Nicht für SLDDRW !!!") : Exit Sub
        Try
            ' E.: Erwartung gefüllt  A.: Annict Eingetreffen   @R.: Ergebniss Zuweisung
            Dim strSpeichere_Zeich As String = "" ' E.: Gefüllt 
            Dim strSpeichern_In As String = "" ' E.: Gefüllt 
            Dim strKopieren_schreibgeschützt As String = "" ' E.: Gefüllt 
            Dim AktDocPfadName As String
            Dim intDocOpenErrors As Integer
            Dim intDocOpenWarnings As Integer
            Dim strDocZeichPfadName As String
            Dim bolDocZeichOpen As Boolean

            ' A later duplicate name overwrites an earlier one. An option that is missing keeps ""
            ' and so counts as not "True".
            For intFor01 As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(intFor01) = "Zeichnung speichern" Then strSpeichere_Zeich = ArrEnumWert(intFor01)
                If ArrEnumName(intFor01) = "Speichern in" Then strSpeichern_In = ArrEnumWert(intFor01)
                If ArrEnumName(intFor01) = "Nur schreibgeschutzte Dokumente" Then strKopieren_schreibgeschützt = ArrEnumWert(intFor01)
            Next

            AktDocPfadName = IswModel.GetPathName
            ' When "Nur schreibgeschutzte Dokumente" is "True", a model that was opened writable
            ' stops the whole routine before anything is saved.
            If IswModel.IsOpenedReadOnly = False And strKopieren_schreibgeschützt = "True" Then MessageBox.Show("Dokument ist nicht ReadOnly (Makroeinstellungen) !!!") : Me.Cursor = Cursors.Default : Exit Sub
            ' Replace changes every occurrence of the extension text in the path, e.g.
            ' C:\Teile\Blech.SLDPRT with ActDocExt "SLDPRT" gives C:\Teile\Blech.SLDDRW.
            strDocZeichPfadName = Replace(AktDocPfadName, ActDocExt, "SLDDRW")
            If IO.File.Exists(strDocZeichPfadName) Then
                bolDocZeichOpen = True
            Else
                ' Second candidate with a lowercase extension; if neither file exists,
                ' bolDocZeichOpen stays False.
                strDocZeichPfadName = Replace(AktDocPfadName, ActDocExt, "slddrw")
                If IO.File.Exists(strDocZeichPfadName) Then
                    bolDocZeichOpen = True
                End If
            End If
            If bolDocZeichOpen = True Then
                ' The flag is cleared and then set again only if OpenDoc6 returned a document, so
                ' a drawing that exists but fails to open counts as no drawing.
                IswDrawing = swApp.OpenDoc6(strDocZeichPfadName, swDocumentTypes_e.swDocDRAWING, swOpenDocOptions_e.swOpenDocOptions_Silent, "", intDocOpenErrors, intDocOpenWarnings)
                bolDocZeichOpen = False
                If Not IsNothing(IswDrawing) Then bolDocZeichOpen = True
                ' IsOpenedReadOnly is a member of IModelDoc2 rather than IDrawingDoc, so it is
                ' called late-bound through CObj, and only on a drawing that did open.
                If bolDocZeichOpen AndAlso Not CObj(IswDrawing).IsOpenedReadOnly And strKopieren_schreibgeschützt = "True" Then MessageBox.Show("Dokument ist nicht ReadOnly (Makroeinstellungen) !!!") : Me.Cursor = Cursors.Default : Exit Sub
            End If

            ' Opening the drawing can leave it active, so the model is activated again before
            ' IswModel is saved.
            swApp.ActivateDoc(AktDocPfadName)

            ' A failed save ends the routine with an abort message. A drawing opened above stays
            ' open.
            If IswModel.Save3(512, intDocOpenErrors, intDocOpenWarnings) = False Then
                lstNestSw.Items.Add("Dokument ist nicht gespeichert !    " & AktDocPfadName)
                lstNestSw.Items.Add("  **********************   Abgebrochen !!!   *****************************  ")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ActivatedDoc(lstNestSw)
            If strSpeichere_Zeich = "True" Then
                ' The drawing was requested but none was found or opened; the model has already
                ' been saved at this point.
                If bolDocZeichOpen = False Then
                    lstNestSw.Items.Add("Keine Zeichnung für    " & AktDocPfadName)
                    lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
                    lstNestSw.Items.Add("")
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                Dim strZeichZielPfadName As String = Replace(AktDocPfadName, ActDocExt, "SLDDRW")
                ' The drawing is made active and assigned to IswModel so that SaveAs runs on it.
                ' After this, IswModel refers to the drawing, not the model.
                swApp.ActivateDoc(strDocZeichPfadName)
                IswDrawing = swApp.ActiveDoc
                IswModel = IswDrawing
                If IswModel.SaveAs(strZeichZielPfadName) = False Then
                    lstNestSw.Items.Add("Zeichnung ist nicht gespeichert !    " & strZeichZielPfadName)
                    lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
                    lstNestSw.Items.Add("")
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
                ' A True result from SaveAs is checked again against the file on disk.
                If IO.File.Exists(strZeichZielPfadName) = False Then
                    lstNestSw.Items.Add("Zeichnung ist nicht gespeichert !    " & strZeichZielPfadName)
                    lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
                    lstNestSw.Items.Add("")
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            ' Every failure inside the Try ends in this one message box, prefixed with the routine
            ' name.
            MessageBox.Show("SpeichernAlsNeu:   " & ex.Message)
        End Try
    End Sub
#End Region
#Region "BgKompSpeichern"
    ''' <summary>
    ''' Works on the active assembly with exactly one component selected. It saves that component's
    ''' model, saves the component's drawing under the top assembly's name, and then renames feature
    ''' folders and component patterns in the assembly, replacing the component's base name with
    ''' Komp2DName.
    ''' </summary>
    Private Sub BgKompSpeichern(ByVal MaccCommName As String)

        ActivatedDoc(lstNestSw)
        Dim bolRueck As Boolean
        Dim AktDocPfadName As String = IswModel.GetPathName
        Dim strPfadName As String = "-x-"
        Dim AktDocPfadNameSplit As String() = AktDocPfadName.Split("\")
        Dim UpperSplit As Integer = AktDocPfadNameSplit.GetUpperBound(0)
        Dim intErr As Integer, intWar As Integer

        ' An unsaved document has an empty path. That only shows a message; the type check below
        ' still decides whether the routine goes on.
        If Len(AktDocPfadName) > 0 Then
            strPfadName = AktDocPfadNameSplit(0)
            For r As Integer = 1 To UpperSplit
                strPfadName = strPfadName & "\" & AktDocPfadNameSplit(r)
            Next
            ' The file name is the last path segment. Its last six characters are the extension,
            ' and dropping seven removes the dot as well, e.g. "Top.SLDASM" gives ActDocExt
            ' "SLDASM" and ActDocName "Top".
            ActDocNameExt = AktDocPfadNameSplit(AktDocPfadNameSplit.GetUpperBound(0))
            ActDocExt = Strings.Right(ActDocNameExt, 6)
            ActDocName = Strings.Left(ActDocNameExt, Len(ActDocNameExt) - 7)
        Else
            MessageBox.Show("Aktives Dokument ist nicht gespeichert!!!")
        End If
        ' Anything other than an assembly is logged and stops the routine here.
        If Not ActDocTyp = swDocumentTypes_e.swDocASSEMBLY Then
            lstNestSw.Items.Add(" Nur für Baugruppe  " & ActDocExt)
            lstNestSw.Items.Add("  **********************   Abgebrochen !!!   *****************************  ")
            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        Dim swSelMgr As ISelectionMgr = IswModel.SelectionManager
        ' Zero or several selected objects both abort.
        If Not swSelMgr.GetSelectedObjectCount2(-1) = 1 Then MessageBox.Show("Kein Object Selected!!!") : Me.Cursor = Cursors.Default : Exit Sub
        Dim KompName As String = "-x-"
        Dim Komp2DName As String = "-x-"
        Dim SelTyp As Long = 0
        ' Only the first selection's type is checked. A selection that is not a component skips
        ' all the work below and still ends with the "Fertig" message.
        SelTyp = swSelMgr.GetSelectedObjectType3(1, -1)
        Dim selKomp As Component2
        Dim selCompModelName As String
        Dim selCompModelNameExt As String
        Dim selCompModelStrDrw As String
        Dim bolselCompModelStrDrwOpen As Boolean
        lstNestSw.Items.Add("swSelMgr.iGetSelectedObjectCount2   " & swSelMgr.GetSelectedObjectCount2(-1))
        lstNestSw.Items.Add("SelTyp  " & SelTyp)
        If SelTyp = swSelectType_e.swSelCOMPONENTS Then
            Dim selKompDoc As ModelDoc2
            selKomp = swSelMgr.GetSelectedObjectsComponent4(1, -1)
            If IsNothing(selKomp) Then MessageBox.Show("Ausgewählte Objekt ist nicht zu kopieren!!!") : Me.Cursor = Cursors.Default : Exit Sub
            selKompDoc = selKomp.GetModelDoc2
            ' A suppressed or lightweight component has no model document.
            If IsNothing(selKompDoc) Then MessageBox.Show("Ausgewählte Objekt ist nicht zu kopieren!!!") : Me.Cursor = Cursors.Default : Exit Sub
            KompName = Mid(selKompDoc.GetPathName, InStrRev(selKompDoc.GetPathName, "\") + 1)
            ' This drops the last seven characters of the file name, e.g. "Blech.SLDPRT" becomes
            ' "Blech". The title is not used, as it lacks the extension where the system hides them.
            KompName = Strings.Left(KompName, Len(KompName) - 7)
            lstNestSw.Items.Add("selKomp.GetModelDoc2  " & selKompDoc.GetTitle)
            lstNestSw.Items.Add("selKomp.GetModelDoc2  " & selKompDoc.GetType)
            lstNestSw.Items.Add("selKomp.GetModelDoc2  " & selKompDoc.GetPathName)
            selCompModelName = selKompDoc.GetPathName
            selCompModelNameExt = Strings.Right(selCompModelName, 6)
            ' Drawing lookup as in SpeichernAlsNeu: uppercase extension first, then lowercase,
            ' then a silent open whose result decides the flag.
            selCompModelStrDrw = Replace(selCompModelName, selCompModelNameExt, "SLDDRW")
            If IO.File.Exists(selCompModelStrDrw) = False Then
                selCompModelStrDrw = Replace(selCompModelName, selCompModelNameExt, "slddrw")
                If IO.File.Exists(selCompModelStrDrw) = True Then bolselCompModelStrDrwOpen = True
            Else
                bolselCompModelStrDrwOpen = True
            End If
            If bolselCompModelStrDrwOpen = True Then
                IswDrawing = swApp.OpenDoc6(selCompModelStrDrw, swDocumentTypes_e.swDocDRAWING, swOpenDocOptions_e.swOpenDocOptions_Silent, "", intErr, intWar)
                bolselCompModelStrDrwOpen = False
                If Not IsNothing(IswDrawing) Then bolselCompModelStrDrwOpen = True
            End If

            Dim selKompAktiv As ModelDoc2
            ' ActivateDoc2 returns Nothing when the component is not open yet, and only then is it
            ' opened silently with the type that matches its extension.
            If UCase(selCompModelNameExt) = "SLDPRT" Then
                selKompAktiv = swApp.ActivateDoc2(selCompModelName, False, bolRueck)
                If IsNothing(selKompAktiv) Then IswModel = swApp.OpenDoc6(selCompModelName, swDocumentTypes_e.swDocPART, swOpenDocOptions_e.swOpenDocOptions_Silent, "", intErr, intWar)
            End If
            If UCase(selCompModelNameExt) = "SLDASM" Then
                selKompAktiv = swApp.ActivateDoc2(selCompModelName, False, bolRueck)
                If IsNothing(selKompAktiv) Then IswModel = swApp.OpenDoc6(selCompModelName, swDocumentTypes_e.swDocASSEMBLY, swOpenDocOptions_e.swOpenDocOptions_Silent, "", intErr, intWar)
            End If
            ' IswModel takes whatever document is active now, and it is rebuilt and saved after
            ' the component is activated again.
            IswModel = swApp.ActiveDoc
            swApp.ActivateDoc2(selCompModelName, False, bolRueck)
            IswModel.EditRebuild3()
            ' If the component cannot be saved, the drawing and the renaming steps are skipped.
            If IswModel.Save3(512, intErr, intWar) = False Then
                lstNestSw.Items.Add("Dokument ist nicht gespeichert !    " & selCompModelName)
                lstNestSw.Items.Add("  **********************   Abgebrochen !!!   *****************************  ")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ActivatedDoc(lstNestSw)
            ' Komp2DName is ActDocNameExt, as set by ActivatedDoc, without its last seven
            ' characters. It replaces KompName in the feature names below.
            Komp2DName = ActDocNameExt
            Komp2DName = Strings.Left(Komp2DName, Len(Komp2DName) - 7)
            ' No drawing found or opened: the component model is saved, but nothing else happens.
            If bolselCompModelStrDrwOpen = False Then
                lstNestSw.Items.Add("Keine Zeichnung für    " & selCompModelName)
                lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ActivatedDoc(lstNestSw)
            ' The target is the top assembly's path with its extension text replaced by SLDDRW,
            ' so the drawing takes the assembly's name. For example, C:\A\Top.SLDASM gives
            ' C:\A\Top.SLDDRW, whether the component is a part or an assembly.
            Dim strZeichZielPfadName As String = Replace(AktDocPfadName, Strings.Right(AktDocPfadName, 6), "SLDDRW")
            ' The component's drawing is activated and saved through IswModel, which then refers
            ' to the drawing.
            swApp.ActivateDoc(selCompModelStrDrw)
            IswDrawing = swApp.ActiveDoc
            IswModel = IswDrawing
            If IswModel.SaveAs(strZeichZielPfadName) = False Then
                lstNestSw.Items.Add("Zeichnung ist nicht gespeichert !    " & strZeichZielPfadName)
                lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ' As in SpeichernAlsNeu, a successful SaveAs is checked against the file on disk as
            ' well.
            If IO.File.Exists(strZeichZielPfadName) = False Then
                lstNestSw.Items.Add("Zeichnung ist nicht gespeichert !    " & strZeichZielPfadName)
                lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ' The top assembly is activated again, and the feature walk uses IswModel as
            ' ActivatedDoc leaves it.
            swApp.ActivateDoc(AktDocPfadName)
            ActivatedDoc(lstNestSw)
            Dim swFeat As Feature = IswModel.FirstFeature
            Dim strFeatNameNeu As String
            Dim strFeatNameAlt As String
            ' The walk visits every feature until GetNextFeature returns Nothing.
            While Not IsNothing(swFeat)

                ' Each feature folder is selected by name and renamed. For example, with KompName
                ' "Blech" and Komp2DName "Top", a folder "Blech-Muster" becomes "Top-Muster". A
                ' name without KompName is set to itself, and each rename is followed by a
                ' rebuild.
                If swFeat.GetTypeName2 = "FtrFolder" Then
                    strFeatNameAlt = swFeat.Name
                    strFeatNameNeu = Replace(strFeatNameAlt, KompName, Komp2DName)

                    IswModel.Extension.SelectByID2(strFeatNameAlt, "FTRFOLDER", 0, 0, 0, False, 0, Nothing, swSelectOption_e.swSelectOptionDefault)
                    IswModel.SelectedFeatureProperties(0, 0, 0, 0, 0, 0, 0, True, False, strFeatNameNeu)
                    lstNestSw.Items.Add("FtrFolder " & swFeat.Name)
                    lstNestSw.Items.Add(strFeatNameAlt & "   " & KompName & "   " & Komp2DName)
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    IswModel.EditRebuild3()
                End If
                ' Derived hole patterns are selected as COMPPATTERN and renamed in the same way.
                If swFeat.GetTypeName2 = "DerivedHolePattern" Then
                    strFeatNameAlt = swFeat.Name
                    strFeatNameNeu = Replace(strFeatNameAlt, KompName, Komp2DName)

                    IswModel.Extension.SelectByID2(strFeatNameAlt, "COMPPATTERN", 0, 0, 0, False, 0, Nothing, swSelectOption_e.swSelectOptionDefault)
                    IswModel.SelectedFeatureProperties(0, 0, 0, 0, 0, 0, 0, True, False, strFeatNameNeu)
                    lstNestSw.Items.Add("DerivedHolePattern " & swFeat.Name)
                    lstNestSw.Items.Add(strFeatNameAlt & "   " & KompName & "   " & Komp2DName)
                    IswModel.EditRebuild3()
                End If
                ' Local linear patterns follow the same rename path, and their log line also uses
                ' the DerivedHolePattern label.
                If swFeat.GetTypeName2 = "LocalLPattern" Then
                    strFeatNameAlt = swFeat.Name
                    strFeatNameNeu = Replace(strFeatNameAlt, KompName, Komp2DName)

                    IswModel.Extension.SelectByID2(strFeatNameAlt, "COMPPATTERN", 0, 0, 0, False, 0, Nothing, swSelectOption_e.swSelectOptionDefault)
                    IswModel.SelectedFeatureProperties(0, 0, 0, 0, 0, 0, 0, True, False, strFeatNameNeu)
                    lstNestSw.Items.Add("DerivedHolePattern " & swFeat.Name)
                    lstNestSw.Items.Add(strFeatNameAlt & "   " & KompName & "   " & Komp2DName)
                    IswModel.EditRebuild3()
                End If
                swFeat = swFeat.GetNextFeature
            End While
        End If
        ' This end message is reached both after the component work and when the selection was not
        ' a component.
        lstNestSw.Items.Add("***************************************************            Fertig !!!             ****************************************")
        lstNestSw.Items.Add("")
        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
    End Sub
#End Region
#Region "DokumentPath"
    ''' <summary>
    ''' Gives the user the active document's folder held in strActDocOrdner. Both options default to
    ''' "True", so with no options given the folder is copied to the clipboard and also opened.
    ''' </summary>
    Private Sub DokumentPath(ByVal ArrEnumName As Array,
                                   ByVal ArrEnumWert As Array,
                                   ByVal ArrEnumbol As Array)

        Try
            Dim strCopy As String = "True"
            Dim strOpen As String = "True"

            For intFor01 As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(intFor01) = "Copy" Then strCopy = ArrEnumWert(intFor01)
                If ArrEnumName(intFor01) = "Open" Then strOpen = ArrEnumWert(intFor01)
            Next

            If strCopy = "True" Then
                My.Computer.Clipboard.SetText(strActDocOrdner)
            End If
            If strOpen = "True" Then
                ' Explorer is started through Shell with the /e switch and the folder path
                ' appended, and it receives focus.
                Shell("explorer.exe /e, " & strActDocOrdner, AppWinStyle.NormalFocus)
            End If
            lstNestSw.Items.Add("")
            lstNestSw.Items.Add("strActDocOrdner: " & strActDocOrdner)
            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

        Catch ex As Exception
            ' Failures here are written to the list rather than shown in a message box.
            lstNestSw.Items.Add("DokumentPath: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)
        End Try

    End Sub
#End Region
#End Region

End Class

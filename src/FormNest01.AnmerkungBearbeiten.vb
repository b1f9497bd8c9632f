' Four drawing-only routines read settings from parallel name and value arrays and apply them to
' views of the active SolidWorks drawing: deleting annotations, deleting center marks and center
' lines, setting tangent-edge display, and setting dimension precision. Each routine first checks
' that the document is a drawing and casts IswModel to IDrawingDoc. Each routine sets
' swApp.CommandInProgress while it works, clears it on both the normal and the exception path, and
' writes progress and errors to lstNestSw. They share form state: ArrViews and strBlatt are walked
' in step, so view J is activated on sheet strBlatt(J), and strBlattAkt is reactivated at the end
' of a normal run. When strBereichPub is "Selected", the parallel objSelObj and lngSelectedType
' arrays replace the view walk in the routines that support that scope.
Imports System.IO.DirectoryInfo
Imports SolidWorks
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes annotations per view by type. An annotation's GetType value I (1 to 19) indexes
    ''' ArrEnumWert directly, so the value array must be laid out by annotation type number and
    ''' reach at least index 19. A value of "True" selects every annotation of that type,
    ''' "Ungebundene" selects only dangling ones, and any other value leaves the annotation alone.
    ''' </summary>
    Private Sub AnmerkungBearbeiten(ByVal ArrEnumName As Array, ByVal ArrEnumWert As Array, ByVal ArrEnumbol As Array)
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        IswDrawing = CType(IswModel, IDrawingDoc)

        ' GetUpperBound(0) is -1 only for an empty array; the cursor is reset because the caller
        ' may have set a wait cursor.
        If ArrEnumName.GetUpperBound(0) < 0 Then
            MessageBox.Show("Keine Enumeration !!!")
            Cursor = Cursors.Default
            Exit Sub
        End If


        Dim swActView As IView
        Dim bSelected As Boolean
        Dim swAnn As IAnnotation
        Dim swSelMgr As SelectionMgr
        Dim swSelDatenBl As SelectData
        Dim swModelDocExt As IModelDocExtension
        Dim I As Integer
        Dim ViewName As String

        swSelMgr = IswModel.SelectionManager
        swSelDatenBl = swSelMgr.CreateSelectData
        swModelDocExt = IswModel.Extension

        Try
            ' The flag is turned on only if it is off, and it is turned off again on both exit
            ' paths below, so SolidWorks is not left flagged after the run.
            If swApp.CommandInProgress = False Then
                swApp.CommandInProgress = True
            End If

            ' This routine walks whole views only, so the 'Selected' scope produces a notice and
            ' changes nothing.
            If strBereichPub = "Selected" Then
                lstNestSw.Items.Add("..........................................................................................")
                lstNestSw.Items.Add("Makro: AnmerkungBearbeiten  funcioniert nicht mit dem Bereich 'Selected'")
                lstNestSw.Items.Add("...........................................................................................")
            Else

                For J As Integer = 0 To ArrViews.GetUpperBound(0)
                    'Select View
                    IswDrawing.ActivateSheet(strBlatt(J))
                    ' Reset for each view, so the first Select3 call passes Append=False and
                    ' replaces any earlier selection, and later calls append to it; for example,
                    ' the first match selects alone, and the second is added beside it.
                    bSelected = False

                    ViewName = ArrViews(J).GetName2
                    ' If the view cannot be activated, nothing is selected, bSelected stays False,
                    ' and the delete below is skipped.
                    If IswDrawing.ActivateView(ViewName) = True Then
                        swActView = IswDrawing.ActiveDrawingView
                        lstNestSw.Items.Add(" ActView.GetName2:   " & swActView.GetName2)

                        swAnn = swActView.GetFirstAnnotation3
                        While Not swAnn Is Nothing
                            lstNestSw.Items.Add("     Annonation GetType:   " & swAnn.GetType)
                            For I = 1 To 19
                                If swAnn.GetType = I Then
                                    lstNestSw.Items.Add("swAnn.GetType = " & swAnn.GetType & "    J = " & I & "   ArrEnumName:   " & ArrEnumName(I) & "       ArrEnumWert: " & ArrEnumWert(I))
                                    Select Case ArrEnumWert(I)
                                        Case "True"
                                            If swAnn.Select3(bSelected, swSelDatenBl) Then
                                                bSelected = True
                                            End If
                                        Case "Ungebundene"
                                            If swAnn.IsDangling = True Then
                                                If swAnn.Select3(bSelected, swSelDatenBl) Then
                                                    bSelected = True
                                                End If
                                            End If
                                    End Select
                                End If
                            Next

                            ' Deletion waits until the whole chain has been walked, so the list
                            ' being traversed is not changed mid-walk.
                            swAnn = swAnn.GetNext3

                        End While


                    Else
                        lstNestSw.Items.Add(ArrViews(J).GetName2 & "  ist nicht activieret!!!")
                    End If

                    ' One EditDelete removes everything gathered in this view, and the call is
                    ' skipped when nothing was selected so that no unrelated selection is deleted.
                    If bSelected = True Then
                        IswModel.EditDelete()
                    End If

                Next J

            End If

            ' Returns the user to the sheet that was active before the run.
            IswDrawing.ActivateSheet(strBlattAkt)
            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If

        Catch ex As Exception
            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If
            lstNestSw.Items.Add("AnmerkungBearbeiten: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes center marks and center lines per view. Unlike AnmerkungBearbeiten, it looks up its
    ''' two settings by the names "Mittelkreuze" and "Mittellinie" rather than by position, then
    ''' applies the same "True" / "Ungebundene" rule and the same per-view EditDelete.
    ''' </summary>
    Private Sub MittelKreuze(ByVal ArrEnumName As Array, ByVal ArrEnumWert As Array, ByVal ArrEnumbol As Array)
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        IswDrawing = CType(IswModel, IDrawingDoc)

        ' ArrViews is indexed in the loop below, so an empty view list stops the run here.
        If IsNothing(ArrViews) Then
            lstNestSw.Items.Add("ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        If ArrEnumName.GetUpperBound(0) < 0 Then
            MessageBox.Show("Keine Enumeration !!!")
            Cursor = Cursors.Default
            Exit Sub
        End If

        Dim strCL As String = ""
        Dim strML As String = ""
        ' If a name occurs twice, the later value wins; if it is missing, the empty string matches
        ' no Case, so that kind of element is never selected.
        For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
            If ArrEnumName(i) = "Mittelkreuze" Then strCL = ArrEnumWert(i)
            If ArrEnumName(i) = "Mittellinie" Then strML = ArrEnumWert(i)
        Next

        Dim swActView As IView
        Dim swCM As ICenterMark
        Dim swCL As ICenterLine
        Dim bSelected As Boolean
        Dim swAnn As IAnnotation
        Dim swAnn2 As IAnnotation
        Dim swSelMgr As SelectionMgr
        Dim swSelDatenBl As SelectData
        Dim swModelDocExt As IModelDocExtension

        swSelMgr = IswModel.SelectionManager
        swSelDatenBl = swSelMgr.CreateSelectData
        swModelDocExt = IswModel.Extension

        Try
            If swApp.CommandInProgress = False Then
                swApp.CommandInProgress = True
            End If

            For J As Integer = 0 To ArrViews.GetUpperBound(0)
                'Select View
                IswDrawing.ActivateSheet(strBlatt(J))
                bSelected = False

                If IswDrawing.ActivateView(ArrViews(J).GetName2) = True Then
                    swActView = IswDrawing.ActiveDrawingView

                    ' This diagnostic pass only logs every annotation's type and dangling state;
                    ' it selects nothing.
                    swAnn2 = swActView.GetFirstAnnotation3
                    While Not swAnn2 Is Nothing
                        lstNestSw.Items.Add("     Annonation GetType:   " & swAnn2.GetType)
                        lstNestSw.Items.Add("     Annonation isdangling:   " & swAnn2.IsDangling)
                        swAnn2 = swAnn2.GetNext3
                    End While

                    lstNestSw.Items.Add(" ActView.GetName2:   " & swActView.GetName2)


                    'Mittelkreuz bearbeiten
                    swCM = swActView.GetFirstCenterMark
                    While Not swCM Is Nothing
                        ' Center marks expose Select3 and IsDangling only through their annotation
                        ' object.
                        swAnn = swCM.GetAnnotation
                        ' The append flag is shared with the center-line loop below, so marks and
                        ' lines of one view end up in the same selection and are deleted together.
                        Select Case strCL
                            Case "True"
                                If swAnn.Select3(bSelected, swSelDatenBl) Then
                                    bSelected = True
                                End If
                            Case "Ungebundene"
                                If swAnn.IsDangling = True Then
                                    If swAnn.Select3(bSelected, swSelDatenBl) Then
                                        bSelected = True
                                    End If
                                End If
                        End Select
                        swCM = swCM.GetNext
                    End While

                    'Mittellinie bearbeiten
                    swCL = swActView.GetFirstCenterLine
                    While Not swCL Is Nothing
                        ' The same rule is applied as for center marks, but it is driven by strML.
                        swAnn = swCL.GetAnnotation
                        Select Case strML
                            Case "True"
                                If swAnn.Select3(bSelected, swSelDatenBl) Then
                                    bSelected = True
                                End If
                            Case "Ungebundene"
                                If swAnn.IsDangling = True Then
                                    If swAnn.Select3(bSelected, swSelDatenBl) Then
                                        bSelected = True
                                    End If
                                End If
                        End Select
                        swCL = swCL.GetNext
                    End While

                Else
                    lstNestSw.Items.Add(ArrViews(J).GetName2 & "  ist nicht activieret!!!")
                End If

                ' The delete covers both center marks and center lines of this view and is skipped
                ' if neither produced a selection.
                If bSelected = True Then
                    IswModel.EditDelete()
                End If
            Next J

            IswDrawing.ActivateSheet(strBlattAkt)
            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If
        Catch ex As Exception
            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If
            lstNestSw.Items.Add("MittelKreuze: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets tangent-edge display on drawing views. It reads "KantenTyp" and "LinieTyp" as integers,
    ''' passes the line type to SetUserPreferenceInteger and the edge type to
    ''' SetDisplayTangentEdges2, and works either on the selected drawing views or on every view in
    ''' ArrViews.
    ''' </summary>
    Private Sub AnsichtTangentialeKante(ByVal ArrEnumName As Array, ByVal ArrEnumWert As Array, ByVal ArrEnumbol As Array)
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        IswDrawing = CType(IswModel, IDrawingDoc)

        Dim bRet As Boolean
        Try
            If swApp.CommandInProgress = False Then
                swApp.CommandInProgress = True
            End If

            ' Both defaults are "1000", so a missing setting sends 1000 to the API call.
            Dim LinieTangenzial As String
            LinieTangenzial = "1000"
            Dim LinieStyleName As String
            LinieStyleName = "1000"

            For J As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(J) = "KantenTyp" Then LinieTangenzial = ArrEnumWert(J)
                If ArrEnumName(J) = "LinieTyp" Then LinieStyleName = ArrEnumWert(J)
            Next

            ' CInt throws on non-numeric text such as "0~0", and the Catch block then ends the
            ' whole run.
            Dim intKantenTyp As Integer = CInt(LinieTangenzial)
            Dim intLinieTyp As Integer = CInt(LinieStyleName)
            Dim swActView As IView

            Select Case strBereichPub
                Case "Selected"
                    ' objSelObj and lngSelectedType are parallel: entry i is the object and its
                    ' selection type, and only drawing views are acted on.
                    For i As Integer = 0 To objSelObj.GetUpperBound(0)
                        lstNestSw.Items.Add(lngSelectedType(i))
                        If lngSelectedType(i) = swSelectType_e.swSelDRAWINGVIEWS Then
                            swActView = objSelObj(i)
                            lstNestSw.Items.Add(" ActView.GetName2:   " & swActView.GetName2)

                            ' The preference is written through IswModel.Extension, not through
                            ' the view, so each matching view writes the same document-level value
                            ' again.
                            bRet = IswModel.Extension.SetUserPreferenceInteger(70, swUserPreferenceOption_e.swDetailingNoOptionSpecified, intLinieTyp)
                            swActView.SetDisplayTangentEdges2(intKantenTyp)
                        End If
                    Next

                Case Else

                    ' Without the 'Selected' scope, every view in ArrViews is activated in turn on
                    ' its sheet before it is changed.
                    For J As Integer = 0 To ArrViews.GetUpperBound(0)
                        'Select View
                        IswDrawing.ActivateSheet(strBlatt(J))

                        If IswDrawing.ActivateView(ArrViews(J).GetName2) = True Then
                            swActView = IswDrawing.ActiveDrawingView
                            lstNestSw.Items.Add(" ActView.GetName2:   " & swActView.GetName2)

                            bRet = IswModel.Extension.SetUserPreferenceInteger(70, swUserPreferenceOption_e.swDetailingNoOptionSpecified, intLinieTyp)
                            swActView.SetDisplayTangentEdges2(intKantenTyp)
                        Else
                            lstNestSw.Items.Add(ArrViews(J).GetName2 & "  ist nicht activieret!!!")
                        End If

                    Next J

            End Select

            IswDrawing.ActivateSheet(strBlattAkt)

            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If
        Catch ex As Exception
            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If
            lstNestSw.Items.Add("AnsichtTangentialeKante: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets dimension precision through SetPrecision3. It collects four integers by name, each
    ''' defaulting to -1; "UseDoc" = "True" forces all four to -2. It then applies them to the
    ''' selected dimensions or to every display dimension in each view, and finally clears the
    ''' selection and rebuilds.
    ''' </summary>
    Private Sub BemassungGenauigkeit(ByVal ArrEnumName As Array, ByVal ArrEnumWert As Array, ByVal ArrEnumbol As Array)
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        IswDrawing = CType(IswModel, IDrawingDoc)

        Dim vDispDimArr As Object

        Try
            If swApp.CommandInProgress = False Then
                swApp.CommandInProgress = True
            End If

            Dim swDispDim As IDisplayDimension

            Dim UseDoc As String = ""
            Dim Primary As Integer = -1
            Dim Dual As Integer = -1
            Dim PrimaryTol As Integer = -1
            Dim DualTol As Integer = -1

            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
                ' This skip also applies to UseDoc, so a "0~0" UseDoc leaves it empty and
                ' therefore not "True".
                If ArrEnumWert(i) = "0~0" Then Continue For
                If ArrEnumName(i) = "UseDoc" Then UseDoc = ArrEnumWert(i)
                ' Assigning the string value to an Integer converts it implicitly. "0~0" (nicht
                ' aktualisieren) is skipped above and keeps -1. Other non-numeric text throws,
                ' and the Catch block handles it.
                If ArrEnumName(i) = "Primary" Then Primary = ArrEnumWert(i)
                If ArrEnumName(i) = "Dual" Then Dual = ArrEnumWert(i)
                If ArrEnumName(i) = "PrimaryTol" Then PrimaryTol = ArrEnumWert(i)
                If ArrEnumName(i) = "DualTol" Then DualTol = ArrEnumWert(i)
            Next

            ' The override runs after the loop, so it wins over any explicit values; for example,
            ' Primary "3" with UseDoc "True" ends as -2.
            If UseDoc = "True" Then
                Primary = -2
                Dual = -2
                PrimaryTol = -2
                DualTol = -2
            End If


            Select Case strBereichPub
                Case "Selected"
                    For i As Integer = 0 To objSelObj.GetUpperBound(0)
                        lstNestSw.Items.Add(lngSelectedType(i))
                        ' Only entries whose selection type is a dimension are cast and changed;
                        ' other selected objects are only logged.
                        If lngSelectedType(i) = swSelectType_e.swSelDIMENSIONS Then
                            swDispDim = objSelObj(i)
                            lstNestSw.Items.Add(" DispDim.GetNameForSelection:   " & swDispDim.GetNameForSelection)
                            swDispDim.SetPrecision3(Primary, Dual, PrimaryTol, DualTol)
                        End If
                    Next

                Case Else


                    For J As Integer = 0 To ArrViews.GetUpperBound(0)
                        'Select View
                        Dim swActView As IView


                        IswDrawing.ActivateSheet(strBlatt(J))

                        ' Views that fail to activate are skipped silently here, unlike in the
                        ' other routines.
                        If IswDrawing.ActivateView(ArrViews(J).GetName2) = True Then
                            swActView = IswDrawing.ActiveDrawingView
                            ' A view without dimensions can return Nothing, which is guarded
                            ' before UBound is taken.
                            vDispDimArr = swActView.GetDisplayDimensions()
                            If IsNothing(vDispDimArr) = False Then
                                For I As Integer = 0 To UBound(vDispDimArr)

                                    swDispDim = vDispDimArr(I)
                                    swDispDim.SetPrecision3(Primary, Dual, PrimaryTol, DualTol)

                                Next
                            End If
                        End If

                    Next J

            End Select

            ' After the sheet is restored, the selection is cleared and the model is rebuilt so
            ' that the changed precisions are regenerated in the drawing.
            IswDrawing.ActivateSheet(strBlattAkt)
            IswModel.ClearSelection2(True)
            IswModel.EditRebuild3()

            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If
        Catch ex As Exception
            ' The error path only resets the flag and logs; the sheet restore, the selection clear
            ' and the rebuild above are not run.
            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If
            lstNestSw.Items.Add("BemassungGenauigkeit: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub

End Class

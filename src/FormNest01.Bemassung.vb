' Applies dimension settings to a SolidWorks drawing: arrow side, arrowhead style, dimension text
' and text centering. Each method first refuses anything but a drawing. It then reads its settings
' from two parallel arrays, where ArrEnumName holds a key and ArrEnumWert its value. It works
' either on the dimensions held in the form's selection arrays (when strBereichPub is "Selected")
' or on every display dimension in the views listed in ArrViews, activating sheet strBlatt(i)
' before view i. The application's CommandInProgress flag is raised around the edits; afterwards
' the sheet named by strBlattAkt is reactivated, the selection cleared and the model rebuilt, and
' failures appear only as lines in lstNestSw.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class FormNest01
    Inherits Form


    ''' <summary>
    ''' Sets which side the arrows of each dimension lie on. A "Pfeilseite" value of 0 to 3 is
    ''' copied straight to ArrowSide. For "5" the side is chosen per dimension by comparing its
    ''' printed length with a threshold built from the sheet's adjustment value. Any other value
    ''' leaves ArrowSide as it was.
    ''' </summary>
    Private Sub BemassungPfeilseiteEinstellen(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        ' Drawings only: the cast to IDrawingDoc on the next line depends on this check.
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        ' IswDrawing is shared with the other methods of this class, and each of them reassigns it
        ' after the same drawing check.
        IswDrawing = IswModel
        ' strBlatt and ArrViews are read together by index further down, so both must exist before
        ' any dimension is visited.
        If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
            lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        Dim strPfeilSeit As String = ""
        Dim A0 As String = ""
        Dim A1 As String = ""
        Dim A2 As String = ""
        Dim A3 As String = ""
        Dim A4 As String = ""

        Dim DoubA0 As Double
        Dim DoubA1 As Double
        Dim DoubA2 As Double
        Dim DoubA3 As Double
        Dim DoubA4 As Double

        Try
            ' Keys must match exactly, and if a key occurs twice the later value wins. ArrEnumWert
            ' must be at least as long as ArrEnumName.
            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Pfeilseite" Then strPfeilSeit = ArrEnumWert(i)
                ' Dots become commas, and the adjustments are read as decimal-comma numbers
                ' whatever the system's culture.
                If ArrEnumName(i) = "Anpassung A0" Then A0 = Replace(ArrEnumWert(i), ".", ",")
                If ArrEnumName(i) = "Anpassung A1" Then A1 = Replace(ArrEnumWert(i), ".", ",")
                If ArrEnumName(i) = "Anpassung A2" Then A2 = Replace(ArrEnumWert(i), ".", ",")
                If ArrEnumName(i) = "Anpassung A3" Then A3 = Replace(ArrEnumWert(i), ".", ",")
                If ArrEnumName(i) = "Anpassung A4" Then A4 = Replace(ArrEnumWert(i), ".", ",")

            Next

            ' All five adjustments must be present and numeric. A missing key leaves "", the
            ' parse throws, and the method exits before any dimension is touched.
            DoubA0 = Double.Parse(A0, Globalization.CultureInfo.GetCultureInfo("de-DE"))
            DoubA1 = Double.Parse(A1, Globalization.CultureInfo.GetCultureInfo("de-DE"))
            DoubA2 = Double.Parse(A2, Globalization.CultureInfo.GetCultureInfo("de-DE"))
            DoubA3 = Double.Parse(A3, Globalization.CultureInfo.GetCultureInfo("de-DE"))
            DoubA4 = Double.Parse(A4, Globalization.CultureInfo.GetCultureInfo("de-DE"))

        Catch ex As Exception
            ' A parse failure ends the method here, before CommandInProgress is raised, so there
            ' is no flag to reset.
            lstNestSw.Items.Add("BemassungPfeilseiteEinstellen AnpassungsWerte stimmen nicht !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub

        End Try


        Try

            ' The flag stays raised for the duration of the edits and is lowered again on both the
            ' normal path and the error path.
            If swApp.CommandInProgress = False Then swApp.CommandInProgress = True
            Dim strDispDimName() As String = Nothing
            ' doubScale is the document preference read with index 26; it multiplies the base
            ' width of 1400 when the threshold A is built for each view.
            Dim doubScale As Double = IswModel.Extension.GetUserPreferenceDouble(26, swUserPreferenceOption_e.swDetailingNoOptionSpecified)
            Dim intCounter As Integer = -1
            Dim DispDimen As IDisplayDimension
            ' In this mode only selected dimensions change. Their selection names are gathered
            ' first because the views are walked afterwards, and each dimension found there is
            ' matched against these names.
            If strBereichPub = "Selected" Then

                ' objSelObj and lngSelectedType are parallel: the type at index i says whether the
                ' object at index i is a dimension, and other selected objects are skipped.
                For i As Integer = 0 To objSelObj.GetUpperBound(0)
                    lstNestSw.Items.Add(lngSelectedType(i))
                    If lngSelectedType(i) = swSelectType_e.swSelDIMENSIONS Then
                        intCounter += 1

                        ' The name array grows by one for each selected dimension. If no selected
                        ' object is a dimension, it stays Nothing and the per-view loop changes
                        ' nothing. Selected dimensions are found again in the views by their
                        ' selection name.
                        ReDim Preserve strDispDimName(intCounter)
                        DispDimen = objSelObj(i)
                        strDispDimName(intCounter) = DispDimen.GetNameForSelection
                        lstNestSw.Items.Add(" DispDim.GetNameForSelection:   " & DispDimen.GetNameForSelection)
                        lstNestSw.Items.Add(" DispDim.Scale2:   " & DispDimen.Scale2)
                    End If
                Next

            End If
            ' View i lies on sheet strBlatt(i), which must be active before the view can be
            ' activated by name. A view that fails to activate is skipped without a message.
            For i As Integer = 0 To ArrViews.GetUpperBound(0)
                IswDrawing.ActivateSheet(strBlatt(i))
                ' Einstellungen für 2D Zeichnung
                If IswDrawing.ActivateView(ArrViews(i).GetName2) Then

                    Dim swview As IView = IswDrawing.ActiveDrawingView
                    Dim swSheet As ISheet = swview.Sheet
                    Dim oObjects As Object = swSheet.GetProperties2
                    ' The first entry of the sheet properties is the sheet type that picks the
                    ' adjustment below.
                    Dim Blattstyp As Integer = oObjects(0)
                    Dim A As Double = 0
                    ' Sheet type 11 takes the A0 adjustment, 10 takes A1, 9 takes A2, 8 takes A3
                    ' and 7 takes A4. Any other type keeps 0, so its threshold is plain doubScale
                    ' * 1400.
                    If Blattstyp = 11 Then A = DoubA0

                    If Blattstyp = 10 Then A = DoubA1
                    If Blattstyp = 9 Then A = DoubA2

                    If Blattstyp = 8 Then A = DoubA3
                    If Blattstyp = 7 Then A = DoubA4


                    ' 1400 ist die standartbreite des Doc, dazu muss 1400*1.8 der Faktor ist eingestellt in den Optionen

                    A = doubScale * 1400 * (1.0 + A / 1000)


                    ' The adjustment counts in thousandths. With doubScale 1, an adjustment of 50
                    ' gives 1400 * 1.05 = 1470 and -200 gives 1400 * 0.8 = 1120. The view scale
                    ' read here turns each dimension value into its printed size.
                    Dim doubViewScale As Double = swview.ScaleDecimal
                    lstNestSw.Items.Add("ArrViews(i).GetName2" & ArrViews(i).GetName2)
                    Dim ArrDispDim As Object = swview.GetDisplayDimensions()
                    If Not IsNothing(ArrDispDim) Then

                        ' Every display dimension of the active view is visited in both modes; the
                        ' mode only decides which of them are changed.
                        For ii As Integer = 0 To UBound(ArrDispDim)
                            DispDimen = ArrDispDim(ii)

                            Dim intDispDimTyp As Integer = DispDimen.Type2
                            ' A dimension is changed once for every stored name it matches, so a
                            ' name stored twice applies the same setting twice.
                            If strBereichPub = "Selected" Then
                                If Not IsNothing(strDispDimName) Then

                                    For ix As Integer = 0 To strDispDimName.GetUpperBound(0)
                                        If strDispDimName(ix) = DispDimen.GetNameForSelection Then
                                            If Not IsNothing(DispDimen) Then
                                                If strPfeilSeit = "0" Then DispDimen.ArrowSide = 0
                                                If strPfeilSeit = "1" Then DispDimen.ArrowSide = 1
                                                If strPfeilSeit = "2" Then DispDimen.ArrowSide = 2
                                                If strPfeilSeit = "3" Then DispDimen.ArrowSide = 3
                                                ' Automatic mode: the arrows go to side 1 only when
                                                ' the dimension is of type 2 and prints shorter than
                                                ' A. Every other dimension in this branch gets side
                                                ' 0.
                                                If strPfeilSeit = "5" Then

                                                    Dim iDimension As IDimension = DispDimen.GetDimension2(0)
                                                    lstNestSw.Items.Add("intDispDimTyp: " & intDispDimTyp)
                                                    ' Only the first dimension value is used. Example: a
                                                    ' value of 20 in a view at scale 0.5 prints as 10,
                                                    ' which is below a threshold of 1470, so a type-2
                                                    ' dimension gets side 1.
                                                    Dim doubDispSizePrintAbstand As Double = iDimension.Value * doubViewScale

                                                    If doubDispSizePrintAbstand < A And intDispDimTyp = 2 Then
                                                        DispDimen.ArrowSide = 1
                                                    Else
                                                        DispDimen.ArrowSide = 0
                                                    End If
                                                End If
                                            End If

                                        End If

                                    Next
                                End If

                            Else
                                ' Without a selection, every dimension in every listed view is
                                ' changed.
                                If Not IsNothing(DispDimen) Then


                                    If strPfeilSeit = "0" Then DispDimen.ArrowSide = 0
                                    If strPfeilSeit = "1" Then DispDimen.ArrowSide = 1
                                    If strPfeilSeit = "2" Then DispDimen.ArrowSide = 2
                                    If strPfeilSeit = "3" Then DispDimen.ArrowSide = 3
                                    If strPfeilSeit = "5" Then

                                        Dim iDimension As IDimension = DispDimen.GetDimension2(0)
                                        Dim doubDispSizePrintAbstand As Double = iDimension.Value * doubViewScale
                                        lstNestSw.Items.Add("intDispDimTyp: " & intDispDimTyp)
                                        ' Unlike the selected branch, dimensions of other types
                                        ' keep their arrow side here instead of being set to 0.
                                        If intDispDimTyp = 2 Then


                                            If doubDispSizePrintAbstand < A Then
                                                DispDimen.ArrowSide = 1
                                            Else
                                                DispDimen.ArrowSide = 0
                                            End If

                                        End If

                                    End If
                                End If


                            End If

                        Next

                    End If
                End If

            Next

            ' Returning to strBlattAkt leaves the user on the sheet that was active before the
            ' view loop switched sheets.
            IswDrawing.ActivateSheet(strBlattAkt)
            IswModel.ClearSelection2(True)

            ' A single rebuild follows all the edits rather than one per view.
            IswModel.EditRebuild3()

            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False

        Catch ex As Exception
            ' A failure part-way leaves the dimensions already changed as they are; only the flag
            ' is reset and a line is logged.
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False

            lstNestSw.Items.Add("BemassungPfeilseiteEinstellen  !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
        End Try
    End Sub

    ''' <summary>
    ''' Sets the arrowhead style of dimensions. "UseDoc" becomes the first argument of
    ''' SetArrowHeadStyle2, and "Arrow1" and "Arrow2" become the two style numbers. The style is
    ''' applied to the selected dimensions or to every dimension of the listed views.
    ''' </summary>
    Private Sub BemassungPfeileTyp(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        IswDrawing = IswModel
        Dim boolArrowHead As Boolean
        Try

            If swApp.CommandInProgress = False Then swApp.CommandInProgress = True

            Dim strUseDoc As String = ""
            Dim strBereich As String = ""
            Dim Arrow1 As String = ""
            Dim Arrow2 As String = ""

            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "UseDoc" Then strUseDoc = ArrEnumWert(i)
                If ArrEnumName(i) = "Bereich" Then strBereich = ArrEnumWert(i)
                If ArrEnumName(i) = "Arrow1" Then Arrow1 = ArrEnumWert(i)
                If ArrEnumName(i) = "Arrow2" Then Arrow2 = ArrEnumWert(i)
            Next
            ' Only the exact strings "True" and "False" are recognised; anything else leaves
            ' boolArrowHead at its default of False.
            If strUseDoc = "True" Then boolArrowHead = True
            If strUseDoc = "False" Then boolArrowHead = False

            ' Both arrow values must convert to integers. An empty or non-numeric value throws
            ' here, before any dimension is changed, and the catch below lowers the command flag.
            Dim IArrow1 As Integer = CInt(Arrow1)
            Dim IArrow2 As Integer = CInt(Arrow2)

            ' The form-wide strBereichPub decides the scope. "Selected" uses the selection arrays,
            ' and any other value means all listed views.
            Select Case strBereichPub
                Case "Selected"

                    For i As Integer = 0 To objSelObj.GetUpperBound(0)
                        lstNestSw.Items.Add(lngSelectedType(i))
                        If lngSelectedType(i) = swSelectType_e.swSelDIMENSIONS Then
                            Dim DispDimen As IDisplayDimension = objSelObj(i)
                            lstNestSw.Items.Add(" DispDim.GetNameForSelection:   " & DispDimen.GetNameForSelection)
                            DispDimen.SetArrowHeadStyle2(boolArrowHead, IArrow1, IArrow2)
                        End If
                    Next
                Case Else
                    ' Each dimension of every view that can be activated gets the same style,
                    ' whatever its dimension type.
                    For i As Integer = 0 To ArrViews.GetUpperBound(0)
                        IswDrawing.ActivateSheet(strBlatt(i))
                        ' Einstellungen für 2D Zeichnung
                        If IswDrawing.ActivateView(ArrViews(i).GetName2) Then

                            Dim swview As IView = IswDrawing.ActiveDrawingView
                            Dim ArrDispDim As Object = swview.GetDisplayDimensions

                            If Not IsNothing(ArrDispDim) Then

                                For ii As Integer = 0 To UBound(ArrDispDim)
                                    Dim DispDimen As IDisplayDimension = ArrDispDim(ii)
                                    DispDimen.SetArrowHeadStyle2(boolArrowHead, IArrow1, IArrow2)
                                Next

                            End If

                        End If
                    Next
            End Select

            IswDrawing.ActivateSheet(strBlattAkt)
            IswModel.ClearSelection2(True)
            IswModel.EditRebuild3()
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False

        Catch ex As Exception
            ' The exception message is appended to the log line so the cause shows in the list.
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False

            lstNestSw.Items.Add("BemassungPfeileTyp: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Writes dimension text parts from five settings. A part whose value is the marker "0~0" is
    ''' left untouched. Any other value is written: "Nur Text", "Prefix", "Suffix" and "Text oben"
    ''' go to SetText slots 0 to 3, and "Text unten" goes through SetLowerText.
    ''' </summary>
    Private Sub BemassungText(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        IswDrawing = IswModel
        Dim strNurText As String = ""
        Dim strPrefix As String = ""
        Dim strSuffix As String = ""
        Dim strText1 As String = ""
        Dim strText2 As String = ""


        Try
            If swApp.CommandInProgress = False Then swApp.CommandInProgress = True


            ' A key missing from the settings leaves its string empty, which is not "0~0", so that
            ' part is overwritten with empty text.
            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
                ' Anzeige Nurtext Auswert.
                If ArrEnumName(i) = "Nur Text" Then strNurText = ArrEnumWert(i)
                If ArrEnumName(i) = "Prefix" Then strPrefix = ArrEnumWert(i)
                If ArrEnumName(i) = "Suffix" Then strSuffix = ArrEnumWert(i)
                If ArrEnumName(i) = "Text oben" Then strText1 = ArrEnumWert(i)
                If ArrEnumName(i) = "Text unten" Then strText2 = ArrEnumWert(i)


            Next

            Select Case strBereichPub
                Case "Selected"

                    For i As Integer = 0 To objSelObj.GetUpperBound(0)
                        lstNestSw.Items.Add(lngSelectedType(i))
                        If lngSelectedType(i) = swSelectType_e.swSelDIMENSIONS Then
                            Dim DispDimen As IDisplayDimension = objSelObj(i)
                            lstNestSw.Items.Add(" DispDim.GetNameForSelection:   " & DispDimen.GetNameForSelection)
                            ' The null check comes after the first use of DispDimen on the line
                            ' above, so a missing object has already raised an error by this
                            ' point.
                            If Not IsNothing(DispDimen) Then
                                If strNurText <> "0~0" Then DispDimen.SetText(0, strNurText)
                                If strPrefix <> "0~0" Then DispDimen.SetText(1, strPrefix)
                                If strSuffix <> "0~0" Then DispDimen.SetText(2, strSuffix)
                                If strText1 <> "0~0" Then DispDimen.SetText(3, strText1)
                                If strText2 <> "0~0" Then DispDimen.SetLowerText(strText2)

                            End If
                        End If
                    Next
                Case Else
                    'Schleife Blaetter
                    For i As Integer = 0 To ArrViews.GetUpperBound(0)
                        IswDrawing.ActivateSheet(strBlatt(i))
                        ' Einstellungen für 2D Zeichnung
                        If IswDrawing.ActivateView(ArrViews(i).GetName2) Then

                            Dim swview As IView = IswDrawing.ActiveDrawingView
                            Dim ArrDispDim As Object = swview.GetDisplayDimensions

                            If Not IsNothing(ArrDispDim) Then

                                For ii As Integer = 0 To UBound(ArrDispDim)
                                    Dim DispDimen As IDisplayDimension = ArrDispDim(ii)
                                    ' The same writes are repeated for every dimension of the
                                    ' view, so each written part ends up identical across all of
                                    ' them.
                                    If Not IsNothing(DispDimen) Then
                                        If strNurText <> "0~0" Then DispDimen.SetText(0, strNurText)
                                        If strPrefix <> "0~0" Then DispDimen.SetText(1, strPrefix)
                                        If strSuffix <> "0~0" Then DispDimen.SetText(2, strSuffix)
                                        If strText1 <> "0~0" Then DispDimen.SetText(3, strText1)
                                        If strText2 <> "0~0" Then DispDimen.SetLowerText(strText2)

                                    End If
                                Next

                            End If

                        End If
                    Next


            End Select

            IswDrawing.ActivateSheet(strBlattAkt)
            IswModel.ClearSelection2(True)
            IswModel.EditRebuild3()


            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False

        Catch ex As Exception
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            lstNestSw.Items.Add("BemassungText: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Turns text centering on or off for dimensions. Only the exact "Zentriert" value "True" turns
    ''' it on. Any other value, or a missing key, writes False to CenterText on every affected
    ''' dimension.
    ''' </summary>
    Private Sub BemassungTextZentrieren(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        IswDrawing = IswModel
        Dim bolCenteret As Boolean
        Dim strCenteret As String = ""
        Dim strBereich As String = ""


        Try
            If swApp.CommandInProgress = False Then swApp.CommandInProgress = True

            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)



                If ArrEnumName(i) = "Bereich" Then strBereich = ArrEnumWert(i)
                If ArrEnumName(i) = "Zentriert" Then strCenteret = ArrEnumWert(i)

            Next

            If strCenteret = "True" Then bolCenteret = True

            Select Case strBereichPub
                Case "Selected"

                    For i As Integer = 0 To objSelObj.GetUpperBound(0)
                        lstNestSw.Items.Add(lngSelectedType(i))
                        If lngSelectedType(i) = swSelectType_e.swSelDIMENSIONS Then
                            Dim DispDimen As IDisplayDimension = objSelObj(i)
                            lstNestSw.Items.Add(" DispDim.GetNameForSelection:   " & DispDimen.GetNameForSelection)
                            ' In this mode each selected dimension gets the flag directly, and the
                            ' views are not visited.
                            DispDimen.CenterText = bolCenteret
                        End If
                    Next
                Case Else
                    'Schleife Blaetter
                    For i As Integer = 0 To ArrViews.GetUpperBound(0)
                        IswDrawing.ActivateSheet(strBlatt(i))
                        ' Einstellungen für 2D Zeichnung
                        If IswDrawing.ActivateView(ArrViews(i).GetName2) Then

                            Dim swview As IView = IswDrawing.ActiveDrawingView
                            Dim ArrDispDim As Object = swview.GetDisplayDimensions


                            If Not IsNothing(ArrDispDim) Then

                                For ii As Integer = 0 To UBound(ArrDispDim)
                                    Dim DispDimen As IDisplayDimension = ArrDispDim(ii)
                                    ' Here the flag is written to every display dimension of each
                                    ' view that could be activated.
                                    DispDimen.CenterText = bolCenteret

                                Next

                            End If

                        End If
                    Next
            End Select

            IswDrawing.ActivateSheet(strBlattAkt)
            IswModel.ClearSelection2(True)
            IswModel.EditRebuild3()

            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False

        Catch ex As Exception
            ' Dimensions changed before an error keep the new setting; only the flag is lowered
            ' and the message logged.
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            lstNestSw.Items.Add("BemassungTextZentrierent: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub

End Class

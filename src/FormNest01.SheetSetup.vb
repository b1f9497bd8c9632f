' Reconfigures the current sheet of a SolidWorks drawing from a set of named settings, then
' rescales and repositions its views. SheetSetup reads the settings by name, maps a size code to a
' sheet width and height, and derives a new scale denominator by stepping through a fixed table
' from 1 to 500. Before the sheet changes, it records each visible view's scale and its position
' as a fraction of the old sheet size. It then applies the new sheet setup, size, template and
' properties, and rebuilds. Depending on "Bereich", it rescales the views in ArrViews or restores
' the captured views on the new sheet. Old and new values are logged to lstNestSw, and
' swApp.CommandInProgress is held True while the sheet is changed.
Imports System.IO

Partial Public Class FormNest01
    Inherits Form

    ''' <summary>
    ''' ArrEnumWert(j) is the value for ArrEnumName(j), so the value array needs at least the upper
    ''' bound of the name array. A name that appears twice keeps its last value, and a name that is
    ''' absent keeps the default set below.
    ''' </summary>
    Private Sub SheetSetup(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        ' Only drawings are handled; this exit happens before CommandInProgress is touched.
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!! -------------------------------   ")
            Exit Sub
        End If

        Try

            ' Every later way out of the Try resets this to False: the failed template check, the
            ' normal end and the outer Catch.
            If swApp.CommandInProgress = False Then swApp.CommandInProgress = True
            ' If IswModel is not a drawing this cast throws, and the outer Catch logs the message.
            IswDrawing = CType(IswModel, SolidWorks.Interop.sldworks.IDrawingDoc)
            Dim iSheet As SolidWorks.Interop.sldworks.ISheet = IswDrawing.GetCurrentSheet
            Dim strBlatName As String = ""
            ' The size codes are held as strings and compared with numbers below. Without "Blatt
            ' Grosse" or "Vorlage Grosse" settings both stay 8, no size branch matches, and width
            ' and height stay 0.
            Dim intBlattGrosse As String = CStr(8)
            Dim intVorlageGrosse As String = CStr(8)
            Dim strBlattVorlage As String = ""
            Dim strBlattmassAnpassen As String = ""
            Dim strAnsichtmassAnpassen As String = ""
            Dim strBereich As String = strBereichPub

            Dim j As Integer
            ' Each name is tested against every known key, so one entry can set at most one
            ' variable.
            For j = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(j) = "Blattname" Then
                    strBlatName = CStr(ArrEnumWert(j))
                End If
                If ArrEnumName(j) = "Blatt Grosse" Then
                    intBlattGrosse = CInt(ArrEnumWert(j))
                End If
                If ArrEnumName(j) = "Vorlage Grosse" Then
                    intVorlageGrosse = CStr(ArrEnumWert(j))
                End If
                If ArrEnumName(j) = "Blatt Vorlage" Then
                    strBlattVorlage = CStr(ArrEnumWert(j))
                End If
                If ArrEnumName(j) = "Blattmaßstab anpassen" Then
                    strBlattmassAnpassen = CStr(ArrEnumWert(j))
                End If
                If ArrEnumName(j) = "Ansichtmaßstab anpassen" Then
                    strAnsichtmassAnpassen = CStr(ArrEnumWert(j))
                End If
                If ArrEnumName(j) = "Bereich" Then
                    strBereich = CStr(ArrEnumWert(j))
                End If
            Next

            ' The current template name is kept so that "0~0" can fall back to it later.
            Dim StrTemplateNameAlt As String = iSheet.GetTemplateName
            ' "0~0" means keep the current template and skips this check. A missing setting leaves
            ' "", which fails File.Exists and ends the method here.
            If Not File.Exists(strBlattVorlage) And (strBlattVorlage <> "0~0") Then
                MessageBox.Show("strVorlage existiert nicht!!!   " & strBlattVorlage)
                If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                Exit Sub
            End If

            Dim dblWidth As Double
            Dim dblHeight As Double
            ' Codes 0 to 5 choose a width and height and are replaced by the paper-size code
            ' passed to SolidWorks, which also overrides any "Vorlage Grosse" value. Every
            ' replacement is 6 or more, so no later If in this chain fires a second time: 0
            ' becomes 11, and the tests for 1 to 5 then fail. Code 5 gives the only pair that is
            ' higher than it is wide. Any other code, including 100, leaves width and height at 0.
            If intBlattGrosse = 0 Then
                dblWidth = 1.189
                dblHeight = 0.841
                intBlattGrosse = 11
                intVorlageGrosse = 11
            End If
            If intBlattGrosse = 1 Then
                dblWidth = 0.841
                dblHeight = 0.594
                intBlattGrosse = 10
                intVorlageGrosse = 10
            End If
            If intBlattGrosse = 2 Then
                dblWidth = 0.594
                dblHeight = 0.42
                intBlattGrosse = 9
                intVorlageGrosse = 9
            End If
            If intBlattGrosse = 3 Then
                dblWidth = 0.42
                dblHeight = 0.297
                intBlattGrosse = 8
                intVorlageGrosse = 8
            End If
            If intBlattGrosse = 4 Then
                dblWidth = 0.297
                dblHeight = 0.21
                intBlattGrosse = 6
                intVorlageGrosse = 6
            End If
            If intBlattGrosse = 5 Then
                dblWidth = 0.21
                dblHeight = 0.297
                intBlattGrosse = 7
                intVorlageGrosse = 7

            End If

            Dim StrBlattNameAlt As String = iSheet.GetName
            ' The array is read by position: elements 0 and 1 are the size codes, 2 and 3 the
            ' scale numerator and denominator, and 5 and 6 the width and height.
            Dim arrSheetProperties As Array = iSheet.GetProperties2
            Dim PaperSize1alt As Integer = arrSheetProperties(0)
            Dim PaperSize2alt As Integer = arrSheetProperties(1)
            Dim scale1alt As Integer = arrSheetProperties(2)
            Dim scale2alt As Integer = arrSheetProperties(3)
            Dim typealt As Integer = arrSheetProperties(4)
            Dim dblWidthAlt As Double = arrSheetProperties(5)
            Dim dblHeightAlt As Double = arrSheetProperties(6)
            Dim ViewOrigemAlt As Integer = arrSheetProperties(7)
            Dim bolViewOrigemAlt As Boolean = arrSheetProperties(7)
            Dim StrViewPropertAlt As String = iSheet.CustomPropertyView

            lstNestSw.Items.Add("*****")
            lstNestSw.Items.Add("strBlatNameAlt:     " & StrBlattNameAlt)
            lstNestSw.Items.Add("intBlattGrosseAlt:  " & PaperSize1alt)
            lstNestSw.Items.Add("intScale1alt:       " & scale1alt)
            lstNestSw.Items.Add("intScale2alt:       " & scale2alt)
            lstNestSw.Items.Add("strVorlageAlt:      " & StrTemplateNameAlt)
            lstNestSw.Items.Add("dblWidthAlt:        " & dblWidthAlt)
            lstNestSw.Items.Add("dblHeightAlt:       " & dblHeightAlt)
            lstNestSw.Items.Add("strPrropView:       " & StrViewPropertAlt)
            lstNestSw.Items.Add("  ")
            ' Selecting the last item scrolls the log to the newest line.
            lstNestSw.SelectedIndex = (lstNestSw.Items.Count) - 1

            ' Only the denominator is ever stepped; the sheet numerator is passed on unchanged.
            Dim scale1new As Integer = scale1alt
            Dim scale2new As Integer = scale2alt

            ' Code 100 keeps the current paper codes, which makes the step computed next equal to
            ' 0.
            If intBlattGrosse = 100 Then intBlattGrosse = PaperSize1alt
            If intVorlageGrosse = 100 Then intVorlageGrosse = PaperSize2alt

            ' These are the allowed scale denominators. Comparing them with Integers converts each
            ' entry to a number.
            Dim arrMasstabArr As Array = New String() {"1", "2", "5", "10", "20", "50", "100", "200", "500"}
            ' The step is the old paper code minus the new one. For example, old 8 and new 9 gives
            ' -1, which moves one entry down the table.
            Dim intMasstabArrIndex As Integer = CInt(PaperSize1alt - intBlattGrosse)
            Dim intMasstabIndex0 As Integer
            Dim i As Integer
            ' Finds i with table(i) <= denominator < table(i+1). For example, 10 gives i = 3 and
            ' 35 gives i = 4. A denominator below 1, or 500 and above, matches no range, and the
            ' index stays at its default 0.
            For i = 0 To 7
                If scale2alt >= arrMasstabArr(i) And scale2alt < arrMasstabArr(i + 1) Then
                    intMasstabIndex0 = i
                End If
            Next

            ' "Vergr" and "Verkl" replace the step with a fixed -1 or +1, whatever the paper codes
            ' are. Other values keep the step from the paper codes.
            If strBlattmassAnpassen = "Vergr" Then intMasstabArrIndex = -1
            If strBlattmassAnpassen = "Verkl" Then intMasstabArrIndex = 1
            Dim intMasstabIndex1 As Integer
            ' The result is clamped to 0–8. For example, 1:10 with step -1 gives index 2, which is
            ' 1:5. 1:500 starts at index 0, so "Verkl" turns it into 1:2.
            intMasstabIndex1 = intMasstabIndex0 + intMasstabArrIndex
            If intMasstabIndex1 < 0 Then intMasstabIndex1 = 0
            If intMasstabIndex1 > 8 Then intMasstabIndex1 = 8
            scale2new = CInt(arrMasstabArr(intMasstabIndex1))

            Dim bolReloadTemplate As Boolean = True
            ' "False" keeps the old denominator and discards the computed one.
            If strBlattmassAnpassen = "False" Then scale2new = scale2alt
            ' "0~0" keeps the current template and also skips ReloadTemplate. "0~0" as a sheet
            ' name keeps the current name.
            If strBlattVorlage = "0~0" Then bolReloadTemplate = False
            If strBlattVorlage = "0~0" Then strBlattVorlage = StrTemplateNameAlt
            If strBlatName = "0~0" Then strBlatName = StrBlattNameAlt

            ' i is reused to count captured views, and i2 counts display dimensions over all
            ' captured views together.
            i = 0

            Dim i2 As Integer = 0

            ' The same view objects are used again by the "Blatt" branch after the sheet is
            ' changed.
            Dim varSheetViews As Object = iSheet.GetViews
            Dim arrDispDimName(0) As String
            Dim arrViewPosition(1) As Double
            Dim arrArrowSide(0) As Integer
            Dim arrScaleRatio(1) As Double
            Dim strUniqueName(0) As String
            Dim arrScaleRatioX(0) As Double
            Dim arrPosticionX(0) As Double
            Dim arrScaleRatioY(0) As Double
            Dim arrPosticionY(0) As Double
            Dim arrViewName() As String
            Dim scaleDecimal As Double
            ' View names, scales and positions are captured before the sheet is changed, because
            ' after SetupSheet5 and SetSize the old sheet size is gone. Positions are kept as
            ' fractions of the old size. They are captured for each view setting that the
            ' "Blatt" branch below acts on.
            If strAnsichtmassAnpassen = "True" Or strAnsichtmassAnpassen = "Vergr" Or strAnsichtmassAnpassen = "Verkl" Or strAnsichtmassAnpassen = "False" Then
                If Not IsNothing(varSheetViews) Then
                    For Each objView As Object In varSheetViews
                        Dim iView As SolidWorks.Interop.sldworks.IView = CType(objView, SolidWorks.Interop.sldworks.IView)
                        If iView.GetVisible = True Then
                            ' The arrays grow by one element per visible view in step, so index i
                            ' refers to the same view in each of them. Hidden views are not
                            ' captured and are not repositioned later.
                            ReDim Preserve arrViewName(i)
                            ReDim Preserve strUniqueName(i)
                            ReDim Preserve arrScaleRatioX(i)
                            ReDim Preserve arrScaleRatioY(i)
                            ReDim Preserve arrPosticionX(i)
                            ReDim Preserve arrPosticionY(i)
                            arrViewName(i) = iView.GetName2
                            strUniqueName(i) = iView.GetUniqueName
                            ' ScaleRatio holds two values; element 0 goes to arrScaleRatioX and
                            ' element 1 to arrScaleRatioY.
                            arrScaleRatio = iView.ScaleRatio
                            scaleDecimal = iView.ScaleDecimal
                            arrScaleRatioX(i) = arrScaleRatio(0)
                            arrScaleRatioY(i) = arrScaleRatio(1)
                            arrViewPosition = iView.Position
                            ' For example, x = 0.21 on a sheet 0.42 wide is stored as 0.5.
                            arrPosticionX(i) = arrViewPosition(0) / dblWidthAlt
                            arrPosticionY(i) = arrViewPosition(1) / dblHeightAlt

                            Dim vDispDimsView As Object
                            ' Dimension names and arrow sides go into flat arrays indexed by i2
                            ' across all views, not by view.
                            vDispDimsView = iView.GetDisplayDimensions()
                            If (vDispDimsView Is Nothing) = False Then
                                Dim ii As Integer
                                For ii = 0 To UBound(vDispDimsView)
                                    Dim swDispDim As SolidWorks.Interop.sldworks.DisplayDimension
                                    swDispDim = vDispDimsView(ii)
                                    ReDim Preserve arrDispDimName(i2)
                                    ReDim Preserve arrArrowSide(i2)
                                    arrDispDimName(i2) = swDispDim.GetNameForSelection
                                    arrArrowSide(i2) = swDispDim.ArrowSide
                                    i2 = i2 + 1
                                Next
                            End If
                            i = i + 1
                        End If
                    Next
                End If
            End If

            ' These are the values about to be applied, logged before any change.
            lstNestSw.Items.Add("*******")
            lstNestSw.Items.Add("strBlatName:     " & strBlatName)
            lstNestSw.Items.Add("intBlattGrosse:  " & intBlattGrosse)
            lstNestSw.Items.Add("intScale1:       " & scale1new)
            lstNestSw.Items.Add("intScale2alt:       " & scale2new)
            lstNestSw.Items.Add("strVorlage:      " & strBlattVorlage)
            lstNestSw.Items.Add("dblWidth:" & dblWidth)
            lstNestSw.Items.Add("dblHeight:" & dblHeight)
            lstNestSw.Items.Add("strPrropView:  " & StrViewPropertAlt)

            Dim bolRes As Boolean

            Try
                ' The first call passes code 12 for both sizes, and the second passes the chosen
                ' codes. Each call has its own Try, so a failure is logged and the next step still
                ' runs. On a failure bolRes keeps its earlier value, so the value logged may come
                ' from the previous call.
                bolRes = IswModel.SetupSheet5(strBlatName, 12, 12, scale1new, scale2new, True, strBlattVorlage, dblWidth, dblHeight, StrViewPropertAlt, True)
                lstNestSw.Items.Add("bolRes  " & bolRes)
            Catch ex As Exception
                lstNestSw.Items.Add("SetupSheet ------------------------------  bolRes  " & bolRes)
            End Try

            Try
                bolRes = IswDrawing.SetupSheet5(strBlatName, CInt(intBlattGrosse), CInt(intVorlageGrosse), scale1new, scale2new, True, strBlattVorlage, dblWidth, dblHeight, StrViewPropertAlt, True)
                lstNestSw.Items.Add("bolRes  " & bolRes)
            Catch ex As Exception
                lstNestSw.Items.Add("SetupSheet ------------------------------  bolRes  " & bolRes)
            End Try

            lstNestSw.Items.Add("bolRes  " & bolRes)
            Try
                ' The sheet size is set from the chosen code and the width and height derived
                ' above.
                bolRes = iSheet.SetSize(CInt(intBlattGrosse), dblWidth, dblHeight)
            Catch ex As Exception
                lstNestSw.Items.Add("SetSize ------------------------------  bolRes  " & bolRes)
            End Try

            Try
                ' The template is reloaded only when a new template was named. The return value is
                ' logged.
                If bolReloadTemplate = True Then lstNestSw.Items.Add("ReloadTemplate (0-Success) = " & iSheet.ReloadTemplate(False))
            Catch ex As Exception
                lstNestSw.Items.Add("ReloadTemplate ------------------------------")
            End Try

            Try
                ' The codes and scale are applied a third time, now through the sheet itself.
                iSheet.SetProperties2(CInt(intBlattGrosse), CInt(intVorlageGrosse), scale1new, scale2new, True, dblWidth, dblHeight, True)
            Catch ex As Exception
                lstNestSw.Items.Add("SetProperties2 ------------------------------")
            End Try

            Try
                ' Switches to template editing and back to sheet editing, with rebuilds in
                ' between. All of this is one Try, so an exception skips the remaining calls and
                ' can leave template editing active.
                IswDrawing.Extension.ViewZoomtoSheet()
                IswDrawing.EditTemplate()
                IswDrawing.EditRebuild()
                IswModel.EditRebuild3()


                IswDrawing.EditSheet()
                IswDrawing.Extension.ViewZoomtoSheet()
                IswDrawing.EditRebuild()
                IswModel.EditRebuild3()
            Catch ex As Exception
                lstNestSw.Items.Add("EditTemplate ------------------------------")
            End Try

            Try
                IswModel.GraphicsRedraw2()
            Catch ex As Exception
                lstNestSw.Items.Add("GraphicsRedraw2 ------------------------------")
            End Try

            ' The properties are read again so the log shows what SolidWorks actually applied.
            StrTemplateNameAlt = iSheet.GetTemplateName
            StrBlattNameAlt = iSheet.GetName
            arrSheetProperties = iSheet.GetProperties2
            PaperSize1alt = arrSheetProperties(0)
            PaperSize2alt = arrSheetProperties(1)
            scale1alt = arrSheetProperties(2)
            scale2alt = arrSheetProperties(3)
            typealt = arrSheetProperties(4)
            dblWidthAlt = arrSheetProperties(5)
            dblHeightAlt = arrSheetProperties(6)
            ViewOrigemAlt = arrSheetProperties(7)
            bolViewOrigemAlt = arrSheetProperties(7)
            StrViewPropertAlt = iSheet.CustomPropertyView

            lstNestSw.Items.Add("*******")
            lstNestSw.Items.Add("strBlatName New:     " & StrBlattNameAlt)
            lstNestSw.Items.Add("intBlattGrosse New:  " & PaperSize1alt)
            lstNestSw.Items.Add("intScale1 New:       " & scale1alt)
            lstNestSw.Items.Add("intScale2 New:       " & scale2alt)
            lstNestSw.Items.Add("strVorlage New:      " & StrTemplateNameAlt)
            lstNestSw.Items.Add("dblWidthNew:         " & dblWidthAlt)
            lstNestSw.Items.Add("dblHeightNew:        " & dblHeightAlt)
            lstNestSw.Items.Add("strPrropView:  " & StrViewPropertAlt)
            lstNestSw.Items.Add("  ")
            lstNestSw.SelectedIndex = (lstNestSw.Items.Count) - 1
            ' GetSize writes the new sheet size into dblWidthAlt and dblHeightAlt, which the
            ' "Blatt" branch uses to turn stored fractions back into positions.
            iSheet.GetSize(dblWidthAlt, dblHeightAlt)
            ' "Ansicht" acts on ArrViews, "Blatt" on the captured views, and any other value
            ' changes no view.
            Select Case strBereich
                Case "Ansicht"
                    ' The logged number is the upper bound, one less than the number of views.
                    lstNestSw.Items.Add("Views:  " & ArrViews.GetUpperBound(0))
                    For i = 0 To ArrViews.GetUpperBound(0)
                        lstNestSw.Items.Add("View.GetName2  " & ArrViews(i).GetName2)
                        arrScaleRatio = ArrViews(i).ScaleRatio
                        intMasstabIndex0 = 0
                        For j = 0 To 7
                            ' intMasstabIndex0 is reset for each view, so a denominator outside
                            ' the table ranges gives index 0, as for the sheet. Unless the view
                            ' setting is "Vergr" or "Verkl", the step from the sheet logic is used.
                            If arrScaleRatio(1) >= arrMasstabArr(j) And arrScaleRatio(1) < arrMasstabArr(j + 1) Then
                                intMasstabIndex0 = j
                            End If
                        Next

                        If strAnsichtmassAnpassen = "Vergr" Then intMasstabArrIndex = -1
                        If strAnsichtmassAnpassen = "Verkl" Then intMasstabArrIndex = 1
                        intMasstabIndex1 = intMasstabIndex0 + intMasstabArrIndex

                        If intMasstabIndex1 < 0 Then intMasstabIndex1 = 0
                        If intMasstabIndex1 > 8 Then intMasstabIndex1 = 8

                        ' Only the denominator is replaced; the view's numerator stays as read.
                        arrScaleRatio(1) = arrMasstabArr(intMasstabIndex1)

                        ' Only views that use their own scale get the new ratio; views that follow
                        ' the sheet or parent scale are logged and left unchanged.
                        If ArrViews(i).UseSheetScale = 0 And ArrViews(i).UseParentScale = False Then
                            ArrViews(i).ScaleRatio = arrScaleRatio
                        Else
                            lstNestSw.Items.Add("Ansicht.UseParentScale = " & ArrViews(i).UseSheetScale & "    Ansicht.UseParentScale = " & ArrViews(i).UseParentScale)
                        End If
                    Next

                Case "Blatt"
                    If Not IsNothing(varSheetViews) Then
                        For Each objView As Object In varSheetViews
                            Dim iView As SolidWorks.Interop.sldworks.IView = CType(objView, SolidWorks.Interop.sldworks.IView)
                            ' A view is changed only if it was captured above. That means it was
                            ' visible and "Ansichtmaßstab anpassen" was "True", "Vergr", "Verkl" or
                            ' "False". z indexes all the captured arrays in step.
                            For z As Integer = 0 To strUniqueName.GetUpperBound(0)
                                If iView.GetUniqueName = strUniqueName(z) Then
                                    lstNestSw.Items.Add("View.GetName2  " & iView.GetName2)
                                    intMasstabIndex0 = 0

                                    ' scale2alt now holds this view's captured denominator; CInt
                                    ' rounds a fractional denominator.
                                    scale2alt = CInt(arrScaleRatioY(z))

                                    For j = 0 To 7
                                        If scale2alt >= arrMasstabArr(j) And scale2alt < arrMasstabArr(j + 1) Then
                                            intMasstabIndex0 = j
                                        End If
                                    Next
                                    If strAnsichtmassAnpassen = "Vergr" Then intMasstabArrIndex = -1
                                    If strAnsichtmassAnpassen = "Verkl" Then intMasstabArrIndex = 1
                                    intMasstabIndex1 = intMasstabIndex0 + intMasstabArrIndex
                                    If intMasstabIndex1 < 0 Then intMasstabIndex1 = 0
                                    If intMasstabIndex1 > 8 Then intMasstabIndex1 = 8
                                    ' For example, a captured 1:20 gives index 4, and with "Verkl"
                                    ' it becomes index 5, which is 1:50.
                                    scale2new = arrMasstabArr(intMasstabIndex1)
                                    If strAnsichtmassAnpassen = "False" Then scale2new = scale2alt

                                    ' The numerator comes from the value captured before the sheet
                                    ' changed.
                                    arrScaleRatio(0) = arrScaleRatioX(z)
                                    arrScaleRatio(1) = scale2new

                                    If iView.UseSheetScale = 0 And iView.UseParentScale = False Then
                                        iView.ScaleRatio = arrScaleRatio
                                    Else
                                        lstNestSw.Items.Add("Ansicht.UseParentScale = " & iView.UseSheetScale & "    Ansicht.UseParentScale = " & iView.UseParentScale)
                                    End If

                                    ' The position is restored for every matched view, even when
                                    ' its scale was left unchanged. For example, a fraction of 0.5
                                    ' on a new width of 0.594 gives x = 0.297.
                                    arrViewPosition(0) = arrPosticionX(z) * dblWidthAlt
                                    arrViewPosition(1) = arrPosticionY(z) * dblHeightAlt
                                    iView.Position = arrViewPosition

                                End If
                            Next
                        Next
                    End If
            End Select
            lstNestSw.Items.Add("  ")
            lstNestSw.SelectedIndex = (lstNestSw.Items.Count) - 1

            ' The command flag is released only after every view has been handled.
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False

        Catch ex As Exception
            ' Any exception not caught by an inner Try ends the method here. Changes already made
            ' to the sheet stay applied.
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            lstNestSw.Items.Add("SheetSetup: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub

End Class

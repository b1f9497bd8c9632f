' Applies dimension tolerances, switches display preference toggles and lists drawing views in the
' active SolidWorks document, each driven by parallel arrays of setting names and values. Most
' handlers scan ArrEnumName for known labels and take the value at the same index of ArrEnumWert,
' while SetDisplay instead reads toggle ids from ArrEnumbol. The drawing handlers check ActDocTyp
' and then work through class fields shared with the rest of the form: the selection arrays
' objSelObj and lngSelectedType, or the parallel ArrViews and strBlatt arrays of views and their
' sheets. Results, API return flags and most caught exception messages go to the lstNestSw list
' box rather than being returned. The tolerance and structure handlers set swApp.CommandInProgress
' while they run and clear it on both the normal and the exception path.
Imports System.Drawing.Color
Imports System.Environment
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports MakroBox08.CADFunctions
Imports MakroBox08.Nesten
Imports MakroBox08.SQLDatabase
Imports MakroBox08.SolidWorksFunctions
Imports MakroBox08.Translations
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swcommands
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.cosworks
Imports SolidWorks.Interop.swpublished
Imports SolidWorks
Imports SolidWorks.Interop
Imports SolidWorks.Interop.swdocumentmgr
Imports System.Runtime.InteropServices.Marshal


Partial Public Class FormNest01
    Inherits Form

#Region "                    'Vorbereitung für nacharbeiten "
    'Klassenvariablen von Anfang an mitführen (Declarations)
#End Region

    '===================================================================================================================
    '===================================================================================================================
    ' Toleranzen
    '===================================================================================================================
#Region "BemassungToleranz"

    ''' <summary>
    ''' Sets the tolerance of drawing dimensions. When strBereichPub is "Selected" it works on the
    ''' current selection, otherwise on every display dimension in each view of ArrViews. The
    ''' settings are read once, then the same tolerance type, values, fit display style and
    ''' parenthesis flag go to each dimension. A document that is not a drawing is rejected with a
    ''' list message before anything is touched.
    ''' </summary>
    Private Sub BemassungToleranz(ByVal ArrEnumName As System.Array,
                                       ByVal ArrEnumWert As System.Array,
                                       ByVal ArrEnumbol As System.Array)
        '-------------------------------------------------------------------------   bemassung Toleranz

        If Not ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        '===========================================
        IswDrawing = IswModel
        '===========================================
        Try
            '======================
            If swApp.CommandInProgress = False Then swApp.CommandInProgress = True
            '======================
            Dim strToleranzTyp As String = ""
            ' Each setting starts as an empty string, so a label missing from ArrEnumName leaves
            ' it empty. Converting an empty type, min, max or display style below then throws, and
            ' the run ends in the catch block with a logged message.
            Dim strHoleFit As String = ""
            Dim strHoleFit2 As String = ""
            Dim strMinValue As String = ""
            Dim strMaxValue As String = ""
            Dim strFitDisplayStyle As String = ""
            Dim strShowParenthesis As String = ""

            ' Labels are compared exactly, and when a label occurs more than once the last
            ' occurrence wins.
            For i = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Toleranz Typ" Then
                    strToleranzTyp = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Bohrung" Then
                    strHoleFit = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Welle" Then
                    strHoleFit2 = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Min Wert" Then
                    ' A dot in the input is turned into a comma first, and the value is read with
                    ' the comma as decimal separator whatever the system's culture. For example,
                    ' "0.05" becomes "0,05", which reads as 0.05.
                    strMinValue = Replace(ArrEnumWert(i), ".", ",")
                End If
                If ArrEnumName(i) = "Max Wert" Then
                    strMaxValue = Replace(ArrEnumWert(i), ".", ",")
                End If
                If ArrEnumName(i) = "Anpassen der Anzeigeart" Then
                    strFitDisplayStyle = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Klammern anzeigen" Then
                    strShowParenthesis = ArrEnumWert(i)
                End If
            Next i
            '==================================================
            Dim lngToleranzTyp As Integer = CInt(strToleranzTyp)
            ' The values are read as millimetres and divided by 1000 further down, because the
            ' SolidWorks API takes lengths in metres. For example, "0.05" gives 0.05 here and
            ' 0.00005 when passed to SetValues.
            Dim dblMinValue As Double = Double.Parse(strMinValue, Globalization.CultureInfo.GetCultureInfo("de-DE"))
            Dim dblMaxValue As Double = Double.Parse(strMaxValue, Globalization.CultureInfo.GetCultureInfo("de-DE"))
            Dim intFitDisplayStyle As Integer = CInt(strFitDisplayStyle)
            ' Only the exact strings "True" and "False" are recognised; any other text leaves the
            ' Boolean at its default of False.
            Dim bolShowParenthesis As Boolean
            If strShowParenthesis = "True" Then
                bolShowParenthesis = True
            End If
            If strShowParenthesis = "False" Then
                bolShowParenthesis = False
            End If
            Select Case strBereichPub
                Case "Selected"
                    ' objSelObj and lngSelectedType are parallel arrays, so the entry at j is a
                    ' selected object and its selection type. Each type id is logged before the
                    ' check below.
                    For j = 0 To objSelObj.GetUpperBound(0)
                        lstNestSw.Items.Add(lngSelectedType(j))
                        ' Only selected dimensions (swSelDIMENSIONS) are cast to a display dimension. Other
                        ' selections are listed by type but left unchanged.
                        If lngSelectedType(j) = swSelectType_e.swSelDIMENSIONS Then
                            Dim swDispDim As IDisplayDimension
                            swDispDim = objSelObj(j)
                            lstNestSw.Items.Add(" DispDim.GetNameForSelection:   " & swDispDim.GetNameForSelection())

                            ' GetDimension2(0) gives the dimension behind the display dimension,
                            ' and its Tolerance object is edited in place. The type is always
                            ' written first, then the values that belong to that type.
                            Dim iDimension As IDimension = swDispDim.GetDimension2(0)
                            Dim iToleranz As IDimensionTolerance
                            iToleranz = iDimension.Tolerance
                            iToleranz.Type = lngToleranzTyp

                            ' The case numbers are the tolerance type codes named in the inline
                            ' comments. Types 0, 1, 5 and 6 reset both values to zero, and types 0
                            ' and 1 also clear the fit classes. Types 2 to 4 take the min and max
                            ' inputs converted to metres. Each API call's Boolean result is
                            ' appended to the list, so a failed call shows up there.
                            Select Case lngToleranzTyp
                                Case 0  'No Standard Tolerance Type is being applied.   1
                                    lstNestSw.Items.Add("bolMinMaxValue = " & iToleranz.SetValues(0, 0))
                                    lstNestSw.Items.Add("bolHoleFit = " & iToleranz.SetFitValues(Nothing, Nothing))
                                Case 1  'Standard Min/Max   2
                                    lstNestSw.Items.Add("bolMinMaxValue = " & iToleranz.SetValues(0, 0))
                                    lstNestSw.Items.Add("bolHoleFit = " & iToleranz.SetFitValues(Nothing, Nothing))
                                Case 2  'Symmetric °±°
                                    lstNestSw.Items.Add(" bolMinMaxValue = " & iToleranz.SetValues(dblMinValue / 1000, dblMaxValue / 1000))
                                Case 3  'Bilateral
                                    lstNestSw.Items.Add(" bolMinMaxValue = " & iToleranz.SetValues(dblMinValue / 1000, dblMaxValue / 1000))
                                Case 4  'Limit
                                    lstNestSw.Items.Add(" bolMinMaxValue = " & iToleranz.SetValues(dblMinValue / 1000, dblMaxValue / 1000))
                                Case 5  'Basic
                                    lstNestSw.Items.Add(" bolMinMaxValue = " & iToleranz.SetValues(0, 0))
                                Case 6  'Reference
                                    lstNestSw.Items.Add(" bolMinMaxValue = " & iToleranz.SetValues(0, 0))
                                Case 7  'Fit
                                    ' "0~0" marks an unused fit field and is turned into Nothing,
                                    ' so SetFitValues gets no class for that side. Because
                                    ' strHoleFit and strHoleFit2 are overwritten, later dimensions
                                    ' in the same run see Nothing instead of "0~0", which leads to
                                    ' the same call.
                                    If strHoleFit = "0~0" Then
                                        strHoleFit = Nothing
                                    End If
                                    If strHoleFit2 = "0~0" Then
                                        strHoleFit2 = Nothing
                                    End If
                                    lstNestSw.Items.Add("  bolHoleFit = " & iToleranz.SetFitValues(strHoleFit, strHoleFit2))
                                ' For these fit types exactly one of hole or shaft must be "0~0".
                                ' When both are set, the fit classes are cleared and a warning is
                                ' shown. When both are "0~0", only a warning appears and nothing
                                ' is set. Otherwise the class that is present is passed and the
                                ' other side gets Nothing, so Bohrung "H7" with Welle "0~0" calls
                                ' SetFitValues("H7", Nothing).
                                Case 8, 9  'ISOFit 8=normal von 139 bis 875  9=VonLeftImage bis 5
                                    If Not strHoleFit = "0~0" And Not strHoleFit2 = "0~0" Then
                                        lstNestSw.Items.Add("  bolHoleFit = " & iToleranz.SetFitValues(Nothing, Nothing))
                                        MessageBox.Show("Für Toleranz Typ 8 und 9 eine Wert muss '0~0' sein!")
                                    End If
                                    If strHoleFit = "0~0" And strHoleFit2 = "0~0" Then
                                        MessageBox.Show("Für Toleranz Typ 8 und 9 eine Wert darf nich '0~0' sein!")
                                    End If
                                    If Not strHoleFit = "0~0" And strHoleFit2 = "0~0" Then
                                        lstNestSw.Items.Add("  bolHoleFit = " & iToleranz.SetFitValues(strHoleFit, Nothing))
                                    End If
                                    If strHoleFit = "0~0" And Not strHoleFit2 = "0~0" Then
                                        lstNestSw.Items.Add("  bolHoleFit = " & iToleranz.SetFitValues(Nothing, strHoleFit2))
                                    End If
                            End Select
                            ' Display style and parentheses are written for every tolerance type,
                            ' not only the fit types, after the Select Case has set the values.
                            iToleranz.FitDisplayStyle = intFitDisplayStyle
                            iToleranz.ShowParenthesis = bolShowParenthesis
                        End If
                    Next
                Case Else
                    ' ArrViews and strBlatt are parallel, so index ii names a view and the sheet
                    ' it sits on. The sheet is activated before the view is activated by name, and
                    ' a view for which ActivateView returns False is skipped.
                    For ii = 0 To ArrViews.GetUpperBound(0)
                        IswDrawing.ActivateSheet(strBlatt(ii))
                        If IswDrawing.ActivateView(ArrViews(ii).GetName2) Then
                            Dim iswView As IView
                            iswView = IswDrawing.ActiveDrawingView
                            Dim ArrDispDim As Object
                            ' GetDisplayDimensions returns an object array of the view's display
                            ' dimensions, or Nothing, which the check below guards against before
                            ' UBound is taken.
                            ArrDispDim = iswView.GetDisplayDimensions()

                            If Not IsNothing(ArrDispDim) Then
                                For k = 0 To UBound(ArrDispDim)
                                    Dim swDispDim As IDisplayDimension
                                    swDispDim = ArrDispDim(k)

                                    ' These are the same per-dimension steps as in the selection
                                    ' branch, including the clearing of "0~0" fit values that
                                    ' carries over to later dimensions.
                                    Dim iDimension As IDimension = swDispDim.GetDimension2(0)
                                    Dim iToleranz As IDimensionTolerance
                                    iToleranz = iDimension.Tolerance
                                    iToleranz.Type = lngToleranzTyp

                                    Select Case lngToleranzTyp
                                        Case 0  'No Standard Tolerance Type is being applied. 1
                                            lstNestSw.Items.Add("bolMinMaxValue = " & iToleranz.SetValues(0, 0))
                                            lstNestSw.Items.Add("bolHoleFit = " & iToleranz.SetFitValues(Nothing, Nothing))
                                        Case 1  'Standard Min/Max  2
                                            lstNestSw.Items.Add("bolMinMaxValue = " & iToleranz.SetValues(0, 0))
                                            lstNestSw.Items.Add("bolHoleFit = " & iToleranz.SetFitValues(Nothing, Nothing))
                                        Case 2  'Symmetric °±°
                                            lstNestSw.Items.Add(" bolMinMaxValue = " & iToleranz.SetValues(dblMinValue / 1000, dblMaxValue / 1000))
                                        Case 3  'Bilateral
                                            lstNestSw.Items.Add(" bolMinMaxValue = " & iToleranz.SetValues(dblMinValue / 1000, dblMaxValue / 1000))
                                        Case 4  ' Limit
                                            lstNestSw.Items.Add(" bolMinMaxValue = " & iToleranz.SetValues(dblMinValue / 1000, dblMaxValue / 1000))
                                        Case 5  'Basic
                                            lstNestSw.Items.Add(" bolMinMaxValue = " & iToleranz.SetValues(0, 0))
                                        Case 6  'Reference
                                            lstNestSw.Items.Add(" bolMinMaxValue = " & iToleranz.SetValues(0, 0))
                                        Case 7  'Fit
                                            If strHoleFit = "0~0" Then
                                                strHoleFit = Nothing
                                            End If
                                            If strHoleFit2 = "0~0" Then
                                                strHoleFit2 = Nothing
                                            End If
                                            lstNestSw.Items.Add("  bolHoleFit = " & iToleranz.SetFitValues(strHoleFit, strHoleFit2))
                                        Case 8, 9  'ISOFit
                                            If Not strHoleFit = "0~0" And Not strHoleFit2 = "0~0" Then
                                                lstNestSw.Items.Add("  bolHoleFit = " & iToleranz.SetFitValues(Nothing, Nothing))
                                                MessageBox.Show("Für Toleranz Typ 8 und 9 eine Wert muss '0~0' sein!")
                                            End If
                                            If strHoleFit = "0~0" And strHoleFit2 = "0~0" Then
                                                MessageBox.Show("Für Toleranz Typ 8 und 9 eine Wert darf nich '0~0' sein!")
                                            End If
                                            If Not strHoleFit = "0~0" And strHoleFit2 = "0~0" Then
                                                lstNestSw.Items.Add("  bolHoleFit = " & iToleranz.SetFitValues(strHoleFit, Nothing))
                                            End If
                                            If strHoleFit = "0~0" And Not strHoleFit2 = "0~0" Then
                                                lstNestSw.Items.Add("  bolHoleFit = " & iToleranz.SetFitValues(Nothing, strHoleFit2))
                                            End If
                                    End Select
                                    iToleranz.FitDisplayStyle = intFitDisplayStyle
                                    iToleranz.ShowParenthesis = bolShowParenthesis
                                Next k
                            End If
                        End If
                    Next ii
            End Select
            '=================================================================================================================================================
            IswDrawing.ActivateSheet(strBlattAkt)
            ' Just before this line, the sheet that was active on entry (strBlattAkt) is restored,
            ' because the view loop may have left another sheet active. The redraw and rebuild
            ' make the changed tolerances visible, and clearing the selection drops the dimensions
            ' that were picked for the Selected mode.
            IswModel.GraphicsRedraw2()
            IswModel.ClearSelection2(True)
            IswModel.EditRebuild3()

            '======================
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            '=============================
        Catch ex As Exception
            '=============================
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            '=============================
            lstNestSw.Items.Add("BemassungToleranz: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)
        End Try

    End Sub

#End Region

    '============================================================================================================================================================
    '                                             GET Display everything
    '============================================================================================================================================================
#Region "                       'GET Display everything"
    ''' <summary>
    ''' Reads the "Einblenden Alles" setting and writes its inverse to the user preference toggle
    ''' with id 198, then rebuilds the model.
    ''' </summary>
    Private Sub DisplayAllTypes(ByVal ArrEnumName As System.Array,
                                   ByVal ArrEnumWert As System.Array,
                                   ByVal ArrEnumbol As System.Array)
        Dim strAlles As String = ""
        Dim bolAlles As Boolean

        Try

            For i = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Einblenden Alles" Then
                    strAlles = ArrEnumWert(i)
                End If
            Next i
            ' Only the exact value "False" switches the toggle on, so "Einblenden Alles" = "False"
            ' gives SetUserPreferenceToggle(198, True). "True", any other text or a missing label
            ' leave bolAlles False and switch it off.
            If strAlles = "False" Then
                bolAlles = True
            End If

            IswModel.SetUserPreferenceToggle(198, bolAlles)

            IswModel.EditRebuild3()

        Catch ex As Exception
            lstNestSw.Items.Add("DisplayAllTypes: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)

        End Try

    End Sub
#End Region
    ''' <summary>
    ''' Applies a list of display toggles. ArrEnumbol(i) holds a user preference toggle id and
    ''' ArrEnumWert(i) its state, while ArrEnumName is used only for its length. Toggle 198 is
    ''' switched off first, then each entry is set in order, and the document is rebuilt once at the
    ''' end.
    ''' </summary>
    Private Sub SetDisplay(ByVal ArrEnumName As System.Array,
                                      ByVal ArrEnumWert As System.Array,
                                      ByVal ArrEnumbol As System.Array)

        Dim lngToggle As Long
        Dim bolMode As Boolean = False
        Dim setok As Boolean

        Try
            lngToggle = 198
            IswModel.SetUserPreferenceToggle(lngToggle, bolMode)

            ' ArrEnumbol and ArrEnumWert need at least as many entries as ArrEnumName. Their
            ' indexing sits outside the inner Try, so an out-of-range index reaches the outer
            ' catch, which ends the whole run with a message box.
            For i = 0 To ArrEnumName.GetUpperBound(0)

                lngToggle = ArrEnumbol(i)
                ' bolMode carries over between entries: a value that is neither "True" nor "False"
                ' keeps the mode of the previous entry, starting from False. For example, entries
                ' "True", "0~0" and "x" give True, a skipped call, and True.
                If ArrEnumWert(i) = "True" Then
                    bolMode = True
                End If
                If ArrEnumWert(i) = "False" Then
                    bolMode = False
                End If

                ' "0~0" skips the call and counts as success. The inner Try keeps one failing
                ' toggle from stopping the rest and records it as a False result instead.
                Try
                    setok = True
                    If Not ArrEnumWert(i) = "0~0" Then
                        setok = IswModel.SetUserPreferenceToggle(lngToggle, bolMode)
                    End If
                Catch ex As Exception
                    setok = False
                End Try
                ' Entries whose toggle call returned False or threw are logged with value, mode
                ' and toggle id.
                If setok = False Then

                    lstNestSw.Items.Add("SetDisplay: " & ArrEnumWert(i) & "  " & bolMode & "  " & lngToggle & "    ----------------------- ")
                End If
            Next
            IswModel.EditRebuild3()

        Catch ex As Exception
            MessageBox.Show("SetDisplay:  " & ex.Message)
        End Try

    End Sub
        ''' <summary>
        ''' Lists one line per visible view in ArrViews, activating its sheet and the view first.
        ''' Each line has eight right-aligned columns: sheet, view, linked BOM name, referenced
        ''' model title, that model's active configuration, display state, orientation and the
        ''' configuration the view references. Lines are collected first and then written to
        ''' lstNestSw between two blank lines.
        ''' </summary>
        Private Sub ZeichnungStruktur(ByVal ArrEnumName As System.Array,
                                      ByVal ArrEnumWert As System.Array,
                                      ByVal ArrEnumbol As System.Array)
        '-------------------------------------------  List Views
        If Not ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        IswDrawing = IswModel

        Dim strBereich As String
        For i = 0 To ArrEnumName.GetUpperBound(0)
            If ArrEnumName(i) = "Bereich" Then
                strBereich = ArrEnumWert(i)
            End If
        Next
        '=====================================================================================================
        Dim swSelMgr As ISelectionMgr = IswModel.SelectionManager
        '=====================================================================================================
        Dim swSheet As Sheet
        Dim swView As IView
        ' numViews is the count of visible views minus one, so it is always the last filled index
        ' of strZeilen. With no visible view it stays -1, and the output loop writes nothing
        ' between the blank lines.
        Dim numViews As Integer = -1
        Dim strZeilen As String()

        ReDim strZeilen(0)
        Try
            If swApp.CommandInProgress = False Then swApp.CommandInProgress = True
            '===================================================
            IswDrawing = IswModel
            ' {0,40} right-aligns each value in a 40-character field after four spaces, and longer
            ' values are not cut, which shifts the later columns. For example, a sheet named
            ' "Blatt1" takes 4 + 34 spaces + 6 characters = 44 characters.
            Dim strFormat As String = "    {0,40}"

            Dim iView As Integer
            For iView = 0 To ArrViews.GetUpperBound(0)

                IswDrawing.ActivateSheet(strBlatt(iView))
                If IswDrawing.ActivateView(ArrViews(iView).GetName2) Then

                    swView = IswDrawing.ActiveDrawingView
                    '===============================================================================================================================
                    If swView.GetVisible Then  'Referenced model may not be loaded.
                        numViews = numViews + 1
                        ' ReDim Preserve grows the array by one slot while keeping the lines
                        ' already stored.
                        ReDim Preserve strZeilen(numViews)

                        swSheet = swView.Sheet
                        ' When ReferencedDocument is Nothing, the title and configuration columns
                        ' both show "-x-".
                        Dim swModelDoc As ModelDoc2 = swView.ReferencedDocument
                        Dim conf As String = "-x-"
                        If Not IsNothing(swModelDoc) Then
                            Dim swConf As Configuration = swModelDoc.GetActiveConfiguration()
                            ' This column holds the model's active configuration, marked
                            ' "(saved)". viewConf below holds the configuration the view itself
                            ' references, so the two columns can differ.
                            conf = swConf.Name & " (saved)"
                        End If

                        Dim bomName As String = "  -  "
                        ' The BOM column shows a name only when the view is kept linked to a BOM;
                        ' otherwise it keeps the "  -  " placeholder.
                        If swView.GetKeepLinkedToBOM Then
                            bomName = swView.GetKeepLinkedToBOMName
                        End If

                        Dim viewConf As String = "  -  "
                        viewConf = swView.ReferencedConfiguration & " (in View)"

                        strZeilen(numViews) = String.Format(strFormat, swSheet.GetName) _
                            & String.Format(strFormat, swView.GetName2) _
                            & String.Format(strFormat, bomName) _
                            & String.Format(strFormat, If(IsNothing(swModelDoc), "-x-", swModelDoc.GetTitle)) _
                            & String.Format(strFormat, conf) _
                            & String.Format(strFormat, swView.DisplayState) _
                            & String.Format(strFormat, swView.GetOrientationName) _
                            & String.Format(strFormat, viewConf)
                    End If
                    '=========================================================================================================================
                End If

            Next
            lstNestSw.Items.Add(" ")
            For i = 0 To numViews
                lstNestSw.Items.Add(strZeilen(i))
            Next
            lstNestSw.Items.Add(" ")

            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False

            '====================================
        Catch ex As Exception
            '===================================
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            ' Lines are written only after the loop, so a failure inside it ends the listing
            ' before any view line reaches the list box.
            lstNestSw.Items.Add("ZeichnungStruktur: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub

End Class

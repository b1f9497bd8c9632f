' Inserts a bill of materials table into the active drawing, attached to the drawing view the user
' has selected, with every setting taken from two parallel arrays of names and text values.
' StueckListeEin first reads those settings and checks the document type, the selection and the
' template file. It can then delete every BOM already in the drawing, and it works out the table
' anchor from plain numbers or from expressions such as "Width-0.02". After insertion it links the
' new BOM to matching views on the current sheet or on all sheets, returns to the sheet that was
' current at the start and rebuilds. Progress and errors are written to the lstNestSw list, and
' swApp.CommandInProgress is held set during the work.
Imports System.IO
Imports Microsoft.Win32
Imports System.Data.SQLite
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports Microsoft.VisualBasic.FileIO


Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Each value in ArrEnumWert belongs to the name at the same index in ArrEnumName, so
    ''' ArrEnumWert needs at least as many entries. Settings arrive as text: flags are "True" or
    ''' "False" and numbers are parsed or converted. The view to attach to is whatever is selected
    ''' in the drawing when this runs.
    ''' </summary>
    Private Sub StueckListeEin(ByVal ArrEnumName As Array, ByVal ArrEnumWert As Array, ByVal ArrEnumbol As Array)
        ' ActivatedDoc runs first, and the type check below reads ActDocTyp after it.
        ActivatedDoc(lstNestSw)


        ' This reads as (ActDocTyp = swDocDRAWING) = False, so a document that is not a drawing is
        ' refused before anything changes.
        If ActDocTyp = swDocumentTypes_e.swDocDRAWING = False Then
            MessageBox.Show("Nur für SLDDRW !!!")
            Exit Sub
        End If


        ' Each setting keeps its initial value if its name never appears in ArrEnumName. The flags
        ' built from such settings end up False, apart from pbAllViews.
        Dim AnchorPointUse As String = ""
        Dim PosX As String = ""
        Dim PosY As String = ""
        Dim AnchorType As String = ""
        Dim StuecklistTyp As String = ""
        Dim Config As String = ""
        Dim TabTemp As String = ""
        Dim SwHidden As String = ""
        Dim Numbering As String = ""
        Dim DetailedCutList As String = ""
        Dim AssemblyOrder As String = ""
        Dim DisplayOneNumber As String = ""
        Dim DeleteAll As String = ""
        Dim AllViews As String = ""
        Dim ActSheetDoc As String = ""
        Dim AnchorX As String = ""
        Dim AnchorY As String = ""


        Try
            ' Set for the API calls below and cleared again at every exit, in the Finally.
            If swApp.CommandInProgress = False Then
                swApp.CommandInProgress = True
            End If

            ' Names are compared exactly, German labels included. If a name appears twice, the
            ' later value wins, because each match overwrites the earlier one.
            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Ankerpunkt verwenden" Then
                    AnchorPointUse = ArrEnumWert(i)
                End If

                If ArrEnumName(i) = "Pos-X" Then
                    PosX = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Pos-Y" Then
                    PosY = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "AnchorType" Then
                    AnchorType = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Stückliste Type" Then
                    StuecklistTyp = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Configuration" Then
                    Config = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "TableTemplate" Then
                    TabTemp = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Hidden" Then
                    SwHidden = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Nummerierung" Then
                    Numbering = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Detaillierte Schnittliste" Then
                    DetailedCutList = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Baugruppenanordnung folgen" Then
                    AssemblyOrder = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Als eine Positionsnummer anzeigen" Then
                    DisplayOneNumber = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Vorhandene Stückliste löschen" Then
                    DeleteAll = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Alle Ansichte" Then
                    AllViews = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Bereich" Then
                    ActSheetDoc = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "AnchorX" Then
                    AnchorX = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "AnchorY" Then
                    AnchorY = ArrEnumWert(i)
                End If
            Next

            Dim swSelMgr As ISelectionMgr = IswModel.SelectionManager
            ' Gets the type of the first selected object, with -1 accepting any selection mark.
            ' Only a drawing view passes the test below.
            Dim lngSelectedType As Long = swSelMgr.GetSelectedObjectType3(1, -1)

            ' The selection count and type are logged for diagnosis. Setting SelectedIndex to the
            ' last item keeps the newest log line in view, a pattern repeated after each group of
            ' log entries.
            lstNestSw.Items.Add("swSelMgr.iGetSelectedObjectCount2:  " & swSelMgr.GetSelectedObjectCount2(-1))
            lstNestSw.Items.Add("SelTyp:  " & lngSelectedType)
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

            Dim swView As SolidWorks.Interop.sldworks.IView

            ' The exit in the Else branch happens inside the Try, so the Finally still clears
            ' CommandInProgress.
            If lngSelectedType = swSelectType_e.swSelDRAWINGVIEWS Then
                swView = swSelMgr.GetSelectedObject(1)
            Else
                MessageBox.Show("Es muss ein Ansicht gewählt sein!!! ")
                Exit Sub
            End If

            ' The drawing interface is taken from the same model object, so IswDrawing and
            ' IswModel refer to one document from here on.
            IswDrawing = IswModel

            Dim pbAnchor As Boolean
            Dim pdX As Double
            Dim pdY As Double
            Dim lAnchorType As Integer
            Dim lType As Integer
            Dim pbHideWhenUnanchored As Boolean
            Dim NumberingMode As Integer
            Dim Bomfeat As SolidWorks.Interop.sldworks.BomFeature

            ' Only the exact texts "True" and "False" count, here and for the other flags below.
            ' Any other text leaves the flag False.
            If AnchorPointUse = "False" Then pbAnchor = False
            If AnchorPointUse = "True" Then pbAnchor = True
            ' The dot becomes a comma, and the value is read with the comma as decimal separator
            ' whatever the system's culture. A missing or non-numeric value throws and ends in
            ' the Catch.
            pdX = Double.Parse(Replace(PosX, ".", ","), Globalization.CultureInfo.GetCultureInfo("de-DE"))
            pdY = Double.Parse(Replace(PosY, ".", ","), Globalization.CultureInfo.GetCultureInfo("de-DE"))
            ' These are implicit conversions from text to Integer. A non-numeric value throws and
            ' ends in the Catch, before anything has been deleted or inserted.
            lAnchorType = AnchorType
            lType = StuecklistTyp

            ' The template is checked before the delete step, so a wrong template path leaves
            ' existing BOMs in place.
            If System.IO.File.Exists(TabTemp) = False Then
                MessageBox.Show("StueckListeEin: Template existiert nicht!!!   " & TabTemp)
                Exit Sub
            End If

            If SwHidden = "False" Then pbHideWhenUnanchored = False
            If SwHidden = "True" Then pbHideWhenUnanchored = True
            ' The same implicit conversion is used here. When the BOM type is 3, the numbering
            ' setting is replaced with 3 whatever was given.
            NumberingMode = Numbering
            If lType = 3 Then NumberingMode = 3


            Dim TableAnnotation As SolidWorks.Interop.sldworks.BomTableAnnotation

            Dim pbDetailedCutList As Boolean
            Dim pbAssemblyOrder As Boolean
            Dim pbDisplayOneItemNumber As Boolean
            Dim pbDeleteFirst As Boolean

            If DetailedCutList = "False" Then pbDetailedCutList = False
            If DetailedCutList = "True" Then pbDetailedCutList = True

            If AssemblyOrder = "False" Then pbAssemblyOrder = False
            If AssemblyOrder = "True" Then pbAssemblyOrder = True

            If DisplayOneNumber = "False" Then pbDisplayOneItemNumber = False
            If DisplayOneNumber = "True" Then pbDisplayOneItemNumber = True

            If DeleteAll = "False" Then pbDeleteFirst = False
            If DeleteAll = "True" Then pbDeleteFirst = True

            ' Unlike the other flags, this one starts True, so view linking runs unless "Alle
            ' Ansichte" is exactly "False".
            Dim pbAllViews As Boolean = True
            If AllViews = "False" Then pbAllViews = False
            If AllViews = "True" Then pbAllViews = True
            ' "Blatt" limits linking to the current sheet and "Dokument" extends it to every
            ' sheet. Any other value behaves like "Blatt".
            Dim pbAllSheets As Boolean
            If ActSheetDoc = "Blatt" Then pbAllSheets = False
            If ActSheetDoc = "Dokument" Then pbAllSheets = True

            ' The sheet current at the start is remembered by name. It restricts linking when
            ' pbAllSheets is False and is returned to at the end.
            Dim eigSheet As SolidWorks.Interop.sldworks.ISheet = IswDrawing.GetCurrentSheet
            Dim eigSheetName As String = eigSheet.GetName


            ' Walks the whole feature tree and deletes every feature of type "BomFeat", one at a
            ' time.
            If pbDeleteFirst Then
                Dim firstFeature As IFeature
                firstFeature = IswModel.FirstFeature()

                While Not firstFeature Is Nothing

                    If "BomFeat" = firstFeature.GetTypeName() Then
                        Dim thisBomFeature As IBomFeature
                        thisBomFeature = firstFeature.GetSpecificFeature2()

                        lstNestSw.Items.Add(thisBomFeature.Name)

                        ' Clearing first makes the selection hold just this feature, so
                        ' DeleteSelection2 removes only it.
                        IswModel.ClearSelection2(True)

                        firstFeature.Select2(True, 0)

                        Dim retVal As Boolean
                        retVal = IswModel.Extension.DeleteSelection2(2)
                        If retVal Then
                            lstNestSw.Items.Add("Stückliste gelöscht !!! " & firstFeature.Name)
                            lstNestSw.Items.Add("")
                        Else
                            lstNestSw.Items.Add("Stückliste nicht gelöscht !!! " & firstFeature.Name)
                            lstNestSw.Items.Add("")
                        End If
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                        ' After a deletion it restarts from the first feature, because the deleted
                        ' feature can no longer be used to step on. GetNextFeature below then
                        ' moves on from there; a BOM that was not deleted is stepped past.
                        If retVal Then firstFeature = IswModel.FirstFeature()
                    End If

                    firstFeature = firstFeature.GetNextFeature()

                End While

            End If

            Dim ncModName As String
            Dim ncModConfig As String
            Dim arrAnchorPos() As Double

            ' The selected view's model and configuration decide which views get linked to the new
            ' table later. The configuration is also passed to InsertBomTable4.
            ncModName = swView.GetReferencedModelName
            ncModConfig = swView.ReferencedConfiguration
            If Config = "Ansicht" Then ncModConfig = swView.ReferencedConfiguration

            Dim SheetFormatName As String = swView.Sheet.GetSheetFormatName


            ' This is the sheet's BOM table anchor; its Position is set further down when
            ' anchoring is on.
            Dim mBomTableAnchor As SolidWorks.Interop.sldworks.TableAnchor = swView.Sheet.TableAnchor(swTableAnnotationType_e.swTableAnnotation_BillOfMaterials)
            Dim Position As Object = mBomTableAnchor.Position

            Dim swWidth As Double
            Dim swHeight As Double

            ' GetSize fills swWidth and swHeight through its ByRef arguments, in metres as the API
            ' uses.
            Dim lSheetSize As Integer = swView.Sheet.GetSize(swWidth, swHeight)

            ' The default anchor lies 0.01 in from the sheet's right and top edges. For a 0.42 by
            ' 0.297 sheet it is (0.41, 0.287).
            ReDim arrAnchorPos(1)
            arrAnchorPos(0) = swWidth - 0.01
            arrAnchorPos(1) = swHeight - 0.01

            '' Berechnung AnchorX  und AnchorY
            If InStr(AnchorX, "÷") > 0 Or InStr(AnchorY, "÷") > 0 Then
                MessageBox.Show("AnchorX und AnchorY dürfen nicht '÷' enthalten!!!")
            End If

            ' An operator counts only if splitting on it gives exactly two parts, so it must
            ' appear exactly once. For "Width-0.02", the split on "-" gives two parts and the
            ' splits on "+" and "*" give one each, so the count is 1 and Operator_X is "-". For
            ' "Width-0.02-0.01", the "-" split gives three parts, nothing counts and the
            ' expression is rejected.
            Dim AnchorX_Anzahl As Integer = 0
            Dim AnchorY_Anzahl As Integer = 0
            Dim Operator_X As String = "÷"
            Dim Operator_Y As String = "÷"

            Dim MathOperX As Boolean
            Dim MathOperY As Boolean

            Dim ArrParameter() As String
            ArrParameter = Split(AnchorX, "-")
            If ArrParameter.GetUpperBound(0) = 1 Then
                AnchorX_Anzahl = AnchorX_Anzahl + 1
                Operator_X = "-"
                MathOperX = True
            End If
            ArrParameter = Split(AnchorX, "+")
            If ArrParameter.GetUpperBound(0) = 1 Then
                AnchorX_Anzahl = AnchorX_Anzahl + 1
                Operator_X = "+"
                MathOperX = True
            End If
            ArrParameter = Split(AnchorX, "*")
            If ArrParameter.GetUpperBound(0) = 1 Then
                AnchorX_Anzahl = AnchorX_Anzahl + 1
                Operator_X = "*"
                MathOperX = True
            End If
            ' When no operator or more than one qualifies, a message is shown and the X expression
            ' is not used. The same rule follows for Y.
            If AnchorX_Anzahl <> 1 Then
                MessageBox.Show("AnchorX und AnchorY dürfen nicht zwei Operatoren enthalten!!!")
                MathOperX = False
            End If

            Dim ArrParameterY() As String
            ArrParameterY = Split(AnchorY, "-")
            If ArrParameterY.GetUpperBound(0) = 1 Then
                AnchorY_Anzahl = AnchorY_Anzahl + 1
                Operator_Y = "-"
                MathOperY = True
            End If
            ArrParameterY = Split(AnchorY, "+")
            If ArrParameterY.GetUpperBound(0) = 1 Then
                AnchorY_Anzahl = AnchorY_Anzahl + 1
                Operator_Y = "+"
                MathOperY = True
            End If
            ArrParameterY = Split(AnchorY, "*")
            If ArrParameterY.GetUpperBound(0) = 1 Then
                AnchorY_Anzahl = AnchorY_Anzahl + 1
                Operator_Y = "*"
                MathOperY = True
            End If
            If AnchorY_Anzahl <> 1 Then
                MessageBox.Show("AnchorX und AnchorY dürfen nicht zwei Operatoren enthalten!!!")
                MathOperY = False
            End If

            ' The defaults in arrAnchorPos are replaced only when both expressions are valid. A
            ' single bad expression keeps both defaults.
            If MathOperX And MathOperY Then
                Dim AnchorX1 As Double
                Dim AnchorX2 As Double
                Dim AnchorY1 As Double
                Dim AnchorY2 As Double

                ' The left part may be the word "Width", standing for the sheet width; otherwise
                ' both parts are numbers read like PosX. A part that fails to parse is reported
                ' and taken as 0. On a 0.42 wide sheet, "Width-0.02" gives 0.40.
                ArrParameter = Split(AnchorX, Operator_X)
                If ArrParameter(0) = "Width" Then
                    AnchorX1 = swWidth
                Else
                    Try
                        AnchorX1 = Double.Parse(Replace(ArrParameter(0), ".", ","), Globalization.CultureInfo.GetCultureInfo("de-DE"))
                    Catch ex As Exception
                        MessageBox.Show("AnchorX 1 stimmt nicht!!!   " & vbCrLf & ex.Message)
                        AnchorX1 = 0.0
                    End Try
                End If
                Try
                    AnchorX2 = Double.Parse(Replace(ArrParameter(1), ".", ","), Globalization.CultureInfo.GetCultureInfo("de-DE"))
                Catch ex As Exception
                    MessageBox.Show("AnchorX 2 stimmt nicht!!!   " & vbCrLf & ex.Message)
                    AnchorX2 = 0.0
                End Try
                If Operator_X = "-" Then arrAnchorPos(0) = AnchorX1 - AnchorX2
                If Operator_X = "+" Then arrAnchorPos(0) = AnchorX1 + AnchorX2
                If Operator_X = "*" Then arrAnchorPos(0) = AnchorX1 * AnchorX2


                ' Works the same as X, with "Height" standing for the sheet height. On a 0.297
                ' high sheet, "Height*0.5" gives 0.1485.
                ArrParameterY = Split(AnchorY, Operator_Y)
                If ArrParameterY(0) = "Height" Then
                    AnchorY1 = swHeight
                Else
                    Try
                        AnchorY1 = Double.Parse(Replace(ArrParameterY(0), ".", ","), Globalization.CultureInfo.GetCultureInfo("de-DE"))
                    Catch ex As Exception
                        MessageBox.Show("AnchorY 1 stimmt nicht!!!   " & vbCrLf & ex.Message)
                        AnchorY1 = 0.0
                    End Try
                End If
                Try
                    AnchorY2 = Double.Parse(Replace(ArrParameterY(1), ".", ","), Globalization.CultureInfo.GetCultureInfo("de-DE"))
                Catch ex As Exception
                    MessageBox.Show("AnchorY 2 stimmt nicht!!!   " & vbCrLf & ex.Message)
                    AnchorY2 = 0.0
                End Try
                If Operator_Y = "-" Then arrAnchorPos(1) = AnchorY1 - AnchorY2
                If Operator_Y = "+" Then arrAnchorPos(1) = AnchorY1 + AnchorY2
                If Operator_Y = "*" Then arrAnchorPos(1) = AnchorY1 * AnchorY2
            End If

            Dim ActSTListeName As String

            If Not (IsNothing(swView)) Then
                ' PosX and PosY are fractions of the sheet, multiplied here by its width and
                ' height. For example, PosX "0.9" on a 0.42 wide sheet places the table at x
                ' 0.378.
                TableAnnotation = swView.InsertBomTable4(pbAnchor, swWidth * pdX, swHeight * pdY, lAnchorType, lType, ncModConfig, TabTemp, pbHideWhenUnanchored, NumberingMode, pbDetailedCutList)

                ' A failed insertion is logged and the method leaves, and the Finally still clears
                ' CommandInProgress.
                If IsNothing(TableAnnotation) Then
                    lstNestSw.Items.Add("Stückliste nicht eingefügt!")
                    lstNestSw.Items.Add("")
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    Exit Sub
                End If
                ' The follow-assembly-order and one-item-number settings are applied to the
                ' table's feature after insertion. Its name is kept so views can be linked below.
                Bomfeat = TableAnnotation.BomFeature


                Bomfeat.FollowAssemblyOrder2 = pbAssemblyOrder
                Bomfeat.DisplayAsOneItem = pbDisplayOneItemNumber

                ActSTListeName = Bomfeat.Name

                lstNestSw.Items.Add("Stückliste eingefügt:   " & ActSTListeName)
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1


                Dim Rebuild_OK As Boolean
                ' After the rebuild, the sheet current at the start is activated again by name
                ' through a late-bound call.
                Rebuild_OK = IswModel.EditRebuild3()

                Rebuild_OK = CType(IswModel, Object).ActivateSheet(eigSheet.GetName)

            Else
                lstNestSw.Items.Add("Kein view für Stückliste gefunden -  also Tschuss")
                lstNestSw.Items.Add("Stückliste nicht eingefügt!")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Exit Sub
            End If

            '' Hier wird eine neue Anorform ( X-Y-Point oder Bezeichnung der View ) verwendet !!!
            If pbAnchor Then
                ' The table is unanchored, given the chosen anchor type and anchored again, so it
                ' takes that type against the sheet's BOM anchor.
                CType(TableAnnotation, Object).Anchored = False
                CType(TableAnnotation, Object).AnchorType = lAnchorType
                CType(TableAnnotation, Object).Anchored = True
                ' This position belongs to the sheet's BOM anchor, not to the table. It uses
                ' arrAnchorPos, which holds the defaults unless both anchor expressions were valid.
                mBomTableAnchor.Position = arrAnchorPos
            End If


            ' Every sheet is visited, but one is processed only when pbAllSheets is True or its
            ' name equals the starting sheet's.
            Dim vSheetNames As Array = IswDrawing.GetSheetNames()
            Dim eigVSheet As ISheet

            For I As Integer = 0 To vSheetNames.GetUpperBound(0)

                If pbAllSheets = True Or vSheetNames(I) = eigSheetName Then
                    lstNestSw.Items.Add("  SheetName[" & CStr(I) & "] = " & vSheetNames(I))
                    ' Each processed sheet is activated, zoomed and rebuilt before its views are
                    ' read. ViewZoomtofit2 and EditRebuild3 are called late-bound through Object.
                    IswDrawing.ActivateSheet(vSheetNames(I))
                    CType(IswDrawing, Object).ViewZoomtofit2()
                    CType(IswDrawing, Object).EditRebuild3()
                    eigVSheet = IswDrawing.GetCurrentSheet

                    If pbAllViews = True Then
                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        '''' weisen wir nun die Stückliste mit den Zeichnungsansichten zusammen
                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        Dim swViewItem As SolidWorks.Interop.sldworks.IView
                        Dim ViewModName As String
                        Dim ViewModConfig As String
                        Dim sviews As Object
                        Dim ViewSheet As SolidWorks.Interop.sldworks.Sheet

                        lstNestSw.Items.Add("views:")

                        sviews = eigVSheet.GetViews()
                        ' A sheet without views is skipped, and the loop moves to the next sheet.
                        If IsNothing(sviews) Then Continue For
                        For Each swViewItem In sviews
                            ViewModName = swViewItem.GetReferencedModelName
                            ViewModConfig = swViewItem.ReferencedConfiguration
                            ViewSheet = swViewItem.Sheet

                            ' Views whose name begins with "*" are passed over. All others are
                            ' logged with their sheet, type, model and display mode.
                            If Not Strings.Left(swViewItem.Name, 1) = "*" Then
                                lstNestSw.Items.Add("**************")
                                lstNestSw.Items.Add("eigSheet.GetName     " & ViewSheet.GetName)
                                lstNestSw.Items.Add("    eigSheet.GetName     " & ViewSheet.GetName & "    swView.Name     " & swViewItem.Name _
                                               & "    swView.Typ     " & swViewItem.Type _
                                               & "    Getname2     " & swViewItem.GetName2())
                                lstNestSw.Items.Add("swView.GetReferencedModelName     " & ViewModName)
                                lstNestSw.Items.Add("wView.ReferencedConfiguration     " & ViewModConfig)
                                lstNestSw.Items.Add(swViewItem.GetDisplayMode2())
                                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                                ' Only views showing the same model and configuration as the
                                ' selected view are linked, using the BOM name taken after
                                ' insertion. Whether each link succeeds is logged.
                                If ViewModName = ncModName And ViewModConfig = ncModConfig Then
                                    If (swViewItem.SetKeepLinkedToBOM(True, ActSTListeName) = True) Then
                                        lstNestSw.Items.Add("Tabelle:  '" & ActSTListeName & " verknüft zu Ansicht: " & swViewItem.Name)
                                        lstNestSw.Items.Add("")
                                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                                    Else
                                        lstNestSw.Items.Add("Tabelle:  '" & ActSTListeName & " ***************** nicht verknüft zu Ansicht: ************ " & swViewItem.Name)
                                        lstNestSw.Items.Add("")
                                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                                    End If
                                End If
                            End If
                        Next
                        '''''''''''' Ende Stücklistezusammenweisen wir nun die Stückliste mit den Zeichnungsansichten
                    End If
                End If

            Next

            '''''''''''''''''''''''''''''''''''' Alte Sheet aktivieren

            IswDrawing.ActivateSheet(eigSheetName)
            ' Linking may have switched sheets, so the starting sheet is activated again before a
            ' final rebuild.
            IswModel.EditRebuild3()
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1


            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If

        Catch ex As Exception
            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If

            ' Any exception, from a conversion or an API call, ends here. The message goes to the
            ' log list rather than a dialog. Steps already done, such as deletions or the
            ' insertion, stay in the drawing.
            lstNestSw.Items.Add("StueckListeEin: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)
        Finally
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
        End Try


    End Sub

End Class

' Builds display states for the active SolidWorks document from name/value settings passed in as
' parallel arrays. For a part it clears every display state and creates the single "Anzeigestatus
' Teile" state unless that is "0~0". For an assembly it sorts the top-level components into
' standard parts (Toolbox parts or ones flagged as fasteners) and sub-assemblies. It then builds
' up to three states: state 1 shows everything, state 2 hides patterned standard parts, and state
' 3 hides all standard parts. Sub-assemblies are pointed at the state of the same name, and the
' chosen active state is applied at the end.
Imports SolidWorks.Interop.sldworks

Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' ArrEnumName and ArrEnumWert are read as parallel arrays: the name at index i is matched
    ''' against fixed setting keys and the value at the same index is taken as a string. Any setting
    ''' whose key is absent keeps its empty-string or default value.
    ''' </summary>
    Private Sub AnzeigestatusNormteile(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        Try
            Dim strAndereAnzeigestatusLoeschen As String = ""
            Dim strUnterBaugruppeEditieren As String = ""
            Dim strIsFastener As String = ""
            Dim strAnzeigestatus1 As String = ""
            Dim strAnzeigestatus2 As String = ""
            Dim strAnzeigestatus3 As String = ""
            Dim bolStatusAktiv1 As Boolean = True
            Dim bolStatusAktiv2 As Boolean = True
            Dim bolStatusAktiv3 As Boolean = True
            Dim strAnzeigestatusAkt As String = ""
            Dim strAnzeigestatusTeile As String = ""
            Dim bolAnzeigestatusAndereStatusLoeschen As Boolean
            Dim bolUnterBaugruppeEditieren As Boolean
            Dim bolIsFastener As Boolean
            Dim AnzeigeStatusNamenArray As Object
            Dim swActiveConfiguration As Configuration
            Dim swConfRoot As Component2
            Dim swConfChildComps As Object
            Dim bolStatus As Boolean
            Dim strActiveConfigName As String
            Dim intStatusAnzahl As Integer
            Dim swChildComp As Component2
            Dim swModel As IModelDoc2
            Dim iCompType As Integer
            Dim bolIsPatternInstance As Boolean
            Dim iModelType As Integer
            Dim i As Integer
            ' When a key appears more than once, the last matching index wins, because each match
            ' simply overwrites the variable.
            For i = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Andere Anzeigestatus löschen" Then strAndereAnzeigestatusLoeschen = ArrEnumWert(i)
                If ArrEnumName(i) = "Unterbaugruppe bearbeiten" Then strUnterBaugruppeEditieren = ArrEnumWert(i)
                If ArrEnumName(i) = "IsFastener" Then strIsFastener = ArrEnumWert(i)
                If ArrEnumName(i) = "Anzeigestatus 1" Then strAnzeigestatus1 = ArrEnumWert(i)
                If ArrEnumName(i) = "Anzeigestatus 2" Then strAnzeigestatus2 = ArrEnumWert(i)
                If ArrEnumName(i) = "Anzeigestatus 3" Then strAnzeigestatus3 = ArrEnumWert(i)
                If ArrEnumName(i) = "Anzeigestatus Aktiv" Then strAnzeigestatusAkt = ArrEnumWert(i)
                If ArrEnumName(i) = "Anzeigestatus Teile" Then strAnzeigestatusTeile = ArrEnumWert(i)
            Next

            ' "0~0" is the marker for an unused display state slot. Every later step for that slot
            ' is skipped or turned into a deletion.
            If strAnzeigestatus1 = "0~0" Then bolStatusAktiv1 = False
            If strAnzeigestatus2 = "0~0" Then bolStatusAktiv2 = False
            If strAnzeigestatus3 = "0~0" Then bolStatusAktiv3 = False

            ' Only the exact strings "True" and "False" are recognised. Any other value, such as
            ' "true" or an empty string, leaves the Boolean at its default of False.
            If strAndereAnzeigestatusLoeschen = "True" Then bolAnzeigestatusAndereStatusLoeschen = True
            If strAndereAnzeigestatusLoeschen = "False" Then bolAnzeigestatusAndereStatusLoeschen = False
            If strUnterBaugruppeEditieren = "True" Then bolUnterBaugruppeEditieren = True
            If strUnterBaugruppeEditieren = "False" Then bolUnterBaugruppeEditieren = False
            If strIsFastener = "True" Then bolIsFastener = True
            If strIsFastener = "False" Then bolIsFastener = False

            ' With all three slots set to "0~0" there is nothing to build, so the routine stops
            ' before touching the document or CommandInProgress.
            If bolStatusAktiv1 = False And bolStatusAktiv2 = False And bolStatusAktiv3 = False Then
                MessageBox.Show("***Alle Anzeigestatus sind im Status Nichts zu machen!!! ***")
                Exit Sub
            End If

            ' "Anzeigestatus Aktiv" holds a slot number that is turned into that slot's state
            ' name. For example, "2" with "Anzeigestatus 2" = "B" gives "B". A value other than
            ' "1", "2" or "3" is kept as given and used directly as a state name.
            If strAnzeigestatusAkt = "1" Then strAnzeigestatusAkt = strAnzeigestatus1
            If strAnzeigestatusAkt = "2" Then strAnzeigestatusAkt = strAnzeigestatus2
            If strAnzeigestatusAkt = "3" Then strAnzeigestatusAkt = strAnzeigestatus3

            ' Everything below works on the document that is active in SolidWorks at call time.
            IswModel = CType(swApp.ActiveDoc, ModelDoc2)
            If IsNothing(IswModel) Then
                MessageBox.Show("Kein Dokument geöffnet!!")
                Exit Sub
            End If

            ' Configuration manager
            swActiveConfiguration = IswModel.GetActiveConfiguration()

            strActiveConfigName = swActiveConfiguration.Name
            ' CommandInProgress stays True for the whole batch of API calls. It is reset on normal
            ' exit and in the Catch block.
            If swApp.CommandInProgress = False Then swApp.CommandInProgress = True

            ' For a part, every existing display state of the active configuration is deleted. The
            ' names are fetched once beforehand, so deletions do not shift the list being walked.
            If IswModel.GetType = swDocumentTypes_e.swDocPART Then
                swActiveConfiguration = IswModel.GetActiveConfiguration()
                AnzeigeStatusNamenArray = swActiveConfiguration.GetDisplayStates   'Namensliste beschaffen
                intStatusAnzahl = swActiveConfiguration.GetDisplayStatesCount()
                For i = 0 To intStatusAnzahl - 1
                    bolStatus = swActiveConfiguration.DeleteDisplayState(AnzeigeStatusNamenArray(i))
                Next i
                ' A part gets only the "Teile" state, and only when that slot is not "0~0". A
                ' failed creation is logged to the list box rather than raised.
                If Not strAnzeigestatusTeile = "0~0" Then
                    bolStatus = swActiveConfiguration.CreateDisplayState(strAnzeigestatusTeile)
                    If Not bolStatus Then lstNestSw.Items.Add(" ***************** Display state name = " & strAnzeigestatusTeile & " ist nicht erstellt!!!!")
                    bolStatus = IswModel.EditRebuild3()
                End If
            End If

            If IswModel.GetType = swDocumentTypes_e.swDocASSEMBLY Then
                swActiveConfiguration = IswModel.GetActiveConfiguration()
                ' Child component of active configuration
                swConfRoot = swActiveConfiguration.GetRootComponent3(True)
                swConfChildComps = swConfRoot.GetChildren()
                AnzeigeStatusNamenArray = swActiveConfiguration.GetDisplayStates   'Namensliste beschaffen

                intStatusAnzahl = swActiveConfiguration.GetDisplayStatesCount()

                ' "Andere Anzeigestatus löschen" decides between wiping every state and deleting
                ' only those whose names match a slot marked "0~0". In the second case, states
                ' that belong to active slots or are unrelated survive.
                If bolAnzeigestatusAndereStatusLoeschen = True Then
                    For i = 0 To intStatusAnzahl - 1
                        bolStatus = swActiveConfiguration.DeleteDisplayState(AnzeigeStatusNamenArray(i))
                    Next i
                Else
                    For i = 0 To intStatusAnzahl - 1
                        If AnzeigeStatusNamenArray(i) = strAnzeigestatus1 And bolStatusAktiv1 = False Then
                            bolStatus = swActiveConfiguration.DeleteDisplayState(AnzeigeStatusNamenArray(i))
                        End If
                        If AnzeigeStatusNamenArray(i) = strAnzeigestatus2 And bolStatusAktiv2 = False Then
                            bolStatus = swActiveConfiguration.DeleteDisplayState(AnzeigeStatusNamenArray(i))
                        End If
                        If AnzeigeStatusNamenArray(i) = strAnzeigestatus3 And bolStatusAktiv3 = False Then
                            bolStatus = swActiveConfiguration.DeleteDisplayState(AnzeigeStatusNamenArray(i))
                        End If
                    Next i
                End If

                bolStatus = IswModel.EditRebuild3()

                ' The names are re-read after the deletions so that the existence check for state
                ' 1 sees the current list. State 1 is created only if it is active and not already
                ' present.
                AnzeigeStatusNamenArray = swActiveConfiguration.GetDisplayStates   'Namensliste beschaffen
                intStatusAnzahl = swActiveConfiguration.GetDisplayStatesCount()
                Dim bolAnzeigestatus1Erzeugen As Boolean = True
                For i = 0 To intStatusAnzahl - 1
                    If strAnzeigestatus1 = AnzeigeStatusNamenArray(i) Then bolAnzeigestatus1Erzeugen = False
                Next i
                If bolStatusAktiv1 = True And bolAnzeigestatus1Erzeugen = True Then 'Anzeigestatus1 noch nicht vorhanden?
                    bolStatus = IswModel.GetActiveConfiguration.CreateDisplayState(strAnzeigestatus1)
                    If Not bolStatus Then lstNestSw.Items.Add(" ***************** Display state name = " & strAnzeigestatus1 & " ist nicht erstellt!!!!")
                End If
                ' State 1 must be active before the component loop, because visibility changes
                ' below apply to the active display state.
                bolStatus = IswModel.GetActiveConfiguration.ApplyDisplayState(strAnzeigestatus1)
                bolStatus = IswModel.EditRebuild3()


                ' Each list grows with ReDim Preserve and starts at count -1, so an empty list
                ' makes a later "For i = 0 To -1" loop run zero times. strTeile collects all
                ' standard parts, strTeilAuszublend only the patterned ones, and strBaugruppe the
                ' non-standard sub-assemblies.
                Dim strTeileNoGeloes() As String = Nothing
                Dim strTeilAuszublend() As String = Nothing
                Dim strTeile() As String = Nothing
                Dim strBaugruppe() As String = Nothing
                Dim strSelByIDStr() As String = Nothing
                Dim intTeileNoGeloes As Integer = -1
                Dim intTeileAuszublend As Integer = -1
                Dim intTeile As Integer = -1
                Dim intBaugruppe As Integer = -1
                Dim intSelByIDStr As Integer = -1
                Dim strPropWertEv As String = "-x-"
                Dim strPropWert As String = "-x-"

                For i = 0 To UBound(swConfChildComps)
                    lstNestSw.Items.Add("------------------" & i & " von " & UBound(swConfChildComps))
                    swChildComp = swConfChildComps(i)

                    ' Suppressed components are only logged. They never enter any list, so later
                    ' show/hide steps leave them alone.
                    If swChildComp.IsSuppressed Then
                        lstNestSw.Items.Add("Komponent: " & swChildComp.GetSelectByIDString & "   IsSuppressed !!!")
                    Else
                        ' strSelByIDStr is indexed by position in the child list rather than by a
                        ' running count. Its upper bound is therefore the position of the last
                        ' unsuppressed child.
                        intSelByIDStr = i
                        ReDim Preserve strSelByIDStr(intSelByIDStr)
                        ' The select-by-ID string is recorded before the lightweight check, so
                        ' lightweight components are still shown in state 1 but are never
                        ' classified.
                        strSelByIDStr(intSelByIDStr) = swChildComp.GetSelectByIDString

                        swModel = swChildComp.IGetModelDoc
                        ' A lightweight component has no model document: it is shown in every state.
                        If IsNothing(swModel) Then Continue For

                        Dim bolIsKompFastener As Boolean = False
                        ' The custom-property test runs only when the "IsFastener" setting is
                        ' True. A component counts as a fastener only if the
                        ' configuration-independent property "IsFastener" resolves to exactly "1".
                        If bolIsFastener = True Then
                            Dim swCustPropMgrFast As ICustomPropertyManager

                            swCustPropMgrFast = swModel.Extension.CustomPropertyManager("")
                            swCustPropMgrFast.Get4("IsFastener", False, strPropWert, strPropWertEv)
                            lstNestSw.Items.Add("bolIsKompFastener = " & CStr(bolIsKompFastener))
                            Try
                                If strPropWertEv = "1" Then
                                    bolIsKompFastener = True
                                    lstNestSw.Items.Add("bolIsKompFastener = " & CStr(bolIsKompFastener))
                                End If
                            Catch ex As Exception
                                lstNestSw.Items.Add("PropWertEv = 1    ------------------------  Fehler")
                            End Try
                        End If

                        iCompType = swModel.Extension.ToolboxPartType
                        bolIsPatternInstance = swChildComp.IsPatternInstance()
                        iModelType = swModel.GetType()

                        lstNestSw.Items.Add(swChildComp.Name2 & " <" & swChildComp.ReferencedConfiguration & ">  Name for Selection:" & swChildComp.GetSelectByIDString)
                        lstNestSw.Items.Add("ToolboxPartType = " & CStr(iCompType))
                        lstNestSw.Items.Add("IsPatternInstance = " & CStr(bolIsPatternInstance))

                        ' ToolboxPartType 1 or 2, or the fastener flag, marks a standard part.
                        ' Anything else is recorded only when its model is an assembly, so plain
                        ' non-standard parts are never hidden in any state.
                        If iCompType = 1 Or iCompType = 2 Or bolIsKompFastener = True Then 'Normteil
                            intTeileNoGeloes = intTeileNoGeloes + 1
                            ReDim Preserve strTeileNoGeloes(intTeileNoGeloes)
                            strTeileNoGeloes(intTeileNoGeloes) = swChildComp.GetSelectByIDString
                            If bolIsPatternInstance Then
                                intTeileAuszublend = intTeileAuszublend + 1
                                ReDim Preserve strTeilAuszublend(intTeileAuszublend)
                                strTeilAuszublend(intTeileAuszublend) = swChildComp.GetSelectByIDString
                            End If
                            intTeile = intTeile + 1
                            ReDim Preserve strTeile(intTeile)
                            strTeile(intTeile) = swChildComp.GetSelectByIDString
                        Else
                            If iModelType = swDocumentTypes_e.swDocASSEMBLY Then
                                intBaugruppe = intBaugruppe + 1
                                ReDim Preserve strBaugruppe(intBaugruppe)
                                strBaugruppe(intBaugruppe) = swChildComp.GetSelectByIDString
                            End If
                        End If
                    End If
                Next i

                ' State 1 is re-applied and rebuilt before selecting, so the show operation lands
                ' in state 1.
                bolStatus = swActiveConfiguration.ApplyDisplayState(strAnzeigestatus1)
                bolStatus = IswModel.EditRebuild3()

                lstNestSw.Items.Add("Display state name: " & strAnzeigestatus1)
                ' Each SelectByID2 call passes True for append, which builds one multi-selection.
                ' ShowComponent2 then makes all recorded components visible in state 1 at once.
                IswModel.ClearSelection2(True)
                Dim SelByID As Integer = 0
                For i = 0 To intSelByIDStr
                    SelByID = SelByID + 1
                    bolStatus = IswModel.Extension.SelectByID2(strSelByIDStr(i), "COMPONENT", 0, 0, 0, True, 0, Nothing, swSelectOption_e.swSelectOptionDefault)
                Next i
                IswModel.ShowComponent2()
                IswModel.ClearSelection2(True)
                bolStatus = IswModel.EditRebuild3()

                ' Each sub-assembly is found again by comparing select-by-ID strings. Its
                ' referenced display state is set to the state 1 name, so that sub-assembly is
                ' expected to have a state of the same name.
                For i = 0 To UBound(swConfChildComps)
                    swChildComp = swConfChildComps(i)

                    For i2 = 0 To intBaugruppe
                        If swChildComp.GetSelectByIDString = strBaugruppe(i2) Then
                            swChildComp.ReferencedDisplayState2 = strAnzeigestatus1
                        End If
                    Next i2
                Next i

                IswModel.ClearSelection2(True)
                bolStatus = IswModel.EditRebuild3()


                ' State 1 is applied first, so state 2 is created while state 1 is active. Only
                ' patterned standard parts are then hidden in state 2.
                If bolStatusAktiv2 = True Then 'Anzeigestatus2 vorhanden?
                    bolStatus = swActiveConfiguration.ApplyDisplayState(strAnzeigestatus1)
                    bolStatus = IswModel.EditRebuild3()

                    bolStatus = IswModel.GetActiveConfiguration.CreateDisplayState(strAnzeigestatus2)
                    If Not bolStatus Then lstNestSw.Items.Add(" ******************* Display state name = " & strAnzeigestatus2 & " ist nicht erstellt!!!!")
                    bolStatus = swActiveConfiguration.ApplyDisplayState(strAnzeigestatus2)
                    bolStatus = IswModel.EditRebuild3()

                    lstNestSw.Items.Add("Display state name: " & strAnzeigestatus2)
                    IswModel.ClearSelection2(True)
                    SelByID = 0
                    ' If no patterned standard part was found, intTeileAuszublend is still -1. The
                    ' loop selects nothing, and HideComponent2 then has an empty selection.
                    For i = 0 To intTeileAuszublend
                        SelByID = SelByID + 1
                        bolStatus = IswModel.Extension.SelectByID2(strTeilAuszublend(i), "COMPONENT", 0, 0, 0, True, 0, Nothing, swSelectOption_e.swSelectOptionDefault)
                    Next i
                    IswModel.HideComponent2()
                    IswModel.ClearSelection2(True)
                    bolStatus = IswModel.EditRebuild3()

                    ' This is the same sub-assembly matching as for state 1, but it points each
                    ' sub-assembly at the state 2 name.
                    For j = 0 To UBound(swConfChildComps)
                        swChildComp = swConfChildComps(j)

                        For i2 = 0 To intBaugruppe
                            If swChildComp.GetSelectByIDString = strBaugruppe(i2) Then
                                swChildComp.ReferencedDisplayState2 = strAnzeigestatus2
                            End If
                        Next i2
                    Next j

                    IswModel.ClearSelection2(True)
                    bolStatus = IswModel.EditRebuild3()
                End If

                ' State 3 follows the same pattern as state 2, but hides every standard part in
                ' strTeile, whether patterned or not.
                If bolStatusAktiv3 = True Then 'Anzeigestatus3 vorhanden?
                    bolStatus = swActiveConfiguration.ApplyDisplayState(strAnzeigestatus1)
                    bolStatus = IswModel.EditRebuild3()

                    bolStatus = IswModel.GetActiveConfiguration.CreateDisplayState(strAnzeigestatus3)
                    If Not bolStatus Then lstNestSw.Items.Add(" ************* Display state name = " & strAnzeigestatus3 & " ist nicht erstellt!!!!")
                    bolStatus = swActiveConfiguration.ApplyDisplayState(strAnzeigestatus3)
                    bolStatus = IswModel.EditRebuild3()

                    lstNestSw.Items.Add("Display state name: " & strAnzeigestatus3)
                    IswModel.ClearSelection2(True)
                    SelByID = 0
                    For i = 0 To intTeile
                        SelByID = SelByID + 1
                        bolStatus = IswModel.Extension.SelectByID2(strTeile(i), "COMPONENT", 0, 0, 0, True, 0, Nothing, swSelectOption_e.swSelectOptionDefault)
                    Next i
                    IswModel.HideComponent2()
                    IswModel.ClearSelection2(True)
                    bolStatus = IswModel.EditRebuild3()

                    ' Sub-assemblies are switched to their own state of the state 3 name, so
                    ' standard parts nested inside them are hidden only if that sub-assembly state
                    ' already hides them.
                    For j = 0 To UBound(swConfChildComps)
                        swChildComp = swConfChildComps(j)

                        For i2 = 0 To intBaugruppe
                            If swChildComp.GetSelectByIDString = strBaugruppe(i2) Then
                                swChildComp.ReferencedDisplayState2 = strAnzeigestatus3
                            End If
                        Next i2
                    Next j

                    IswModel.ClearSelection2(True)
                    bolStatus = IswModel.EditRebuild3()
                End If

                lstNestSw.Items.Add("File = " & IswModel.GetPathName())

                ' The state chosen via "Anzeigestatus Aktiv" is applied last, so the user ends up
                ' in that state rather than in whichever state was built most recently.
                bolStatus = swActiveConfiguration.ApplyDisplayState(strAnzeigestatusAkt)
                bolStatus = IswModel.EditRebuild3()

            End If

            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False

        Catch ex As Exception
            ' Any exception ends the whole run. States already created or changed up to that point
            ' remain in the document, and only the message is shown.
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            MessageBox.Show("AnzeigestatusNormteile:   " & ex.Message)
        End Try

    End Sub

End Class

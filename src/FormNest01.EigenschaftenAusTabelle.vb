Imports SolidWorks.Interop.swconst

Imports SolidWorks.Interop.sldworks


Partial Public Class FormNest01
    Inherits Form


    ''' <summary>
    ''' Works through the configurations chosen in the settings. For each one it writes the custom
    ''' properties listed in one of three ten-row settings tables. ArrEnumName and ArrEnumWert are
    ''' parallel arrays: the setting named at index k takes its value from ArrEnumWert(k). Every
    ''' message goes to lstNestSw, so the list box serves as both progress and error output.
    ''' </summary>
    Private Sub EigenschaftenAusTabelle(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)

        ' ActDocTyp and IswModel are read directly after this call, so it has to come first.
        ActivatedDoc(lstNestSw)

        ' 3 is the drawing value of swDocumentTypes_e. Only parts (1) and assemblies (2) are
        ' handled below.
        If ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
            ' This exit comes before the Try block, so CommandInProgress has not been set yet and
            ' needs no reset here.
            MessageBox.Show("Nicht für SLDDRW !!!")
            Exit Sub
        End If

        ' Each setting below stays "" unless its name turns up in ArrEnumName. The Boolean options
        ' are compared with the exact text "True", so any other value leaves that option off.
        Dim ArrEnumKonfigAll As String = ""
        Dim ArrEnumKonfigAbgl As String = ""
        Dim ArrEnumKonfigBenut As String = ""
        Dim ArrEnumKonfigStand As String = ""
        Dim ArrEnumAbglStandard As String = ""
        Dim ArrEnumKonfigs As String = ""
        Dim ArrEnumTabName As String = ""
        Dim ArrEnumWertUeberschreiben As String = ""
        Dim ArrEnumEigLoeschen As String = ""

        Try

            ' CommandInProgress must be reset on every exit, including the early Exit Sub and the
            ' Catch block.
            If swApp.CommandInProgress = False Then
                ' The flag is set only when it is not already on, and the same Try block turns it
                ' off again on the normal exit, the unknown-type exit and the Catch path.
                swApp.CommandInProgress = True
            End If

            ' Settings missing from ArrEnumName keep the value "". When a name appears twice, the
            ' later entry wins.
            For k As Integer = 0 To ArrEnumName.GetUpperBound(0)

                ' Names must match exactly. ArrEnumWert needs at least as many elements as
                ' ArrEnumName, because the same index k is read from both.
                If ArrEnumName(k) = "Konfiguration-Alle" Then
                    ArrEnumKonfigAll = ArrEnumWert(k)
                End If
                If ArrEnumName(k) = "Konfiguration-abgeleitete" Then
                    ArrEnumKonfigAbgl = ArrEnumWert(k)
                End If
                If ArrEnumName(k) = "Konfiguration-Benutzerdefiniert" Then
                    ArrEnumKonfigBenut = ArrEnumWert(k)
                End If
                If ArrEnumName(k) = "Konfiguration-Standard" Then
                    ArrEnumKonfigStand = ArrEnumWert(k)
                End If
                If ArrEnumName(k) = "Abgeleitete-StandardSM-FLAT-PATTERN" Then
                    ArrEnumAbglStandard = ArrEnumWert(k)
                End If
                If ArrEnumName(k) = "Konfigurationen" Then
                    ArrEnumKonfigs = ArrEnumWert(k)
                End If
                If ArrEnumName(k) = "Tabellenname" Then
                    ArrEnumTabName = ArrEnumWert(k)
                End If
                If ArrEnumName(k) = "Werte überschreiben" Then
                    ArrEnumWertUeberschreiben = ArrEnumWert(k)
                End If
                If ArrEnumName(k) = "Andere Eigenschaften löschen" Then
                    ArrEnumEigLoeschen = ArrEnumWert(k)
                End If

                If ArrEnumName(k) = "Konfigurationen" Then
                    ArrEnumKonfigs = ArrEnumWert(k)
                End If

            Next


            ' arrIndex starts at -1, so the first added name overwrites element 0. If no option
            ' adds anything, element 0 stays Nothing.
            Dim arrConfig(0) As String
            ' This full list of configuration names is read only by the derived-configuration
            ' option and the all-configurations option below.
            Dim arrConfigNames() As String = IswModel.GetConfigurationNames
            Dim arrIndex As Integer = -1
            Dim itm As String
            Dim myConfig As Configuration
            ' The active configuration name is captured before any configuration is shown, so the
            ' model can return to it after the loop.
            myConfig = IswModel.GetActiveConfiguration
            Dim ActConfigName As String = myConfig.Name

            Select Case ActDocTyp
                Case swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY

                    '------konfig(en)-------

                    If ArrEnumKonfigs <> "0~0" And ArrEnumKonfigs <> "AktKonf" Then
                        ' "0~0" and "AktKonf" are special values and are not split. For example,
                        ' "Default;Var1" gives two names, which take arrConfig indexes 0 and 1 as
                        ' arrIndex goes from -1 to 1.
                        Dim Konfignamen() As String = Split(ArrEnumKonfigs, ";", -1)

                        For y As Integer = 0 To Konfignamen.GetUpperBound(0)
                            arrIndex += 1
                            ReDim Preserve arrConfig(arrIndex)
                            arrConfig(arrIndex) = Konfignamen(y)
                        Next

                    End If

                    '----------------

                    If ArrEnumAbglStandard = "True" Then
                        ' Entries are added in a fixed order: explicit names, then the
                        ' flat-pattern configuration, then "Standard", then the empty file-level
                        ' entry, then derived configurations.
                        arrIndex += 1
                        ReDim Preserve arrConfig(arrIndex)
                        arrConfig(arrIndex) = "StandardSM-FLAT-PATTERN"
                    End If

                    ' Names are not checked for duplicates, so "Standard" can appear twice if it
                    ' was also listed explicitly, and it is then processed twice.
                    If ArrEnumKonfigStand = "True" Then
                        arrIndex += 1
                        ReDim Preserve arrConfig(arrIndex)
                        arrConfig(arrIndex) = "Standard"
                    End If

                    ' An empty configuration name addresses the document-level custom properties
                    ' instead of a configuration.
                    If ArrEnumKonfigBenut = "True" Then
                        arrIndex += 1
                        ReDim Preserve arrConfig(arrIndex)
                        arrConfig(arrIndex) = ""
                    End If

                    ' Every configuration is looked up by name and only derived ones are kept. The
                    ' flat-pattern configuration is always skipped here, so only the option above
                    ' can add it.
                    If ArrEnumKonfigAbgl = "True" Then
                        For Each itm In arrConfigNames
                            myConfig = IswModel.GetConfigurationByName(itm)

                            If myConfig.IsDerived Then
                                If itm = "StandardSM-FLAT-PATTERN" Then
                                Else
                                    arrIndex += 1
                                    ReDim Preserve arrConfig(arrIndex)
                                    arrConfig(arrIndex) = itm
                                End If
                            End If
                        Next
                    End If

                    ' Choosing all configurations replaces every entry collected above, so the
                    ' empty entry for the file properties has to be added again.
                    If ArrEnumKonfigAll = "True" Then
                        ' For example, with three configurations, arrConfig holds indexes 0 to 2
                        ' and the file-level entry goes to index 3. ReDim Preserve allocates a new
                        ' array, so arrConfigNames itself does not grow.
                        arrConfig = arrConfigNames
                        If ArrEnumKonfigBenut = "True" Then
                            arrIndex = arrConfig.GetUpperBound(0) + 1
                            ReDim Preserve arrConfig(arrIndex)
                            arrConfig(arrIndex) = ""
                        End If
                    End If

                    ' The active configuration alone overrides every other selection, and ReDim
                    ' Preserve cuts the list to one entry.
                    If ArrEnumKonfigs = "AktKonf" Then
                        ' This check runs last, so it wins even when other options set the
                        ' all-configurations or derived choices.
                        ReDim Preserve arrConfig(0)
                        arrConfig(0) = ActConfigName
                    End If


                ' Drawings already leave the method earlier. In this branch, only arrConfigNames
                ' is reduced to one empty name, and arrConfig is left as it is.
                Case swDocumentTypes_e.swDocDRAWING

                    ReDim Preserve arrConfigNames(0)
                    arrConfigNames(0) = ""

                    '--------------------


                Case Else

                    ' The document type is neither part, assembly nor drawing, so no configuration
                    ' list exists and the method stops before it writes anything.
                    MessageBox.Show("Dokument Typ unbekant !!!")
                    If swApp.CommandInProgress = True Then
                        swApp.CommandInProgress = False
                    End If
                    Exit Sub

            End Select

            ' These hold sheet-metal data taken from a part. gemessen also works as the "already
            ' measured" flag, and "-x-" stays in stringLT when no sheet-metal feature is found.
            Dim gemessen As Double = 0
            Dim stringLT As String = "-x-"
            Dim stringWert As String = "-x-"


            If ActDocTyp = swDocumentTypes_e.swDocPART Then


                ' The top-level feature tree is walked in order with FirstFeature and
                ' GetNextFeature, and the walk ends when GetNextFeature returns Nothing.
                Dim featTeilAll As IFeature = IswModel.FirstFeature

                Dim swFeatures As IFeature

                While Not IsNothing(featTeilAll)

                    ' gemessen = 0 limits the thickness read to the first base flange found.
                    If featTeilAll.GetTypeName2 = "SMBaseFlange" And gemessen = 0 Then

                        stringLT = "LT"
                        Dim swBFase As IBaseFlangeFeatureData

                        ' The feature definition is cast to base-flange data to read its
                        ' thickness, which the SolidWorks API reports in meters.
                        swBFase = featTeilAll.IGetDefinition
                        gemessen = swBFase.Thickness

                        ' Rounds the thickness to six decimals, for example 0.0015000000004 gives
                        ' 1500 and then 0.0015.
                        Dim intGemessen As Long = (gemessen * 1000000)
                        gemessen = (intGemessen / 1000000)

                    End If

                    ' Any bend sub-feature under these sheet metal features changes the marker
                    ' from "LT" to "LKT".
                    If featTeilAll.GetTypeName2 = "SMBaseFlange" Or featTeilAll.GetTypeName2 = "EdgeFlange" Or featTeilAll.GetTypeName2 = "FlattenBends" Or featTeilAll.GetTypeName2 = "ProcessBends" Then

                        ' Only the sub-features of the four sheet-metal feature types listed above
                        ' are searched for bends.
                        swFeatures = featTeilAll.GetFirstSubFeature

                        While Not IsNothing(swFeatures)

                            If swFeatures.GetTypeName2 = "SketchBend" Or swFeatures.GetTypeName2 = "OneBend" Then
                                stringLT = "LKT"
                            End If

                            swFeatures = swFeatures.GetNextSubFeature

                        End While

                    End If

                    featTeilAll = featTeilAll.GetNextFeature

                End While

            End If

            ' There are always ten rows (0 to 9). If the table name is not "Tabelle A", "Tabelle
            ' B" or "Tabelle C", every row stays unset and fails the three-part check below.
            Dim ArrEnumEigTabelle(9) As String
            ' These three arrays run in parallel: index n holds the name, type and value of one
            ' table property. They start with one element and grow only for valid rows.
            Dim ArrEnumEigName(0) As String
            Dim ArrEnumEigValue(0) As String
            Dim ArrEnumEigTyp(0) As String

            If ArrEnumTabName = "Tabelle A" Then
                ' Each table row is a separate settings entry, and the ten entries are copied in
                ' row order.
                ArrEnumEigTabelle(0) = setTing.EigTblA_0
                ArrEnumEigTabelle(1) = setTing.EigTblA_1
                ArrEnumEigTabelle(2) = setTing.EigTblA_2
                ArrEnumEigTabelle(3) = setTing.EigTblA_3
                ArrEnumEigTabelle(4) = setTing.EigTblA_4
                ArrEnumEigTabelle(5) = setTing.EigTblA_5
                ArrEnumEigTabelle(6) = setTing.EigTblA_6
                ArrEnumEigTabelle(7) = setTing.EigTblA_7
                ArrEnumEigTabelle(8) = setTing.EigTblA_8
                ArrEnumEigTabelle(9) = setTing.EigTblA_9
            End If

            If ArrEnumTabName = "Tabelle B" Then
                ArrEnumEigTabelle(0) = setTing.EigTblB_0
                ArrEnumEigTabelle(1) = setTing.EigTblB_1
                ArrEnumEigTabelle(2) = setTing.EigTblB_2
                ArrEnumEigTabelle(3) = setTing.EigTblB_3
                ArrEnumEigTabelle(4) = setTing.EigTblB_4
                ArrEnumEigTabelle(5) = setTing.EigTblB_5
                ArrEnumEigTabelle(6) = setTing.EigTblB_6
                ArrEnumEigTabelle(7) = setTing.EigTblB_7
                ArrEnumEigTabelle(8) = setTing.EigTblB_8
                ArrEnumEigTabelle(9) = setTing.EigTblB_9
            End If

            If ArrEnumTabName = "Tabelle C" Then
                ArrEnumEigTabelle(0) = setTing.EigTblC_0
                ArrEnumEigTabelle(1) = setTing.EigTblC_1
                ArrEnumEigTabelle(2) = setTing.EigTblC_2
                ArrEnumEigTabelle(3) = setTing.EigTblC_3
                ArrEnumEigTabelle(4) = setTing.EigTblC_4
                ArrEnumEigTabelle(5) = setTing.EigTblC_5
                ArrEnumEigTabelle(6) = setTing.EigTblC_6
                ArrEnumEigTabelle(7) = setTing.EigTblC_7
                ArrEnumEigTabelle(8) = setTing.EigTblC_8
                ArrEnumEigTabelle(9) = setTing.EigTblC_9
            End If

            Dim zaehl As Integer = -1
            For a As Integer = 0 To 9

                ' Each table row must be "Name÷Type÷Value" with exactly three non-empty parts. Any
                ' other row is skipped, so valid rows keep their table order without gaps.
                Dim myStr() As String = Split(ArrEnumEigTabelle(a), "÷", -1) ' divise code

                ' For example, "Material÷30÷Steel" splits into three parts (upper bound 2) and is
                ' used. A value that contains ÷ itself yields four or more parts, and that row is
                ' skipped.
                If myStr.GetUpperBound(0) = 2 Then
                    If (myStr(0) <> "" And myStr(1) <> "" And myStr(2) <> "") Then
                        zaehl += 1
                        ' All three arrays grow together, so their indexes stay aligned. With
                        ' valid rows 0, 4 and 7, zaehl ends at 2.
                        ReDim Preserve ArrEnumEigTyp(zaehl) : ReDim Preserve ArrEnumEigValue(zaehl) : ReDim Preserve ArrEnumEigName(zaehl)
                        ArrEnumEigName(zaehl) = myStr(0) : ArrEnumEigTyp(zaehl) = myStr(1) : ArrEnumEigValue(zaehl) = myStr(2)
                    End If
                End If

            Next

            Dim ArrEnumEigNameOrig(0) As String

            ' Each collected configuration name is handled in turn, including the empty name for
            ' the file-level properties.
            For j As Integer = 0 To arrConfig.GetUpperBound(0)

                ' A value of -1 means this configuration has no custom properties yet, and the
                ' table is then written even when overwriting is off.
                Dim arrCustomCounter As Long = -1

                ' Activating and rebuilding each configuration lets the resolved values read back
                ' below match that configuration. The returned flag is logged, not checked.
                Dim vKonfigs As Boolean = IswModel.ShowConfiguration2(arrConfig(j))
                IswModel.EditRebuild3()

                ' The log line shows the result of ShowConfiguration2 next to the configuration
                ' name, which makes failed switches visible.
                lstNestSw.Items.Add("------------------------------------------------------------- " & vKonfigs & "         " & arrConfig(j))

                Dim swCustProp As ICustomPropertyManager = IswModel.Extension.CustomPropertyManager(arrConfig(j))
                ' When GetNames returns Nothing, arrCustomCounter stays at -1 and the
                ' configuration counts as having no properties.
                Dim arrPropertyName As Object = swCustProp.GetNames

                If IsNothing(arrPropertyName) = False Then

                    ' ArrEnumEigNameOrig is shared across configurations, but only indexes 0 to
                    ' arrCustomCounter are read, so leftover names from an earlier configuration
                    ' are ignored.
                    For i As Integer = LBound(arrPropertyName) To UBound(arrPropertyName)

                        arrCustomCounter += 1

                        ReDim Preserve ArrEnumEigNameOrig(arrCustomCounter)
                        ' The existing names are recorded so that the delete step and the exists
                        ' check below can compare table names against them.
                        ArrEnumEigNameOrig(arrCustomCounter) = arrPropertyName(i)
                        Dim vntValBefor As String
                        Dim vnt As String
                        Dim TypVal As Integer

                        vntValBefor = arrPropertyName(i)

                        TypVal = swCustProp.GetType2(vntValBefor)

                        vnt = ""
                        Dim vnt1 As String = ""
                        swCustProp.Get2(vntValBefor, vnt, vnt1)

                    Next
                End If

                ' ArrEnumEigLoeschen must hold text that converts to Boolean, such as True or
                ' False. Any other text throws and ends in the Catch block.
                If ArrEnumEigLoeschen = True Then

                    ' Example: existing properties A, B and C with table names A and D. B and C
                    ' are deleted. The deleted names stay in ArrEnumEigNameOrig, but they never
                    ' match a table name, so the exists check below is not affected.
                    For m As Integer = 0 To arrCustomCounter
                        Dim vork As Boolean = False
                        For n As Integer = 0 To ArrEnumEigName.GetUpperBound(0)
                            If ArrEnumEigName(n) = ArrEnumEigNameOrig(m) Then vork = True
                        Next
                        If vork = False Then
                            swCustProp.Delete2(ArrEnumEigNameOrig(m))
                        End If
                    Next

                End If


                ' Each valid table row is written or skipped independently, in table order.
                For i As Integer = 0 To ArrEnumEigName.GetUpperBound(0)

                    lstNestSw.Items.Add("-----------------------" & i)

                    Dim bolVorhanden As Boolean

                    ' --------------------------------------------------------------------
                    Dim invWert As String = vbNullString

                    ' ArrEnumWertUeberschreiben follows the same conversion rule as
                    ' ArrEnumEigLoeschen.
                    If ArrEnumWertUeberschreiben = True Or arrCustomCounter < 0 Then       ' ### überschreiben          

                        invWert = ArrEnumEigValue(i)

                        If Strings.Left(ArrEnumEigValue(i), 3) = "SW-" Then

                            invWert = """" & ArrEnumEigValue(i) & "@" & arrConfig(j) & "@" & ActDocNameExt & """"

                        End If


                        ' The type text from the table is passed where Add3 expects an integer
                        ' type code. The last argument, 1, makes Add3 delete any existing property
                        ' with that name and add it again.
                        Dim intRes As Long = swCustProp.Add3(ArrEnumEigName(i), ArrEnumEigTyp(i), invWert, 1)
                        ' Only a nonzero Add3 result is logged, together with the value that was
                        ' sent.
                        If intRes <> 0 Then lstNestSw.Items.Add("intRes  = " & intRes & "         " & invWert)
                        Dim vnt1 As String = ""
                        ' Get2 overwrites invWert with the stored text and fills vnt1 with the
                        ' resolved value, so the log shows both forms.
                        swCustProp.Get2(ArrEnumEigName(i), invWert, vnt1)
                        lstNestSw.Items.Add("Name: " & ArrEnumEigName(i) & "    Value: " & invWert & "    Resolved value: " & vnt1)
                    Else                                                          '### nicht überschreiben          

                        bolVorhanden = False

                        ' Only names missing from this configuration are added when overwriting is
                        ' off.
                        For f As Integer = 0 To arrCustomCounter
                            ' The match is exact, and all existing names are checked even after a
                            ' match is found.
                            If ArrEnumEigName(i) = ArrEnumEigNameOrig(f) Then
                                bolVorhanden = True
                            End If
                        Next

                        If bolVorhanden = False Then

                            swCustProp.Get4(ArrEnumEigName(i), False, invWert, stringWert)

                            ' The value written is always the table value. Whatever Get4 put into
                            ' invWert is replaced here.
                            invWert = ArrEnumEigValue(i)

                            If Strings.Left(ArrEnumEigValue(i), 3) = "SW-" Then

                                invWert = """" & ArrEnumEigValue(i) & "@" & arrConfig(j) & "@" & ActDocNameExt & """"

                            End If


                            ' The add options, the logging and the read-back are the same as in
                            ' the overwrite branch.
                            Dim intRes As Long = swCustProp.Add3(ArrEnumEigName(i), ArrEnumEigTyp(i), invWert, 1)
                            If intRes <> 0 Then lstNestSw.Items.Add("intRes  = " & intRes & "         " & invWert)

                            Dim vnt1 As String = ""
                            swCustProp.Get2(ArrEnumEigName(i), invWert, vnt1)
                            lstNestSw.Items.Add("Name: " & ArrEnumEigName(i) & "    Value: " & invWert & "    Resolved value: " & vnt1)

                        End If
                        ' ------------------------------------------------------------------
                    End If
                Next i

            Next j

            ' This only runs after a loop without errors. An exception leaves the last shown
            ' configuration active.
            IswModel.ShowConfiguration2(ActConfigName)
            ' A rebuild after switching back makes the restored configuration show its resolved
            ' values again.
            IswModel.EditRebuild3()

            If swApp.CommandInProgress = True Then
                ' This is the normal exit path, and it turns off the command flag set at the
                ' start.
                swApp.CommandInProgress = False
            End If

        Catch ex As Exception

            ' An error is logged only to the list box. The configuration loop stops at the first
            ' failing property.
            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If
            ' Only the exception message is logged. The method does not rethrow, so the caller
            ' cannot tell that the run failed.
            lstNestSw.Items.Add("EigenschaftenAusTabelle: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::  " & ex.Message)

        End Try

    End Sub




End Class

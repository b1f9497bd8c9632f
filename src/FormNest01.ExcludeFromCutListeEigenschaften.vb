' Two form procedures work on the SolidWorks document picked by ActivatedDoc and log their
' progress to the lstNestSw list box. ExcludeFromCutListe walks a part's feature chain, marks each
' cut-list folder that holds bodies as excluded from the cut list, then rebuilds once.
' Eigenschaften reads named settings from two parallel arrays and turns them into a list of
' configuration names. For each name it builds a text expression and passes it, with the property
' name and type, to EigAdd3. Both procedures set swApp.CommandInProgress while working and clear
' it on each exit path, including their catch blocks.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Data.SQLite
Imports System.Math
Imports ClassLibraryNestSw
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Public Class FormNest01
    Inherits Form


    Private Sub ExcludeFromCutListe(ByVal ArrEnumName As Array, ByVal ArrEnumWert As Array, ByVal ArrEnumbol As Array)

        ' ActivatedDoc runs before anything below reads ActDocTyp or IswModel.
        ActivatedDoc(lstNestSw)

        Try

            Cursor = Cursors.WaitCursor
            ' CommandInProgress tells SolidWorks that an outside command is running, which speeds
            ' up a series of API calls. The early exits and the catch block also clear it.
            If swApp.CommandInProgress = False Then swApp.CommandInProgress = True

            ' Any document that is not a part stops here with a message, after the command flag
            ' and cursor are reset.
            If ActDocTyp <> swDocumentTypes_e.swDocPART Then
                MessageBox.Show("Nur für SLDPRT !!!")
                If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            Dim Feat As IFeature

            Feat = IswModel.FirstFeature
            ' A document with no features returns early, with the cursor and command flag reset
            ' the same way as above.
            If Feat Is Nothing Then
                If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                Me.Cursor = Cursors.Default
                Exit Sub
            End If


            ' Walks the features one by one via GetNextFeature until it returns Nothing.
            Do While Not Feat Is Nothing

                If Feat.GetTypeName2 = "CutListFolder" Then

                    Dim BodyFolder As BodyFolder
                    Dim Cnt As Integer
                    BodyFolder = Feat.GetSpecificFeature2
                    Cnt = BodyFolder.GetBodyCount
                    ' Empty folders are skipped, but Feat must be advanced before Continue Do,
                    ' otherwise the loop would test the same feature forever.
                    If Cnt < 1 Then Feat = Feat.GetNextFeature : Continue Do

                    ' Each folder is logged before it is excluded, and selecting the last item
                    ' keeps the newest entry scrolled into view.
                    lstNestSw.Items.Add("Feature name: " & Feat.Name)
                    lstNestSw.Items.Add("  Feature type: " & Feat.GetTypeName2())
                    lstNestSw.Items.Add("  ")
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    Feat.ExcludeFromCutList = True

                End If
                Feat = Feat.GetNextFeature


            Loop

            ' One rebuild after the loop applies all exclusions together rather than one folder at
            ' a time.
            IswModel.EditRebuild3()

            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False

        Catch ex As Exception
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False

            ' Errors are only logged; exclusions set before the failure stay in place and no
            ' rebuild runs.
            lstNestSw.Items.Add("ZeichnungStruktur: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::" _
                             & "  " & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Settings are found by name, so the order of entries in ArrEnumName does not matter, while
    ''' ArrEnumWert must supply the value at the same index. The text "0~0" marks a setting as
    ''' unused, and flags arrive as the text "True".
    ''' </summary>
    Private Sub Eigenschaften(ByVal ArrEnumName As Array, ByVal ArrEnumWert As Array, ByVal ArrEnumbol As Array)
        '20-09-24
        '16-10-2024
        '30-05-2025 neue DrwCreate mit EigADD
        '15-06-25 Nur nich Int ersetzen

        Dim Konf_Alle As String = ""
        Dim Konf_abgeleitete As String = ""
        Dim KonfBenutzerdefiniert As String = ""
        Dim KonfStandard As String = ""
        Dim AbgStandardSMFLATPATTERN As String = ""
        Dim Konfigurationen As String = ""
        Dim EigName As String = ""
        Dim EigTyp As String = ""
        Dim Text1 As String = ""
        Dim Wert1 As String = ""
        Dim Text2 As String = ""
        Dim Wert2 As String = ""
        Dim Text3 As String = ""
        Dim Wert3 As String = ""
        Dim Text4 As String = ""
        Dim Wert4 As String = ""

        'Namen finden

        Try

            If swApp.CommandInProgress = False Then swApp.CommandInProgress = True



            ' An entry whose name matches none of these is ignored, and if a name appears twice
            ' the later value wins; an absent name keeps its empty default.
            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)

                If ArrEnumName(i) = "Konfiguration-Alle" Then Konf_Alle = ArrEnumWert(i)
                If ArrEnumName(i) = "Konfiguration-abgeleitete" Then Konf_abgeleitete = ArrEnumWert(i)
                If ArrEnumName(i) = "Konfiguration-Benutzerdefiniert" Then KonfBenutzerdefiniert = ArrEnumWert(i)
                If ArrEnumName(i) = "Konfiguration-Standard" Then KonfStandard = ArrEnumWert(i)
                If ArrEnumName(i) = "Abgeleitete-StandardSM-FLAT-PATTERN" Then AbgStandardSMFLATPATTERN = ArrEnumWert(i)
                If ArrEnumName(i) = "Konfigurationen" Then Konfigurationen = ArrEnumWert(i)

                If ArrEnumName(i) = "Eigenschaften Name" Then EigName = ArrEnumWert(i)
                If ArrEnumName(i) = "DataTyp" Then EigTyp = ArrEnumWert(i)
                If ArrEnumName(i) = "Text1" Then Text1 = ArrEnumWert(i)
                If ArrEnumName(i) = "Wert1" Then Wert1 = ArrEnumWert(i)
                If ArrEnumName(i) = "Text2" Then Text2 = ArrEnumWert(i)
                If ArrEnumName(i) = "Wert2" Then Wert2 = ArrEnumWert(i)
                If ArrEnumName(i) = "Text3" Then Text3 = ArrEnumWert(i)
                If ArrEnumName(i) = "Wert3" Then Wert3 = ArrEnumWert(i)
                If ArrEnumName(i) = "Text4" Then Text4 = ArrEnumWert(i)
                If ArrEnumName(i) = "Wert4" Then Wert4 = ArrEnumWert(i)

            Next

            ' ArrKonf starts with one slot and IndexArKonf at -1, so the first append reuses slot
            ' 0. If no option adds a name, ArrKonf keeps that single unset element and the write
            ' loop still runs once with it.
            Dim ArrKonf(0) As String
            Dim ArrConf() As String = IswModel.GetConfigurationNames
            Dim IndexArKonf As Integer = -1

            Select Case ActDocTyp

                Case swDocumentTypes_e.swDocPART, swDocumentTypes_e.swDocASSEMBLY 'sldprt, sldasm


                    ' Konfigurationen holds "0~0", "AktKonf" or a semicolon list; for example
                    ' "A;B" appends A and then B.
                    If Konfigurationen <> "0~0" And Konfigurationen <> "AktKonf" Then
                        Dim KonfCollection() As String
                        KonfCollection = Split(Konfigurationen, ";")

                        For i As Integer = 0 To KonfCollection.GetUpperBound(0)
                            IndexArKonf = IndexArKonf + 1
                            ReDim Preserve ArrKonf(IndexArKonf)
                            ArrKonf(IndexArKonf) = KonfCollection(i)
                        Next

                    End If

                    'Flach ist Abgeleitet und nicht Konfiguration
                    If AbgStandardSMFLATPATTERN = "True" Then
                        IndexArKonf = IndexArKonf + 1
                        ReDim Preserve ArrKonf(IndexArKonf)
                        ArrKonf(IndexArKonf) = "StandardSM-FLAT-PATTERN"
                    End If


                    ' The flags append in this fixed order after the explicit list, so a name can
                    ' appear twice if it was also listed there.
                    If KonfStandard = "True" Then
                        IndexArKonf = IndexArKonf + 1
                        ReDim Preserve ArrKonf(IndexArKonf)
                        ArrKonf(IndexArKonf) = "Standard"
                    End If

                    ' The custom option adds an empty configuration name, which ends up in the
                    ' expression as value@@document.
                    If KonfBenutzerdefiniert = "True" Then
                        IndexArKonf = IndexArKonf + 1
                        ReDim Preserve ArrKonf(IndexArKonf)
                        ArrKonf(IndexArKonf) = ""
                    End If

                    If Konf_abgeleitete = "True" Then
                        Dim Conf As Configuration
                        For i As Integer = 0 To ArrConf.GetUpperBound(0)
                            Conf = IswModel.GetConfigurationByName(ArrConf(i))

                            ' Derived configurations are added except StandardSM-FLAT-PATTERN,
                            ' which only its own flag above adds, so it is not listed twice.
                            If Conf.IsDerived() Then
                                If ArrConf(i) <> "StandardSM-FLAT-PATTERN" Then
                                    IndexArKonf = IndexArKonf + 1
                                    ReDim Preserve ArrKonf(IndexArKonf)
                                    ArrKonf(IndexArKonf) = ArrConf(i)
                                End If

                            End If
                        Next
                    End If

                    ' Konf_Alle discards everything gathered so far and uses all names from
                    ' GetConfigurationNames.
                    If Konf_Alle = "True" Then
                        ArrKonf = ArrConf
                    End If

                    ' Because it is checked last, AktKonf overrides every other option and leaves
                    ' exactly the active configuration.
                    If Konfigurationen = "AktKonf" Then
                        Dim Conf As Configuration
                        Conf = IswModel.GetActiveConfiguration
                        ReDim Preserve ArrKonf(0)
                        ArrKonf(0) = Conf.Name
                    End If

                ' A drawing gets one empty configuration name, so the write loop below runs once.
                Case swDocumentTypes_e.swDocDRAWING 'sldrwd
                    ReDim Preserve ArrKonf(0)
                    ArrKonf(0) = ""

                ' Unknown document types leave before any property work.
                Case Else
                    MessageBox.Show("Dokument Typ unbekant !!!")
                    If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                    Exit Sub
            End Select

            ' "0~0" as the property name means none was given, so nothing is written and only a
            ' notice is logged.
            If EigName = "0~0" Then
                lstNestSw.Items.Add("::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::Eigenschaftenname darf nicht '0~0' sein " _
       & " ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::")

                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            Else

                For i As Integer = 0 To ArrKonf.GetUpperBound(0)

                    Dim EigAddr As String
                    EigAddr = ""

                    If Text1 <> "0~0" Then EigAddr = Text1
                    If Wert1 <> "0~0" Then EigAddr = EigAddr & Chr(34) & Wert1 & "@" & ArrKonf(i) & "@" & ActDocNameExt & Chr(34)
                    If Text2 <> "0~0" Then EigAddr = EigAddr & Text2
                    If Wert2 <> "0~0" Then EigAddr = EigAddr & Chr(34) & Wert2 & "@" & ArrKonf(i) & "@" & ActDocNameExt & Chr(34)
                    If Text3 <> "0~0" Then EigAddr = EigAddr & Text3
                    If Wert3 <> "0~0" Then EigAddr = EigAddr & Chr(34) & Wert3 & "@" & ArrKonf(i) & "@" & ActDocNameExt & Chr(34)
                    If Text4 <> "0~0" Then EigAddr = EigAddr & Text4
                    If Wert4 <> "0~0" Then EigAddr = EigAddr & Chr(34) & Wert4 & "@" & ArrKonf(i) & "@" & ActDocNameExt & Chr(34)

                    lstNestSw.Items.Add("Konfiguration zu aktualisieren: " & ArrKonf(i))
                    ' EigAdd3 receives the property name, type, built expression and the current
                    ' configuration name, and its return value is logged as the new value.
                    lstNestSw.Items.Add("NeueWert: " & EigAdd3(EigName, EigTyp, EigAddr, 0, ArrKonf(i)))
                    lstNestSw.Items.Add("")


                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                Next
            End If


            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False


        Catch ex As Exception

            ' A failure in any configuration ends the loop, so the remaining configurations are
            ' not processed; only the message is logged.
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False

            lstNestSw.Items.Add("ZeichnungStruktur: ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::" _
                             & "  " & ex.Message)

        End Try

    End Sub

End Class

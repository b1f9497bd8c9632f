Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swcommands
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.swdocumentmgr

Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reads its options from the parallel arrays ArrEnumName and ArrEnumWert, matched by index. It
    ''' then replaces the display states of the active configuration.
    ''' </summary>
    Private Sub AnzeigestatusSort(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        'Hier werden die Anzeigestatus in alfabetische folge umgestellt.

        Try

            ' "-x-" marks an option missing from the arrays. Prefix, suffix and separator then go
            ' into new names as that text.
            Dim strAnzeigestatusDel As String = "-x-"
            Dim strNeueNamen As String = "-x-"
            Dim strAnfangStatus As String = "-x-"
            Dim strEndStatus As String = "-x-"
            Dim strAnzeigestatusStart As String = "-x-"
            Dim strSeperator As String = "-x-"
            Dim strAnzeigestatusEnd As String = "-x-"


            Dim lngNummer As Integer = 0
            Dim strSTDate As String
            Dim bAnzeigestatusSort As Boolean
            Dim arrANZAnzeigestatus As Object
            Dim strANZStatus() As String
            Dim strSortANZStatus() As String
            Dim strActiveSortconfig As String
            Dim i As Integer
            Dim iCount As Integer


            For i = 0 To ArrEnumName.GetUpperBound(0)
                ' Option labels must match exactly. If a label repeats, the last value wins.
                If ArrEnumName(i) = "Alte Anzeigestatus löschen" Then strAnzeigestatusDel = ArrEnumWert(i)
                If ArrEnumName(i) = "Neuer Name" Then strNeueNamen = ArrEnumWert(i)
                If ArrEnumName(i) = "Prefix" Then strAnfangStatus = ArrEnumWert(i)
                If ArrEnumName(i) = "Suffix" Then strEndStatus = ArrEnumWert(i)
                If ArrEnumName(i) = "Anfang Index" Then strAnzeigestatusStart = ArrEnumWert(i)
                If ArrEnumName(i) = "Separator" Then strSeperator = ArrEnumWert(i)
                If ArrEnumName(i) = "Anzeigestatus zu aktivieren" Then strAnzeigestatusEnd = ArrEnumWert(i)
            Next i


            Try


                ' Relies on implicit String-to-Integer conversion. "Kein", "-x-" or other text
                ' throws, so counting starts at 0.
                lngNummer = strAnzeigestatusStart


            Catch ex As Exception

                lngNummer = 0

            End Try


            IswModel = swApp.ActiveDoc

            If IsNothing(IswModel) Then
                MessageBox.Show("Kein Dokument geöffnet!!")
                Exit Sub
            End If


            ' Gives year, two-digit month and two-digit day with no dots, despite the "YYYY.MM.DD"
            ' keyword. Month 3 becomes "03".
            strSTDate = Now.Year
            'Den aktuellen Monat ermitteln und der Date hinzufügen.
            If Now.Month > 9 Then
                strSTDate = strSTDate & Now.Month
            Else
                strSTDate = strSTDate & "0" & Now.Month
            End If

            'Den aktuellen Tag ermitteln und der Date hinzufügen.
            If Now.Day > 9 Then
                strSTDate = strSTDate & Now.Day
            Else
                strSTDate = strSTDate & "0" & Now.Day
            End If


            Erase strANZStatus
            Erase strSortANZStatus


            Dim swDConf As Configuration

            swDConf = IswModel.GetActiveConfiguration
            strActiveSortconfig = swDConf.Name


            'Wenn im Helpfenster ein Keine ausgewählt ist, wird die Variable Clear.
            If strAnfangStatus = "Kein" Then strAnfangStatus = ""

            ' "YYYY.MM.DD" and "Konf" are keywords, replaced by the date or the active
            ' configuration name.
            If strAnfangStatus = "YYYY.MM.DD" Then strAnfangStatus = strSTDate
            If strAnfangStatus = "Konf" Then strAnfangStatus = strActiveSortconfig

            'Wenn im Helpfenster ein Keine ausgewählt ist, wird die Variable Clear.
            If strEndStatus = "Kein" Then strEndStatus = ""

            If strEndStatus = "YYYY.MM.DD" Then strEndStatus = strSTDate
            If strEndStatus = "Konf" Then strEndStatus = strActiveSortconfig

            'Wenn im Helpfenster ein Keine ausgewählt ist, wird die Variable Clear.
            If strSeperator = "Kein" Then strSeperator = ""

            If Not swApp.CommandInProgress Then
                swApp.CommandInProgress = True
            End If

            arrANZAnzeigestatus = swDConf.GetDisplayStates
            ' With no display states, iCount is -1 and the arrays stay Nothing. Array.Sort then
            ' throws and the outer Catch reports it.
            iCount = swDConf.GetDisplayStatesCount - 1
            ' Whether the new state of entry i was created: only then is its old state deleted.
            Dim bErstellt(iCount) As Boolean


            For i = 0 To iCount
                ReDim Preserve strANZStatus(i)
                ReDim Preserve strSortANZStatus(i)

                ' strANZStatus keeps the old names for applying and deleting, and strSortANZStatus
                ' receives the new names. Both are sorted the same way, so entry i of one pairs
                ' with entry i of the other.
                strANZStatus(i) = arrANZAnzeigestatus(i)
                strSortANZStatus(i) = arrANZAnzeigestatus(i)

            Next i


            'Die Anzeigestatus sortieren.
            System.Array.Sort(strANZStatus)
            System.Array.Sort(strSortANZStatus)

            Select Case strNeueNamen


                ' Same names as before: a state cannot be created under a name that still exists,
                ' so this goes in two passes. First "A-" copies are made and the originals
                ' deleted, then the original names are created from the copies and the copies
                ' deleted.
                Case "Wie alter"

                    'Alle Anzeigestatus ansteuern
                    'Die Anzeigestatus werden in neuen Anzeigestatus umbenennen.
                    For i = 0 To iCount
                        strSortANZStatus(i) = "A-" & strSortANZStatus(i)

                    Next i

                    'Die Anzeigestatus umbenennen damit sie ohne Problem per Code löschen lassen.
                    'Die Anzeigestatus sind nach umbenennung verschwunden und könnten ohne Probleme per Code gelöscht werden.
                    For i = 0 To iCount
                        ' The state to copy is applied and rebuilt before CreateDisplayState, so
                        ' the new state starts from its look.
                        IswModel.GetActiveConfiguration.ApplyDisplayState(strANZStatus(i))
                        bAnzeigestatusSort = IswModel.EditRebuild3


                        'Temporär einfügen um zu checken.
                        bAnzeigestatusSort = swDConf.CreateDisplayState("A-" & strANZStatus(i))
                        If bAnzeigestatusSort Then lstNestSw.Items.Add("Anzeigestatus = " & "A-" & strANZStatus(i) & " erstellt") Else lstNestSw.Items.Add(" ***************** Anzeigestatus = " & "A-" & strANZStatus(i) & " ist nicht erstellt!!!!")
                        bErstellt(i) = bAnzeigestatusSort


                    Next i

                    For i = 0 To iCount
                        'Hier werden die temporären Anzeigestarus ganz gelöscht.
                        If bErstellt(i) Then IswModel.GetActiveConfiguration.DeleteDisplayState(strANZStatus(i))

                        ' Restores the old names as the targets for the second pass.
                        strSortANZStatus(i) = strANZStatus(i)

                    Next i


                    ' The list now holds the "A-" copies, and the old states whose copy was not
                    ' created, so the second pass takes copy i by its name, "A-" and old name i.
                    arrANZAnzeigestatus = swDConf.GetDisplayStates
                    iCount = swDConf.GetDisplayStatesCount - 1

                    For i = 0 To iCount
                        ReDim Preserve strANZStatus(i)

                        strANZStatus(i) = arrANZAnzeigestatus(i)


                    Next i


                    'Die Anzeigestatus sortieren.
                    System.Array.Sort(strANZStatus)
                    System.Array.Sort(strSortANZStatus)

                    'Alle Anzeigestatus ansteuern
                    'Die Anzeigestatus werden in neuen Anzeigestatus umbenennen.
                    For i = 0 To iCount

                        IswModel.GetActiveConfiguration.ApplyDisplayState("A-" & strSortANZStatus(i))
                        bAnzeigestatusSort = IswModel.EditRebuild3


                        bAnzeigestatusSort = swDConf.CreateDisplayState(strSortANZStatus(i))
                        If bAnzeigestatusSort Then lstNestSw.Items.Add("Anzeigestatus = " & strSortANZStatus(i) & " erstellt") Else lstNestSw.Items.Add(" ***************** Anzeigestatus = " & strSortANZStatus(i) & " ist nicht erstellt!!!!")
                        bErstellt(i) = bAnzeigestatusSort

                    Next i


                    For i = 0 To iCount

                        ' Removes the "A-" copies that were made again under their old names. In
                        ' this case the old states go whatever the delete option says.
                        If bErstellt(i) Then IswModel.GetActiveConfiguration.DeleteDisplayState("A-" & strSortANZStatus(i))
                    Next i

                    If strAnzeigestatusEnd = "Neu erstes" Then IswModel.GetActiveConfiguration.ApplyDisplayState(strSortANZStatus(0))
                    If strAnzeigestatusEnd = "Neu letztes" Then IswModel.GetActiveConfiguration.ApplyDisplayState(strSortANZStatus(iCount))


                Case "Prefix Index Alter Name Sufix"

                    'Alle Anzeigestatus ansteuern.
                    'Die Anzeigestatus werden in neuen Anzeigestatus umbenennen.
                    If strAnzeigestatusStart = "Kein" Then
                        For i = 0 To iCount
                            strSortANZStatus(i) = strAnfangStatus & strSeperator & strSortANZStatus(i) & strSeperator & strEndStatus
                        Next i
                    Else

                        'Ist im Helpfenster ein Anzeigestatus gewählt deremn Nr höher ist als 1 wird hier die Variable lngNummer um eins weiter gezählt.
                        For i = 0 To iCount
                            ' The index follows the prefix and rises by one per state in sorted
                            ' order. With start 1, prefix "P", separator "_" and suffix "S", state
                            ' "Front" becomes "P_1_Front_S".
                            strSortANZStatus(i) = strAnfangStatus & strSeperator & lngNummer & strSeperator & strSortANZStatus(i) & strSeperator & strEndStatus
                            lngNummer += 1
                        Next i
                    End If

                Case "Prefix Alter Name Sufix Index"

                    'Alle Anzeigestatus ansteuern
                    'Die Anzeigestatus werden in neuen Anzeigestatus umbenennen.
                    If strAnzeigestatusStart = "Kein" Then
                        For i = 0 To iCount
                            strSortANZStatus(i) = strAnfangStatus & strSeperator & strSortANZStatus(i) & strSeperator & strEndStatus
                        Next i
                    Else
                        'Ist im Helpfenster ein Anzeigestatus gewählt deremn Nr höher ist als 1 wird hier die Variable lngNummer um eins weiter gezählt.
                        For i = 0 To iCount
                            strSortANZStatus(i) = strAnfangStatus & strSeperator & strSortANZStatus(i) & strSeperator & strEndStatus & strSeperator & lngNummer
                            lngNummer += 1
                        Next i
                    End If

                ' The old name is dropped, so the new names differ only by the index. With start
                ' "Kein", they count from 0.
                Case "Prefix Index Sufix"
                    'Alle Anzeigestatus ansteuern
                    'Die Anzeigestatus werden in neuen Anzeigestatus umbenennen.
                    For i = 0 To iCount
                        'Ist im Helpfenster ein Anzeigestatus gewählt deremn Nr höher ist als 1 wird hier die Variable lngNummer um eins weiter gezählt.

                        strSortANZStatus(i) = strAnfangStatus & strSeperator & lngNummer & strSeperator & strEndStatus
                        lngNummer += 1

                    Next i

                Case "Prefix Sufix Index"

                    'Alle Anzeigestatus ansteuern
                    'Die Anzeigestatus werden in neuen Anzeigestatus umbenennen.
                    For i = 0 To iCount
                        'Ist im Helpfenster ein Anzeigestatus gewählt deremn Nr höher ist als 1 wird hier die Variable lngNummer um eins weiter gezählt.

                        strSortANZStatus(i) = strAnfangStatus & strSeperator & strEndStatus & strSeperator & lngNummer
                        lngNummer += 1

                    Next i

                Case Else

                    'Alle Anzeigestatus ansteuern
                    'Die Anzeigestatus werden in neuen Anzeigestatus umbenennen.
                    For i = 0 To iCount

                        ' Here the separator and the index are not used.
                        strSortANZStatus(i) = strAnfangStatus & strSortANZStatus(i) & strEndStatus
                    Next i

            End Select


            ' "Wie alter" has already created, deleted and activated everything inside the Select.
            If strNeueNamen = "Wie alter" Then
            Else
                'Erzeugen die die sortierten Anzeigestatus
                For i = 0 To iCount
                    'Die Anzeigestatus umbenennen damit sie ohne Problem per Code löschen lassen.
                    'Die Anzeigestatus sind nach umbenennung verschwunden und könnten ohne Probleme per Code gelöscht werden.
                    IswModel.GetActiveConfiguration.ApplyDisplayState(strANZStatus(i))
                    bAnzeigestatusSort = IswModel.EditRebuild3

                    ' A failed creation is logged with asterisks and the loop goes on. The later
                    ' deletion then keeps that old state.
                    bAnzeigestatusSort = swDConf.CreateDisplayState(strSortANZStatus(i))
                    If bAnzeigestatusSort Then lstNestSw.Items.Add("Anzeigestatus = " & strSortANZStatus(i) & " erstellt") Else lstNestSw.Items.Add(" ***************** Anzeigestatus = " & strSortANZStatus(i) & " ist nicht erstellt!!!!")
                    bErstellt(i) = bAnzeigestatusSort


                Next i

                'Erstellen die Anzeigestatus oder den Anzeiigestatus starten
                If strAnzeigestatusEnd = "Neu erstes" Then IswModel.GetActiveConfiguration.ApplyDisplayState(strSortANZStatus(0))
                ' "Neu letztes" uses iCount, the last index of the sorted new names.
                If strAnzeigestatusEnd = "Neu letztes" Then IswModel.GetActiveConfiguration.ApplyDisplayState(strSortANZStatus(iCount))

                'Löschen der alten Anzeigestatus
                If strAnzeigestatusDel = "True" Then
                    For i = 0 To iCount
                        If bErstellt(i) Then IswModel.GetActiveConfiguration.DeleteDisplayState(strANZStatus(i))
                    Next i
                End If
            End If

            'Neu zeichen und den neuen Anzeigestatusmane neu zeichnen.
            bAnzeigestatusSort = IswModel.EditRebuild3
            If swApp.CommandInProgress Then swApp.CommandInProgress = False

        Catch ex As Exception
            If swApp.CommandInProgress Then swApp.CommandInProgress = False

            ' Any exception ends the run. States already created or deleted stay as they are.
            MessageBox.Show("Anzeigestatus sortieren " & vbCrLf & ex.Message)

        End Try

    End Sub

End Class

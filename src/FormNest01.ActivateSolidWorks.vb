' Connects the form to a running SolidWorks instance, reads the active document's type, path,
' folder, name and extension, and loads macro chains from a menu strip. ActivatedDoc calls
' ActivateSolidWorks only while swApp is Nothing, and ActivateSolidWorks calls ActivatedDoc only
' after swApp is set, so the two do not recurse. The fields swApp, SolidWorksDa, bolSwAktiv and
' intSwId hold the connection state shared by all methods here. Panel and menu colours show that
' state: SkyBlue means connected and DeepSkyBlue means not connected.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Data.SQLite
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when SolidWorks is reachable and has an active document; the path parts go
    ''' into form fields and the result is written into lstAct.
    ''' </summary>
    Private Function ActivatedDoc(ByVal lstAct As ListBox) As Boolean

        ActivatedDoc = False
        Try
            If IsNothing(swApp) Then ActivateSolidWorks()
            Dim bolDebugEin As Boolean = False
            If bolDebugEin = True Then
                SolidWorksDa = True
                Exit Function
            End If
            ' With no connection, the list flashes red for one second. Refresh is needed before
            ' Wait because Wait blocks the UI thread, and without it the red colour would never be
            ' painted.
            If SolidWorksDa = False Then
                MessageBox.Show("SolidWorks ist nicht aktiviert!")
                Cursor = Cursors.Default
                lstNestSw.BackColor = Color.Red
                lstNestSw.Refresh()
                Wait(1)
                lstNestSw.BackColor = Color.White
                lstNestSw.Refresh()
                Exit Function
            End If
            IswModel = swApp.ActiveDoc
            If Not IswModel Is Nothing Then
                ' ActDocTyp is read later by the TsmMakrosAuto menu item, so it reflects the last
                ' call of this function.
                ActDocTyp = IswModel.GetType
                ActDocPath = IswModel.GetPathName
                strActDocOrdner = "-x-"
                ActDocNameExt = "-x-"
                ActDocName = "-x-"
                ActDocExt = "-x-"

                ' An unsaved document has an empty path, so there is one element, i is 0 and the
                ' folder, name and extension stay "-x-". "C:\Proj\Bolt.SLDPRT" gives the folder
                ' "C:\Proj".
                Dim s As String() = ActDocPath.Split("\")
                Dim i As Integer = s.GetUpperBound(0)
                If i > 0 Then
                    strActDocOrdner = s(0)
                    For n As Integer = 1 To (s.GetUpperBound(0) - 1)
                        strActDocOrdner = strActDocOrdner + "\" + s(n)
                    Next
                    ActDocNameExt = s(s.GetUpperBound(0))
                    ' The extension is taken as the last six characters and the name as everything
                    ' before the dot, so "Bolt.SLDPRT" gives "SLDPRT" and "Bolt".
                    ActDocExt = Microsoft.VisualBasic.Right(ActDocNameExt, 6)
                    ActDocName = Microsoft.VisualBasic.Left(ActDocNameExt, Microsoft.VisualBasic.Len(ActDocNameExt) - 7)
                Else
                    MessageBox.Show("Actives Dokument ist nicht gespeichert!!!")
                End If
                Try
                    ' For an unsaved document ActDocNameExt is still "-x-": 3 - 7 = -4, Left
                    ' throws, the error is swallowed, and ActDocName stays "-x-".
                    ActDocName = Microsoft.VisualBasic.Left(ActDocNameExt, Microsoft.VisualBasic.Len(ActDocNameExt) - 7)
                Catch ex As Exception
                End Try

                lstAct.Items.Clear()
                lstAct.Items.Add(" ActDocName     = " & ActDocName)
                lstAct.Items.Add(" ActDocPath     = " & ActDocPath)
                lstAct.Items.Add(" ActDocOrdner     = " & strActDocOrdner)

                lstAct.Items.Add(" intActDocPath  = " & i)
                lstAct.Items.Add(" ActDocTyp      = " & ActDocTyp)
                lstAct.Items.Add(" ActDocExt      = " & ActDocExt)
                lstAct.Items.Add("")
                ' Selecting the last item scrolls the list so the newest lines are visible.
                lstAct.SelectedIndex = lstAct.Items.Count - 1
                ActivatedDoc = True
            End If
            ' The title is rebuilt even when no document is open.
            Text = "MakroBox08:   Hallo " & BenutzerName & " !     Du bist auf:  " & PcName & "   AppPath: " & Application.StartupPath & "     Espire Date: " & intEspMonth & "/" & intEspJahr
        Catch ex As Exception
            MessageBox.Show("ActiveDoc: " & ex.Message)
        End Try
    End Function



    ''' <summary>
    ''' Returns True when a SolidWorks object was obtained. Any running instance registered under
    ''' strSwId is accepted, and its process ID is stored in intSwId.
    ''' </summary>
    Private Function ActivateSolidWorks() As Boolean

        ActivateSolidWorks = False
        SolidWorksDa = False
        lstNestSw.Items.Clear()
        lstNestSw.Items.Add("My SolidWorks ID: " & intSwId)
        ' The list of SldWorks processes is informational only; the connection comes from
        ' GetActiveObject, not from these IDs.
        Dim MyProcess() As Process = Process.GetProcessesByName("SldWorks")
        lstNestSw.Items.Add("SolidWorks Instanze Anzahl: " & MyProcess.Length)
        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
        For n As Integer = 0 To MyProcess.Length - 1
            lstNestSw.Items.Add("Process: " & n & " Id: " & MyProcess(n).Id)
        Next

        ' The first branch compares the instance it gets with the one connected before. The second
        ' branch takes whatever instance answers, without a warning.
        If (bolSwAktiv = True And intSwId <> 0) Then
            Try
                ' GetActiveObject throws when no instance is registered. The Catch then lets go
                ' of swApp and shows the colours of no connection, and the result stays False.
                swApp = TryCast(Marshal.GetActiveObject(strSwId), ISldWorks)
                If IsNothing(swApp) Then
                    intSwId = 0
                    bolSwAktiv = False
                    flpNestSw.BackColor = Color.DeepSkyBlue
                    MenuStripMakroKette.BackColor = Color.DeepSkyBlue
                Else
                    If intSwId = swApp.GetProcessID Then
                        bolSwAktiv = True
                        ActivateSolidWorks = True
                        SolidWorksDa = True
                        flpNestSw.BackColor = Color.SkyBlue
                        MenuStripMakroKette.BackColor = Color.SkyBlue
                    Else
                        ' When the returned instance belongs to a different process, the new ID is
                        ' kept and the document data is read again from that instance.
                        intSwId = swApp.GetProcessID
                        bolSwAktiv = True
                        ActivateSolidWorks = True
                        SolidWorksDa = True
                        flpNestSw.BackColor = Color.SkyBlue
                        MenuStripMakroKette.BackColor = Color.SkyBlue
                        MessageBox.Show("Vorsicht:   SolidWorks Instanze ist geändert!!!")
                        ActivatedDoc(lstNestSw)
                    End If
                End If
                lstNestSw.Items.Add(" ")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            Catch ex As Exception
                SolidWorksSetNothing()
            End Try
        Else
            ' If GetActiveObject throws here, the empty Catch leaves swApp, bolSwAktiv and the
            ' colours unchanged, and the result is False.
            Try
                swApp = TryCast(Marshal.GetActiveObject(strSwId), ISldWorks)
                If IsNothing(swApp) Then
                    intSwId = 0
                    bolSwAktiv = False
                    flpNestSw.BackColor = Color.DeepSkyBlue
                    MenuStripMakroKette.BackColor = Color.DeepSkyBlue
                Else
                    intSwId = swApp.GetProcessID
                    bolSwAktiv = True
                    ActivateSolidWorks = True
                    SolidWorksDa = True
                    flpNestSw.BackColor = Color.SkyBlue
                    MenuStripMakroKette.BackColor = Color.SkyBlue
                End If
                lstNestSw.Items.Add(" ")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            Catch ex As Exception
            End Try
        End If
        lstNestSw.Items.Add("")
        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

    End Function


    ''' <summary>
    ''' Drops the reference to the SolidWorks object and marks the connection as gone. It returns
    ''' True when swApp ends as Nothing.
    ''' </summary>
    Private Function SolidWorksSetNothing() As Boolean
        Dim bolRet As Boolean = False
        Try
            If Not IsNothing(swApp) Then swApp = Nothing
            If IsNothing(swApp) Then
                SolidWorksDa = False
                bolRet = True
                flpNestSw.BackColor = Color.DeepSkyBlue
                MenuStripMakroKette.BackColor = Color.DeepSkyBlue
            Else
                SolidWorksDa = True
                flpNestSw.BackColor = Color.SkyBlue
                MenuStripMakroKette.BackColor = Color.SkyBlue
            End If
            Text = "MakroBox08:   Hallo " & BenutzerName & " !     Du bist auf:  " & PcName & "   AppPath: " & Application.StartupPath & "     Espire Date: " & intEspMonth & "/" & intEspJahr

        Catch ex As Exception
            MessageBox.Show(" SolidWorksSetNothing: " & ex.Message)
        End Try
        SolidWorksSetNothing = bolRet

    End Function


    ''' <summary>
    ''' Busy-waits on the UI thread: the CPU spins, and the form neither paints nor handles input
    ''' until the time has passed. DefaultCursor then restores the form's usual cursor.
    ''' </summary>
    Private Sub Wait(ByVal Seconds As Double)

        Dim TargetTime As Date = Now.AddSeconds(Seconds)
        Cursor = Cursors.WaitCursor
        While Now <= TargetTime
        End While
        Cursor = DefaultCursor
    End Sub


    Private Sub MenuStripMakroKette_ItemClicked(ByVal sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuStripMakroKette.ItemClicked
        Cursor = Cursors.WaitCursor
        Try
            ' The shared tree reference is cleared before any chain is loaded.
            TreeViewMKPub = Nothing
            Select Case e.ClickedItem.Name

                Case "TsmMakro"
                    MakroKetteEin("TsmMakro")
                Case "TsmSldPrt"
                    MakroKetteEin("TsmSldPrt")
                Case "TsmSldAsm"
                    MakroKetteEin("TsmSldAsm")
                Case "TsmSldDrw"
                    MakroKetteEin("TsmSldDrw")
                Case "TsmAnsicht"
                    StandardGrosse(Nothing, Nothing)
                Case "TsmProcess"
                    ' Reconnects and refreshes the process list. The active document is not
                    ' re-read unless the process ID changed.
                    ActivateSolidWorks()

                Case "TsmMakrosAuto"
                    ' The chain matching the last read document type is loaded only if flpNestSw's
                    ' AccessibleName shows that a different chain is loaded, so repeated clicks do
                    ' not reload it.
                    If ActDocTyp = swDocumentTypes_e.swDocPART And flpNestSw.AccessibleName <> "SldPrt" Then MakroKetteEin("TsmSldPrt")

                    If ActDocTyp = swDocumentTypes_e.swDocASSEMBLY And flpNestSw.AccessibleName <> "SldAsm" Then MakroKetteEin("TsmSldAsm")

                    If ActDocTyp = swDocumentTypes_e.swDocDRAWING And flpNestSw.AccessibleName <> "SldDrw" Then MakroKetteEin("TsmSldDrw")


                ' Unknown item names do nothing, and the cursor is still reset below.
                Case Else

            End Select
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            MessageBox.Show("MenuStripMakroKette_ItemClicked: " & ex.Message)
        End Try
    End Sub
End Class

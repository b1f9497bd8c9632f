' Builds a SolidWorks macro window whose whole menu strip is created in code at load, with every
' top-level entry's dropdown clicks routed to one shared handler. Load fills and sorts the
' command-name list, sets the form size, and lets GrosseStandard move the form onto a screen
' chosen in the settings. It then passes a top-level menu name to MakroKetteEin to load a macro
' chain. Espired decides expiry from the local clock, and only when the registry shows that
' Windows time synchronisation is on, logging each step to lstNestSw. Sb_todo writes a preview
' bitmap of the active SolidWorks document next to its file.
Option Strict On
Option Explicit On
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SW = SolidWorks.Interop.sldworks
Imports SWC = SolidWorks.Interop.swconst
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32
Imports System.Data
Imports System.Runtime.Remoting.Contexts
Imports System.Security.Cryptography
Imports System.Data.SQLite
Imports System.Diagnostics.PerformanceData
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sb_todo uses this for ActiveDoc and GetPreviewBitmapFile, and Load picks its macro-chain
    ''' branch on whether it is Nothing.
    ''' </summary>
    Dim swApp As SolidWorks.Interop.sldworks.SldWorks
    ''' <summary>
    ''' A fresh settings instance whose BildschirmToOpen and MakroAuto values are read and compared
    ''' as strings.
    ''' </summary>
    ReadOnly setTing As My.MySettings = New My.MySettings

    Dim SolidWorksDa As Boolean
    ''' <summary>
    ''' Load and StandardGrosse subtract 40 and 80 from these, so the form opens at 1880 by 1000
    ''' pixels.
    ''' </summary>
    ReadOnly FormBreite As Long = 1920
    ReadOnly FormHohe As Long = 1080
    ReadOnly TabLeft As Long = 10
    ReadOnly TabTop As Long = 30
    ReadOnly TabBreite As Long = 1910
    ReadOnly TabHohe As Long = 995
    ''' <summary>
    ''' Both are read from environment variables when the form is constructed, and Load shows them
    ''' in the title bar.
    ''' </summary>
    ReadOnly BenutzerName As String = Environ("USERNAME")
    ReadOnly PcName As String = Environ("COMPUTERNAME")

    Dim IswModel As SolidWorks.Interop.sldworks.IModelDoc2
    Dim IswDrawing As SolidWorks.Interop.sldworks.IDrawingDoc
    Dim swAssy As SW.IAssemblyDoc

    Dim ActDocNameExt As String = "-x-"
    Dim ActDocName As String = "-x-"
    Dim ActDocPath As String = "-x-"
    Dim ActDocTyp As Integer = 0
    Dim ActDocExt As String = "-x-"
    Dim strActDocOrdner As String = "-x-"

    ''' <summary>
    ''' The database file name is relative, so it is looked up in the process's current directory
    ''' rather than next to the executable.
    ''' </summary>
    ReadOnly ConnString As String = "Data Source=NestSwData.db;Version=3"
    Dim EigenArr() As String
    Dim bolSaveAsk As Boolean = True
    Dim lstNestSw As ListBox
    Dim MakroKetteNamePub As String = Nothing
    Dim CfName As String = Nothing
    Dim CommandNameArr() As String
    Dim TreeViewMKPub As TreeView = Nothing
    Dim strBereichPub As String = "-x-"
    Dim ArrViews As SolidWorks.Interop.sldworks.IView() = Nothing
    Dim strBlatt() As String = Nothing
    Dim strBlattAkt As String = Nothing
    Dim strBomName As String = "-x-"

    Public Const PI As Double = 3.141592653589793

    ''' <summary>
    ''' Espired declares a local of the same name and returns its result, so it does not change this
    ''' field.
    ''' </summary>
    Dim bolEspired As Boolean = True
    ''' <summary>
    ''' Load puts these in the title bar and uses the month for its one-month warning.
    ''' </summary>
    ReadOnly intEspMonth As Integer = 6
    ReadOnly intEspJahr As Integer = 2025

    Dim lngSelectedType() As Long = Nothing

    Private Const strSwId As String = "SldWorks.Application"
    Dim bolSwAktiv As Boolean
    Dim intSwId As Integer = 0
    Dim bolConfErstellt As Boolean
    Dim lastCheckedTime As DateTime

    ''' <summary>
    ''' InitializeComponent must run first because Load adds items to MenuStripMakroKette, which the
    ''' designer code creates.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Needs swApp to be set and a document to be active in SolidWorks, and beeps only when the
    ''' bitmap was written.
    ''' </summary>
    Private Sub Sb_todo()
        Dim Doc As SW.IModelDoc2
        Doc = CType(swApp.ActiveDoc, SW.IModelDoc2)
        Dim DokumentName As String = Doc.GetPathName
        ' An unsaved document has an empty path and no file to take a preview from.
        If DokumentName = "" Then Exit Sub
        ' Dropping the last six characters keeps the dot of a six-letter extension, so
        ' "C:\a\teil.SLDPRT" becomes "C:\a\teil.BMP".
        Dim Ausgabebilddatei As String = Strings.Left(DokumentName, Len(DokumentName) - 6) & "BMP"
        Dim createdFileName As Boolean
        ' "Standard" is passed as the configuration name whose preview is exported, and the call
        ' reports success as a Boolean.
        createdFileName = swApp.GetPreviewBitmapFile(DokumentName, "Standard", Ausgabebilddatei)

        If createdFileName = True Then
            Beep()
        End If
    End Sub

    ''' <summary>
    ''' Every menu is built here rather than in the designer, and the order of the Items.Add calls
    ''' further down sets the left-to-right order on screen.
    ''' </summary>
    Private Sub MyTowar_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim TsmMakro As New System.Windows.Forms.ToolStripMenuItem
        Dim TsmSldPrt As New System.Windows.Forms.ToolStripMenuItem
        Dim TsmSldAsm As New System.Windows.Forms.ToolStripMenuItem
        Dim TsmSldDrw As New System.Windows.Forms.ToolStripMenuItem
        Dim TsmMakrosAuto As New System.Windows.Forms.ToolStripMenuItem

        Dim TsmBasicMakros As New System.Windows.Forms.ToolStripMenuItem
        Dim TsmEinstellungen As New System.Windows.Forms.ToolStripMenuItem
        Dim TsmGrafikEinstellen As New System.Windows.Forms.ToolStripMenuItem
        Dim Offnungsbildschirm As New System.Windows.Forms.ToolStripMenuItem
        Dim TsmAnsicht As New System.Windows.Forms.ToolStripMenuItem
        Dim TsmGenNach As New System.Windows.Forms.ToolStripMenuItem
        Dim TsmProcess As New System.Windows.Forms.ToolStripMenuItem

        ' The first five entries get no dropdown items, so the DropDownItemClicked wiring below
        ' raises nothing for them.
        With TsmMakro
            .Name = "TsmMakro"
            .Text = "Makros Alle"
        End With

        With TsmSldPrt
            .Name = "TsmSldPrt"
            .Text = "Makros Teile"
        End With

        With TsmSldAsm
            .Name = "TsmSldAsm"
            .Text = "Makros Baugruppe"
        End With

        With TsmSldDrw
            .Name = "TsmSldDrw"
            .Text = "Makros Zeichnungen"
        End With

        With TsmMakrosAuto
            .Name = "TsmMakrosAuto"
            .Text = "Makros nach SW aktives Dokument"
        End With

        With TsmBasicMakros
            .Name = "TsmBasicMakros"
            .Text = "Makros Erstellen"

            Dim tsd As ToolStripItem

            ' Tag and Name carry the same key here, but the Einstellungen items after the first
            ' set only Name, which leaves their Tag as Nothing.
            tsd = .DropDownItems.Add("Grund Makros")
            tsd.Tag = "TsdGrundMakros"
            tsd.Name = "TsdGrundMakros"

            tsd = .DropDownItems.Add("Erweiterte Makros")
            tsd.Tag = "TsdErweiterteMakros"
            tsd.Name = "TsdErweiterteMakros"

        End With

        With TsmEinstellungen
            .Name = "TsmEinstellungen"
            .Text = "Einstellungen"
            Dim tsd As ToolStripItem

            tsd = .DropDownItems.Add("Makro Sortierung")
            tsd.Tag = "TsddMeineEinstellungen"
            tsd.Name = "TsddMeineEinstellungen"

            tsd = .DropDownItems.Add("Blatt Formate")
            tsd.Name = "TsddBlattFormate"

            tsd = .DropDownItems.Add("Zeichnung Vorlage")
            tsd.Name = "TsddZeichnungVorlage"

            tsd = .DropDownItems.Add("Stückliste Vorlage")
            tsd.Name = "TsddStuecklisteVorlage"

            tsd = .DropDownItems.Add("Eigenschaften A")
            tsd.Name = "TsddEigTblA"

            tsd = .DropDownItems.Add("Eigenschaften B")
            tsd.Name = "TsddEigTblB"

            tsd = .DropDownItems.Add("Eigenschaften C")
            tsd.Name = "TsddEigTblC"

            tsd = .DropDownItems.Add("Reset Standard")
            tsd.Name = "TsddEinReset"

        End With

        With TsmGrafikEinstellen
            .Name = "TsmGrafikEinstellen"
            .Text = "Makro Fläche Grosse"
            Dim tsd1 As ToolStripItem

            ' Each key encodes the label as H plus the height and A plus the count, so "Höhe=2
            ' Anzahl in Zell=5" becomes "H2A5". There are three groups of eight, with counts 3 to
            ' 10.
            tsd1 = .DropDownItems.Add("Höhe=1 Anzahl in Zell=3")
            tsd1.Tag = "H1A3"
            tsd1.Name = "H1A3"

            tsd1 = .DropDownItems.Add("Höhe=1 Anzahl in Zell=4")
            tsd1.Tag = "H1A4"
            tsd1.Name = "H1A4"

            tsd1 = .DropDownItems.Add("Höhe=1 Anzahl in Zell=5")
            tsd1.Tag = "H1A5"
            tsd1.Name = "H1A5"

            tsd1 = .DropDownItems.Add("Höhe=1 Anzahl in Zell=6")
            tsd1.Tag = "H1A6"
            tsd1.Name = "H1A6"

            tsd1 = .DropDownItems.Add("Höhe=1 Anzahl in Zell=7")
            tsd1.Tag = "H1A7"
            tsd1.Name = "H1A7"

            tsd1 = .DropDownItems.Add("Höhe=1 Anzahl in Zell=8")
            tsd1.Tag = "H1A8"
            tsd1.Name = "H1A8"

            tsd1 = .DropDownItems.Add("Höhe=1 Anzahl in Zell=9")
            tsd1.Tag = "H1A9"
            tsd1.Name = "H1A9"

            tsd1 = .DropDownItems.Add("Höhe=1 Anzahl in Zell=10")
            tsd1.Tag = "H1A10"
            tsd1.Name = "H1A10"

            ' This blank-text item separates the height groups, but it is still a clickable item
            ' and raises DropDownItemClicked with Tag "1" (or "2" for the second separator).
            tsd1 = .DropDownItems.Add(" ")
            tsd1.Tag = "1"
            tsd1.Name = "1"

            tsd1 = .DropDownItems.Add("Höhe=2 Anzahl in Zell=3")
            tsd1.Tag = "H2A3"
            tsd1.Name = "H2A3"

            tsd1 = .DropDownItems.Add("Höhe=2 Anzahl in Zell=4")
            tsd1.Tag = "H2A4"
            tsd1.Name = "H2A4"

            tsd1 = .DropDownItems.Add("Höhe=2 Anzahl in Zell=5")
            tsd1.Tag = "H2A5"
            tsd1.Name = "H2A5"

            tsd1 = .DropDownItems.Add("Höhe=2 Anzahl in Zell=6")
            tsd1.Tag = "H2A6"
            tsd1.Name = "H2A6"

            tsd1 = .DropDownItems.Add("Höhe=2 Anzahl in Zell=7")
            tsd1.Tag = "H2A7"
            tsd1.Name = "H2A7"

            tsd1 = .DropDownItems.Add("Höhe=2 Anzahl in Zell=8")
            tsd1.Tag = "H2A8"
            tsd1.Name = "H2A8"

            tsd1 = .DropDownItems.Add("Höhe=2 Anzahl in Zell=9")
            tsd1.Tag = "H2A9"
            tsd1.Name = "H2A9"

            tsd1 = .DropDownItems.Add("Höhe=2 Anzahl in Zell=10")
            tsd1.Tag = "H2A10"
            tsd1.Name = "H2A10"

            tsd1 = .DropDownItems.Add(" ")
            tsd1.Tag = "2"
            tsd1.Name = "2"

            tsd1 = .DropDownItems.Add("Höhe=3 Anzahl in Zell=3")
            tsd1.Tag = "H3A3"
            tsd1.Name = "H3A3"

            tsd1 = .DropDownItems.Add("Höhe=3 Anzahl in Zell=4")
            tsd1.Tag = "H3A4"
            tsd1.Name = "H3A4"

            tsd1 = .DropDownItems.Add("Höhe=3 Anzahl in Zell=5")
            tsd1.Tag = "H3A5"
            tsd1.Name = "H3A5"

            tsd1 = .DropDownItems.Add("Höhe=3 Anzahl in Zell=6")
            tsd1.Tag = "H3A6"
            tsd1.Name = "H3A6"

            tsd1 = .DropDownItems.Add("Höhe=3 Anzahl in Zell=7")
            tsd1.Tag = "H3A7"
            tsd1.Name = "H3A7"

            tsd1 = .DropDownItems.Add("Höhe=3 Anzahl in Zell=8")
            tsd1.Tag = "H3A8"
            tsd1.Name = "H3A8"

            tsd1 = .DropDownItems.Add("Höhe=3 Anzahl in Zell=9")
            tsd1.Tag = "H3A9"
            tsd1.Name = "H3A9"

            tsd1 = .DropDownItems.Add("Höhe=3 Anzahl in Zell=10")
            tsd1.Tag = "H3A10"
            tsd1.Name = "H3A10"

        End With

        With Offnungsbildschirm
            .Name = "Offnungsbildschirm"
            .Text = "Öffnungsbildschirm"
            Dim tsd1 As ToolStripItem

            ' These four choices parallel the BildschirmToOpen cases "0" to "3" that
            ' GrosseStandard tests.
            tsd1 = .DropDownItems.Add("Auto")
            tsd1.Tag = "TsdSchirm0"
            tsd1.Name = "TsdSchirm0"

            tsd1 = .DropDownItems.Add("Bildschirm 1")
            tsd1.Tag = "TsdSchirm1"
            tsd1.Name = "TsdSchirm1"

            tsd1 = .DropDownItems.Add("Bildschirm 2")
            tsd1.Tag = "TsdSchirm2"
            tsd1.Name = "TsdSchirm2"

            tsd1 = .DropDownItems.Add("Bildschirm 3")
            tsd1.Tag = "TsdSchirm3"
            tsd1.Name = "TsdSchirm3"

        End With

        ' This entry has no dropdown, so the shared DropDownItemClicked handler never fires for
        ' it.
        With TsmAnsicht
            .Name = "TsmAnsicht"
            .Text = "Grosse 1920x1080"
        End With

        With TsmGenNach
            .Name = "TsmGenNach"
            .Text = "Berechtigung"
            Dim tsd As ToolStripItem
            tsd = .DropDownItems.Add("Espire Date")
            tsd.Tag = "TsdEspireDate"
            tsd.Name = "TsdEspireDate"

            tsd = .DropDownItems.Add("MyPassword")
            tsd.Tag = "TsdMyPass"
            tsd.Name = "TsdMyPass"

            tsd = .DropDownItems.Add("Entwicklung1")
            tsd.Tag = "Entwicklung1"
            tsd.Name = "Entwicklung1"

        End With

        With TsmProcess
            .Name = "TsmProcess"
            .Text = "SolidWorks Instanze"

        End With

        With Me.MenuStripMakroKette
            .Items.Add(TsmMakro)
            .Items.Add(TsmSldPrt)
            .Items.Add(TsmSldAsm)
            .Items.Add(TsmSldDrw)
            .Items.Add(TsmMakrosAuto)
            .Items.Add(TsmBasicMakros)
            .Items.Add(TsmEinstellungen)
            .Items.Add(TsmGrafikEinstellen)
            .Items.Add(Offnungsbildschirm)
            .Items.Add(TsmAnsicht)
            .Items.Add(TsmGenNach)
            .Items.Add(TsmProcess)
        End With

        ' The field is passed ByRef, so the sorted 26-name array ends up in CommandNameArr.
        CommNameArray(CommandNameArr)

        ' fügt Delegate auf MenuTtripItem
        For Each menitem As ToolStripItem In MenuStripMakroKette.Items
            ' Only the direct dropdown items of each top-level menu are wired, all to the same
            ' handler, which has to tell them apart by the clicked item's Name or Tag.
            Dim tsm As ToolStripMenuItem = TryCast(menitem, ToolStripMenuItem)
            If (tsm IsNot Nothing) Then
                AddHandler tsm.DropDownItemClicked, AddressOf Menu_DropDownItemmClicked
            End If
        Next

        ' Position and size are set before GrosseStandard runs, because it reads Me.Left to find
        ' the current screen and then moves the form from there.
        Me.AutoScroll = False
        Me.Left = 20
        Me.Top = 20
        Me.Width = CInt(FormBreite - 40)
        Me.Height = CInt(FormHohe - 80)

        Try
            ' The arguments are unused. GrosseStandard already calls MakroKetteEin("TsmMakro"), so
            ' the branch below loads a chain a second time.
            GrosseStandard(Nothing, Nothing)

            ' With no SolidWorks object and MakroAuto equal to the string "True", the chain
            ' follows ActDocTyp matched against the part, assembly and drawing document types. Any
            ' other MakroAuto value loads the full list.
            If IsNothing(swApp) = True Then
                Select Case setTing.MakroAuto
                    Case "True"
                        If ActDocTyp = swDocumentTypes_e.swDocPART Then MakroKetteEin("TsmSldPrt")
                        If ActDocTyp = swDocumentTypes_e.swDocASSEMBLY Then MakroKetteEin("TsmSldAsm")
                        If ActDocTyp = swDocumentTypes_e.swDocDRAWING Then MakroKetteEin("TsmSldDrw")
                    Case Else
                        Call MakroKetteEin("TsmMakro")
                End Select
            Else
                MakroKetteEin("TsmMakro")
            End If

            Me.Text = "MakroBox08:   Hallo " & BenutzerName & " !     Du bist auf:  " & PcName & "   AppPath: " & Application.StartupPath & "     Espire Date: " & intEspMonth & "/" & intEspJahr

            ' Only months are compared, so with intEspMonth 6 the warning appears whenever
            ' Now.Month is 5, in any year.
            If intEspMonth - Now.Month = 1 Then
                MessageBox.Show("Vorsicht: Espire Date: " & intEspMonth & "/" & intEspJahr)
            End If

        Catch ex As Exception
            MessageBox.Show("Fehler bei Form Öffnung!")
        End Try

    End Sub

    ''' <summary>
    ''' Returns True unless time sync is reported on and the local date is within the limit. For a
    ''' limit of month 6, a current month 4 of the same year gives False, month 7 gives True, and
    ''' any month of an earlier year gives False. With sync off or unreadable, the result is always
    ''' True.
    ''' </summary>
    Private Function Espired(ByVal intEndMonat As Integer, ByVal intEndJahr As Integer) As Boolean
        ' Runs before any logging here, and lstNestSw must already refer to a list box, because
        ' every branch below adds to it.
        Call ActivatedDoc(lstNestSw)

        Dim NTP As Boolean = False
        Dim Prg As Boolean = True
        Dim bolEspired As Boolean = True

        Try
            ' Check if the system is using Internet time synchronization
            Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\W32Time\Parameters")
            If key IsNot Nothing Then
                ' The W32Time Type value "NoSync" means no synchronisation. Any other value, such
                ' as "NTP" or "NT5DS", is counted as synchronised.
                Dim timeServerValue As Object = key.GetValue("Type")

                If IsNothing(timeServerValue) Then
                    lstNestSw.Items.Add("Die automatische Zeitsynchronisierung mit dem Internetzeitserver ist nicht aktiviert.")
                    NTP = False
                Else
                    Select Case timeServerValue.ToString
                        Case "NoSync"
                            lstNestSw.Items.Add("Die automatische Zeitsynchronisierung mit dem Internetzeitserver ist nicht aktiviert.")
                            NTP = False
                        Case Else
                            lstNestSw.Items.Add("Die automatische Zeitsynchronisierung mit dem Internetzeitserver ist aktiviert.")
                            NTP = True
                    End Select
                    Prg = False
                End If

                key.Close()
            Else
                lstNestSw.Items.Add("Zeitsynchronisierung mit dem Internetzeitserver ist nicht zu bekommen!")
            End If
        Catch ex As Exception
            lstNestSw.Items.Add("Die automatische Zeitsynchronisierung: " & ex.Message)
        End Try

        Dim InternetTime As DateTime = DateTime.MinValue
        ' All three parts come from the local system clock. The registry check above only decides
        ' whether that clock is relied on.
        Dim intFuchsTage As Integer = Now.Day
        Dim intFuchsMonat As Integer = Now.Month
        Dim intFuchsJahr As Integer = Now.Year

        If NTP = True Then
            ' Covers the limit year itself up to and including the limit month. The next check
            ' covers every earlier year.
            If intFuchsMonat <= intEndMonat And intFuchsJahr = intEndJahr Then
                bolEspired = False
            End If

            If intFuchsJahr < intEndJahr Then
                bolEspired = False
            End If
        End If

        lstNestSw.Items.Add("Espired =  " & bolEspired)
        lstNestSw.Items.Add(" ")
        ' Selecting the last item scrolls the list so that the newest log line is visible.
        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

        Return bolEspired

    End Function

    ''' <summary>
    ''' Fills 26 command names and sorts them, so the indices used while filling are not their final
    ''' positions.
    ''' </summary>
    Private Sub CommNameArray(ByRef CommandNameArr() As String)
        Try
            ' ByRef is needed because ReDim builds a new 26-element array (0 to 25), and only
            ' through ByRef does that array reach the caller's field.
            ReDim Preserve CommandNameArr(25)

            CommandNameArr(0) = "Anmerkungen bearbeiten"
            CommandNameArr(1) = "Tangentiale Kante"
            CommandNameArr(2) = "Bemassung Genauigkeit"
            CommandNameArr(3) = "Bemassung Pfeilseite"
            CommandNameArr(4) = "Bemassung Pfeile Typ"
            CommandNameArr(5) = "Bemassung Text"
            CommandNameArr(6) = "Bemassung Text zentrieren"
            CommandNameArr(7) = "Bemassung Toleranz"
            CommandNameArr(8) = "Anzeigestatus Normteile"
            CommandNameArr(9) = "Einblenden Alles"
            CommandNameArr(10) = "Ausblenden einblenden"
            CommandNameArr(11) = "Zeichnung Struktur"
            CommandNameArr(12) = "Blatt Einstellung"
            CommandNameArr(13) = "ExcludeFromCutList"
            CommandNameArr(14) = "Eigenschaften"
            CommandNameArr(15) = "Eigenschaften aus Tabelle"
            CommandNameArr(16) = "Stückliste Einfügen"
            CommandNameArr(17) = "Stückliste mit Ansichten verbinden"
            CommandNameArr(18) = "Bohrungsassistent Farbe"
            CommandNameArr(19) = "Bohrungsassistent Farbe Löschen"
            CommandNameArr(20) = "Speichern Schliessen Öffnen"
            CommandNameArr(21) = "Zeichnung Erstellung"
            CommandNameArr(22) = "DokumentPath"
            CommandNameArr(23) = "SpeichernAlsNeu"
            CommandNameArr(24) = "Anzeigestatus sortieren"
            CommandNameArr(25) = "BlechStepSave"
            ' Array.Sort compares the strings culture-sensitively by default, so umlauts and
            ' letter case are ordered by the current culture's rules.
            Array.Sort(CommandNameArr)

        Catch ex As Exception
            MessageBox.Show("CommNameArray: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Records each screen's working area, then places the form on the screen chosen by
    ''' BildschirmToOpen and reloads the full macro chain. The arrays hold six screens (0 to 5). A
    ''' seventh would index past them, and that exception is caught below and shown in a message
    ''' box.
    ''' </summary>
    Private Sub GrosseStandard(sender As Object, e As EventArgs)
        Try
            Dim intScreens = 0
            Dim lngLeft(5) As Long
            Dim lngTop(5) As Long
            Dim lngHoh(5) As Long
            Dim lngBre(5) As Long
            Dim intFormScreen = 0

            ' This starting value is replaced inside the loop and only sets the variable's type.
            Dim rectworkingArea As Rectangle = Screen.PrimaryScreen.WorkingArea
            For Each bildschirm As Screen In Screen.AllScreens
                rectworkingArea = bildschirm.WorkingArea
                lngLeft(intScreens) = rectworkingArea.X
                lngTop(intScreens) = rectworkingArea.Y
                lngHoh(intScreens) = rectworkingArea.Height
                lngBre(intScreens) = rectworkingArea.Width
                intScreens = intScreens + 1
            Next

            ' After this, intScreens is the last valid index rather than the count, which is why
            ' the loop below runs to it inclusively.
            intScreens -= 1

            For i = 0 To intScreens
                ' intFormScreen ends as the index of the last screen whose horizontal span holds
                ' Me.Left. Load sets Left to 20 beforehand, so this finds the screen containing
                ' X=20.
                If (Me.Left >= lngLeft(i)) And CLng(Me.Left) < (lngLeft(i) + lngBre(i)) Then
                    intFormScreen = i
                End If
            Next

            Select Case setTing.BildschirmToOpen
                Case "0"
                    ' The value is used directly as an array index and falls back to 0 when it
                    ' passes the last index.
                    If intFormScreen > intScreens Then intFormScreen = 0
                    Me.Left = CInt(lngLeft(intFormScreen) + 20)
                    Me.Top = CInt(lngTop(intFormScreen) + 20)
                ' The fixed cases index directly, and unfilled slots hold 0. With two screens, for
                ' example, setting "2" reads lngLeft(2) = 0 and lngTop(2) = 0, so the form goes to
                ' (20, 20). Any value other than "0" to "3" leaves the position unchanged.
                Case "1"
                    Me.Left = CInt(lngLeft(1) + 20)
                    Me.Top = CInt(lngTop(1) + 20)
                Case "2"
                    Me.Left = CInt(lngLeft(2) + 20)
                    Me.Top = CInt(lngTop(2) + 20)
                Case "3"
                    Me.Left = CInt(lngLeft(3) + 20)
                    Me.Top = CInt(lngTop(3) + 20)
            End Select

            ' Runs after every repositioning, so the macro list is rebuilt from the full set even
            ' when Load goes on to choose a narrower chain.
            MakroKetteEin("TsmMakro")

        Catch ex As Exception
            MessageBox.Show("GrosseStandard: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Restores only the default 1880 by 1000 size and keeps the current position, then reloads the
    ''' full macro chain. The parameters are unused.
    ''' </summary>
    Private Sub StandardGrosse(sender As Object, e As EventArgs)
        Try
            Me.Width = CInt(FormBreite - 40)
            Me.Height = CInt(FormHohe - 80)

            MakroKetteEin("TsmMakro")

        Catch ex As Exception
            MessageBox.Show("StandardGrosse: " & ex.Message)
        End Try
    End Sub

End Class

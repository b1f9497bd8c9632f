' Handles clicks on FormNest01's settings drop-down menus, choosing what to do by the clicked
' item's Name. Each click replaces the contents of flpNestSw with a new scrolling panel. The
' chosen case then fills that panel with caption and value boxes or a list box for one settings
' group, or performs an action instead, such as restoring defaults, rebuilding macro chains or
' storing grid and screen factors. Each case that changes setTing calls setTing.Save before any
' follow-up call such as MakroKetteEin or GrosseStandard. After the case, a status list box is
' created once, kept in a form field, placed below the panel and given one more blank line per
' click.
Imports System.Data.SQLite
Imports System.Drawing

Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The signature matches ToolStrip item-click events, and with no Handles clause it runs only
    ''' for menus attached to it by AddHandler. The result depends only on e.ClickedItem.Name; the
    ''' sender is never read.
    ''' </summary>
    Private Sub Menu_DropDownItemmClicked(sender As Object, e As ToolStripItemClickedEventArgs)
        ' The wait cursor is reset on every exit: both confirmation refusals, the normal end and
        ' the Catch block. Any new Exit Sub must reset it as well.
        Cursor = Cursors.WaitCursor
        ' Dispatch uses the item's Name, not its visible Text, so renaming a menu item in the
        ' designer sends its click to Case Else.
        Dim ItemNaam As String = e.ClickedItem.Name
        Try
            ' Every click first clears flpNestSw and builds a new flpTeil, so only one settings
            ' view exists at a time. This also applies to the cases that only save a value. The
            ' removed controls are disposed, except the status list, which is put back below.
            Dim alt As Control() = flpNestSw.Controls.Cast(Of Control).ToArray()
            ' The snapshot in alt is taken before this Clear because disposing a control removes
            ' it from its parent, which would change flpNestSw.Controls while it was being walked.
            flpNestSw.Controls.Clear()
            For Each c As Control In alt
                ' While lstNestSw is still Nothing, this comparison never matches, so every old
                ' child is disposed.
                If c IsNot lstNestSw Then c.Dispose()
            Next
            ' The panel is added as the first child before its size and content are set, so the
            ' status list added afterwards flows below it.
            Dim flpTeil As New FlowLayoutPanel
            flpNestSw.Controls.Add(flpTeil)
            flpTeil.Name = "FlpTeil"
            ' Sizes come from the host. For a 500 x 400 flpNestSw the panel is 485 wide and 400 *
            ' 0.7 = 280 high, with the Double product converted to Integer on assignment.
            flpTeil.Width = flpNestSw.Width - 15
            flpTeil.Height = flpNestSw.Height * 0.7
            flpTeil.BackColor = Color.LightSteelBlue
            ' AutoScroll lets long groups, such as the ten caption/value rows of a property table,
            ' scroll inside the panel instead of pushing the status list out of view.
            flpTeil.AutoScroll = True
            flpTeil.BorderStyle = BorderStyle.FixedSingle
            With flpTeil
                flpTeil.Controls.Clear()
                ' Box-building cases read the current setTing values into new controls. Action
                ' cases change or reset data and leave flpTeil empty.
                Select Case ItemNaam
                ' The reset overwrites 43 settings: 6 sheet templates, 3 StListe templates, 30
                ' property table slots and 4 drawing templates. FaktorHohe, FaktorBreite,
                ' BildschirmToOpen, MakroSort and MyPass keep their values.
                Case "TsddEinReset"
                    Dim EinReset = MsgBox("Alle vorhandene Einstellungen löschen und Standard Einstellungen einfügen?", MsgBoxStyle.YesNo)
                    ' MsgBox returns a MsgBoxResult, compared here with vbNo. Exit Sub skips the
                    ' cursor reset at the end of the Try, hence the reset just before it.
                    If EinReset = vbNo Then
                        Cursor = Cursors.Default
                        Exit Sub
                    End If
                    ' The defaults are assigned to setTing and saved at the end, as in the grid and
                    ' screen cases.
                    setTing.VorlageA0 = "MyApp\SwVorlage\a0 - din.slddrt"
                    setTing.VorlageA1 = "MyApp\SwVorlage\a1 - din.slddrt"
                    setTing.VorlageA2 = "MyApp\SwVorlage\a2 - din.slddrt"
                    setTing.VorlageA3 = "MyApp\SwVorlage\a3 - din.slddrt"
                    setTing.VorlageA4_H = "MyApp\SwVorlage\a4 - din.slddrt"
                    setTing.VorlageA4_V = "MyApp\SwVorlage\a4 - portrait.slddrt"
                    setTing.StListeA = "MyApp\SwVorlage\bom-standard.sldbomtbt"
                    setTing.StListeB = "MyApp\SwVorlage\bom-all.sldbomtbt"
                    setTing.StListeC = "MyApp\SwVorlage\bom-material.sldbomtbt"
                    ' Only slots 0 to 4 of table A get entries. Every other slot in tables A, B
                    ' and C gets a value with the same ÷ separators and empty first and last
                    ' parts, so all 30 slots share one layout.
                    setTing.EigTblA_0 = "Den÷30÷SW-Density@"
                    setTing.EigTblA_1 = "Gewicht÷30÷SW-Mass@"
                    setTing.EigTblA_2 = "Mat÷30÷SW-Material@"
                    setTing.EigTblA_3 = "Surf÷30÷SW-SurfaceArea@"
                    setTing.EigTblA_4 = "Vo÷30÷SW-Volumen@"
                    setTing.EigTblA_5 = "÷30÷"
                    setTing.EigTblA_6 = "÷30÷"
                    setTing.EigTblA_7 = "÷30÷"
                    setTing.EigTblA_8 = "÷30÷"
                    setTing.EigTblA_9 = "÷30÷"
                    setTing.EigTblB_0 = "÷30÷"
                    setTing.EigTblB_1 = "÷30÷"
                    setTing.EigTblB_2 = "÷30÷"
                    setTing.EigTblB_3 = "÷30÷"
                    setTing.EigTblB_4 = "÷30÷"
                    setTing.EigTblB_5 = "÷30÷"
                    setTing.EigTblB_6 = "÷30÷"
                    setTing.EigTblB_7 = "÷30÷"
                    setTing.EigTblB_8 = "÷30÷"
                    setTing.EigTblB_9 = "÷30÷"
                    setTing.EigTblC_0 = "÷30÷"
                    setTing.EigTblC_1 = "÷30÷"
                    setTing.EigTblC_2 = "÷30÷"
                    setTing.EigTblC_3 = "÷30÷"
                    setTing.EigTblC_4 = "÷30÷"
                    setTing.EigTblC_5 = "÷30÷"
                    setTing.EigTblC_6 = "÷30÷"
                    setTing.EigTblC_7 = "÷30÷"
                    setTing.EigTblC_8 = "÷30÷"
                    setTing.EigTblC_9 = "÷30÷"
                    setTing.DrwDotTeil = "MyApp\SwVorlage\TeilOhneBig.DRWDOT"
                    setTing.DrwDotBlech = "MyApp\SwVorlage\TeilMitBig.DRWDOT"
                    setTing.DrwDotBg = "MyApp\SwVorlage\BgOhneBe.DRWDOT"
                    setTing.DrwDotBgMitBearbeitung = "MyApp\SwVorlage\BgMitBe.DRWDOT"
                    ' The assignments above are persisted only by this single Save after all 43 of
                    ' them.
                    setTing.Save()

                Case "TsddBlattFormate"
                    ' Each row is a caption box sized Width/5 - 10 followed by a value box sized
                    ' Width/5*4 - 20. For a 485-wide panel that is 87 + 368 = 455, so both fit on
                    ' one flow line.
                    Dim txtLblA0 = FunAddTextBox(flpTeil, "txtLblA0", "Blatt Vorlage A0:", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    ' Enabled = False greys the caption box out and blocks editing. Value boxes
                    ' instead get ReadOnly = False so they stay editable.
                    txtLblA0.Enabled = False
                    ' The last argument differs by role: caption boxes pass "-x-" and value boxes
                    ' pass "SettSave". Nothing in this method copies edited text back into
                    ' setTing.
                    Dim txtA0 = FunAddTextBox(flpTeil, "txtA0", setTing.VorlageA0, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA0.ReadOnly = False
                    Dim txtLblA1 = FunAddTextBox(flpTeil, "txtLblA1", "Blatt Vorlage A1:", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA1.Enabled = False
                    Dim txtA1 = FunAddTextBox(flpTeil, "txtA1", setTing.VorlageA1, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA1.ReadOnly = False
                    Dim txtLblA2 = FunAddTextBox(flpTeil, "txtLblA2", "Blatt Vorlage A2:", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA2.Enabled = False
                    Dim txtA2 = FunAddTextBox(flpTeil, "txtA2", setTing.VorlageA2, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA2.ReadOnly = False
                    Dim txtLblA3 = FunAddTextBox(flpTeil, "txtLblA3", "Blatt Vorlage A3:", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA3.Enabled = False
                    Dim txtA3 = FunAddTextBox(flpTeil, "txtA3", setTing.VorlageA3, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA3.ReadOnly = False
                    Dim txtLblA4_H = FunAddTextBox(flpTeil, "txtLblA4_H", "Blatt Vorlage A4 Hor:", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA4_H.Enabled = False
                    Dim txtA4_H = FunAddTextBox(flpTeil, "txtA4_H", setTing.VorlageA4_H, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA4_H.ReadOnly = False
                    Dim txtLblA4_V = FunAddTextBox(flpTeil, "txtLblA4_V", "Blatt Vorlage A4 Ver:", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA4_V.Enabled = False
                    Dim txtA4_V = FunAddTextBox(flpTeil, "txtA4_V", setTing.VorlageA4_V, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA4_V.ReadOnly = False

                ' The four drawing templates use the same row layout. The caption boxes reuse the
                ' txtLblA0 to txtLblA3 names of the sheet formats case, which does not clash
                ' because only one case's controls exist at a time.
                Case "TsddZeichnungVorlage"
                    Dim txtLblA0 = FunAddTextBox(flpTeil, "txtLblA0", "Zeichnung Vorlage Teil:", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA0.Enabled = False
                    Dim txtA0 = FunAddTextBox(flpTeil, "txtVoTe", setTing.DrwDotTeil, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA0.ReadOnly = False
                    Dim txtLblA1 = FunAddTextBox(flpTeil, "txtLblA1", "Zeichnung Vorlage Blechteil:", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA1.Enabled = False
                    Dim txtA1 = FunAddTextBox(flpTeil, "txtVoBlTe", setTing.DrwDotBlech, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA1.ReadOnly = False
                    Dim txtLblA2 = FunAddTextBox(flpTeil, "txtLblA2", "Zeichnung Vorlage Baugruppe ohne Bearbeitung:", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA2.Enabled = False
                    Dim txtA2 = FunAddTextBox(flpTeil, "txtVoBG", setTing.DrwDotBg, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA2.ReadOnly = False
                    Dim txtLblA3 = FunAddTextBox(flpTeil, "txtLblA3", "Zeichnung Vorlage Baugruppe mit Bearbeitung:", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA3.Enabled = False
                    Dim txtA3 = FunAddTextBox(flpTeil, "txtVoBgBe", setTing.DrwDotBgMitBearbeitung, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA3.ReadOnly = False

                ' Three rows for StListeA to StListeC. Here the caption boxes take the txtStListe
                ' names and the value boxes the txtSl names.
                Case "TsddStuecklisteVorlage"

                    Dim txtLbl = FunAddTextBox(flpTeil, "txtStListeA", "Stückliste A Vorlage:", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLbl.Enabled = False
                    Dim txtVal = FunAddTextBox(flpTeil, "txtSlA", setTing.StListeA, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtVal.ReadOnly = False
                    Dim txtLblA1 = FunAddTextBox(flpTeil, "txtStListeB", "Stückliste B Vorlage:", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA1.Enabled = False
                    Dim txtA1 = FunAddTextBox(flpTeil, "txtSlB", setTing.StListeB, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA1.ReadOnly = False
                    Dim txtLblA2 = FunAddTextBox(flpTeil, "txtStListeC", "Stückliste C Vorlage:", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA2.Enabled = False
                    Dim txtA2 = FunAddTextBox(flpTeil, "txtSlC", setTing.StListeC, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA2.ReadOnly = False

                ' Ten rows for EigTblA_0 to EigTblA_9. Each value box's Name equals the setTing
                ' property it shows, while each caption box, named txtEigA0 to txtEigA9, displays
                ' that property name as its text.
                Case "TsddEigTblA"

                    Dim txtLblA0 = FunAddTextBox(flpTeil, "txtEigA0", "EigTblA_0", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA0.Enabled = False
                    Dim txtA0 = FunAddTextBox(flpTeil, "EigTblA_0", setTing.EigTblA_0, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA0.ReadOnly = False
                    Dim txtLblA1 = FunAddTextBox(flpTeil, "txtEigA1", "EigTblA_1", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA1.Enabled = False
                    Dim txtA1 = FunAddTextBox(flpTeil, "EigTblA_1", setTing.EigTblA_1, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA1.ReadOnly = False
                    Dim txtLblA2 = FunAddTextBox(flpTeil, "txtEigA2", "EigTblA_2", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA2.Enabled = False
                    Dim txtA2 = FunAddTextBox(flpTeil, "EigTblA_2", setTing.EigTblA_2, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA2.ReadOnly = False
                    Dim txtLblA3 = FunAddTextBox(flpTeil, "txtEigA3", "EigTblA_3", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA3.Enabled = False
                    Dim txtA3 = FunAddTextBox(flpTeil, "EigTblA_3", setTing.EigTblA_3, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA3.ReadOnly = False
                    Dim txtLblA4 = FunAddTextBox(flpTeil, "txtEigA4", "EigTblA_4", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA4.Enabled = False
                    Dim txtA4 = FunAddTextBox(flpTeil, "EigTblA_4", setTing.EigTblA_4, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA4.ReadOnly = False
                    Dim txtLblA5 = FunAddTextBox(flpTeil, "txtEigA5", "EigTblA_5", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA5.Enabled = False
                    Dim txtA5 = FunAddTextBox(flpTeil, "EigTblA_5", setTing.EigTblA_5, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA5.ReadOnly = False
                    Dim txtLblA6 = FunAddTextBox(flpTeil, "txtEigA6", "EigTblA_6", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA6.Enabled = False
                    Dim txtA6 = FunAddTextBox(flpTeil, "EigTblA_6", setTing.EigTblA_6, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA6.ReadOnly = False
                    Dim txtLblA7 = FunAddTextBox(flpTeil, "txtEigA7", "EigTblA_7", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA7.Enabled = False
                    Dim txtA7 = FunAddTextBox(flpTeil, "EigTblA_7", setTing.EigTblA_7, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA7.ReadOnly = False
                    Dim txtLblA8 = FunAddTextBox(flpTeil, "txtEigA8", "EigTblA_8", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA8.Enabled = False
                    Dim txtA8 = FunAddTextBox(flpTeil, "EigTblA_8", setTing.EigTblA_8, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA8.ReadOnly = False
                    Dim txtLblA9 = FunAddTextBox(flpTeil, "txtEigA9", "EigTblA_9", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA9.Enabled = False
                    Dim txtA9 = FunAddTextBox(flpTeil, "EigTblA_9", setTing.EigTblA_9, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA9.ReadOnly = False

                ' Table B repeats table A's ten-row pattern with the B properties. The local
                ' variable names keep the A suffix, but the control names use B.
                Case "TsddEigTblB"
                    Dim txtLblA0 = FunAddTextBox(flpTeil, "txtEigB0", "EigTblB_0", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA0.Enabled = False
                    Dim txtA0 = FunAddTextBox(flpTeil, "EigTblB_0", setTing.EigTblB_0, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA0.ReadOnly = False
                    Dim txtLblA1 = FunAddTextBox(flpTeil, "txtEigB1", "EigTblB_1", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA1.Enabled = False
                    Dim txtA1 = FunAddTextBox(flpTeil, "EigTblB_1", setTing.EigTblB_1, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA1.ReadOnly = False
                    Dim txtLblA2 = FunAddTextBox(flpTeil, "txtEigB2", "EigTblB_2", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA2.Enabled = False
                    Dim txtA2 = FunAddTextBox(flpTeil, "EigTblB_2", setTing.EigTblB_2, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA2.ReadOnly = False
                    Dim txtLblA3 = FunAddTextBox(flpTeil, "txtEigB3", "EigTblB_3", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA3.Enabled = False
                    Dim txtA3 = FunAddTextBox(flpTeil, "EigTblB_3", setTing.EigTblB_3, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA3.ReadOnly = False
                    Dim txtLblA4 = FunAddTextBox(flpTeil, "txtEigB4", "EigTblB_4", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA4.Enabled = False
                    Dim txtA4 = FunAddTextBox(flpTeil, "EigTblB_4", setTing.EigTblB_4, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA4.ReadOnly = False
                    Dim txtLblA5 = FunAddTextBox(flpTeil, "txtEigB5", "EigTblB_5", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA5.Enabled = False
                    Dim txtA5 = FunAddTextBox(flpTeil, "EigTblB_5", setTing.EigTblB_5, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA5.ReadOnly = False
                    Dim txtLblA6 = FunAddTextBox(flpTeil, "txtEigB6", "EigTblB_6", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA6.Enabled = False
                    Dim txtA6 = FunAddTextBox(flpTeil, "EigTblB_6", setTing.EigTblB_6, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA6.ReadOnly = False
                    Dim txtLblA7 = FunAddTextBox(flpTeil, "txtEigB7", "EigTblB_7", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA7.Enabled = False
                    Dim txtA7 = FunAddTextBox(flpTeil, "EigTblB_7", setTing.EigTblB_7, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA7.ReadOnly = False
                    Dim txtLblA8 = FunAddTextBox(flpTeil, "txtEigB8", "EigTblB_8", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA8.Enabled = False
                    Dim txtA8 = FunAddTextBox(flpTeil, "EigTblB_8", setTing.EigTblB_8, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA8.ReadOnly = False
                    Dim txtLblA9 = FunAddTextBox(flpTeil, "txtEigB9", "EigTblB_9", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA9.Enabled = False
                    Dim txtA9 = FunAddTextBox(flpTeil, "EigTblB_9", setTing.EigTblB_9, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA9.ReadOnly = False

                ' Table C follows the same pattern, so a change to the row layout has to be made
                ' in all three table cases and in the other box cases alike.
                Case "TsddEigTblC"

                    Dim txtLblA0 = FunAddTextBox(flpTeil, "txtEigC0", "EigTblC_0", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA0.Enabled = False
                    Dim txtA0 = FunAddTextBox(flpTeil, "EigTblC_0", setTing.EigTblC_0, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA0.ReadOnly = False
                    Dim txtLblA1 = FunAddTextBox(flpTeil, "txtEigC1", "EigTblC_1", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA1.Enabled = False
                    Dim txtA1 = FunAddTextBox(flpTeil, "EigTblC_1", setTing.EigTblC_1, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA1.ReadOnly = False
                    Dim txtLblA2 = FunAddTextBox(flpTeil, "txtEigC2", "EigTblC_2", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA2.Enabled = False
                    Dim txtA2 = FunAddTextBox(flpTeil, "EigTblC_2", setTing.EigTblC_2, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA2.ReadOnly = False
                    Dim txtLblA3 = FunAddTextBox(flpTeil, "txtEigC3", "EigTblC_3", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA3.Enabled = False
                    Dim txtA3 = FunAddTextBox(flpTeil, "EigTblC_3", setTing.EigTblC_3, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA3.ReadOnly = False
                    Dim txtLblA4 = FunAddTextBox(flpTeil, "txtEigC4", "EigTblC_4", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA4.Enabled = False
                    Dim txtA4 = FunAddTextBox(flpTeil, "EigTblC_4", setTing.EigTblC_4, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA4.ReadOnly = False
                    Dim txtLblA5 = FunAddTextBox(flpTeil, "txtEigC5", "EigTblC_5", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA5.Enabled = False
                    Dim txtA5 = FunAddTextBox(flpTeil, "EigTblC_5", setTing.EigTblC_5, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA5.ReadOnly = False
                    Dim txtLblA6 = FunAddTextBox(flpTeil, "txtEigC6", "EigTblC_6", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA6.Enabled = False
                    Dim txtA6 = FunAddTextBox(flpTeil, "EigTblC_6", setTing.EigTblC_6, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA6.ReadOnly = False
                    Dim txtLblA7 = FunAddTextBox(flpTeil, "txtEigC7", "EigTblC_7", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA7.Enabled = False
                    Dim txtA7 = FunAddTextBox(flpTeil, "EigTblC_7", setTing.EigTblC_7, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA7.ReadOnly = False
                    Dim txtLblA8 = FunAddTextBox(flpTeil, "txtEigC8", "EigTblC_8", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA8.Enabled = False
                    Dim txtA8 = FunAddTextBox(flpTeil, "EigTblC_8", setTing.EigTblC_8, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA8.ReadOnly = False
                    Dim txtLblA9 = FunAddTextBox(flpTeil, "txtEigC9", "EigTblC_9", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA9.Enabled = False
                    Dim txtA9 = FunAddTextBox(flpTeil, "EigTblC_9", setTing.EigTblC_9, flpTeil.Width / 5 * 4 - 20, 10, Color.WhiteSmoke, True, "SettSave")
                    txtA9.ReadOnly = False
                ' Shows a caption box and a list box offering three sort keys, with the list's
                ' initial selection taken from setTing.MakroSort.
                Case "TsddMeineEinstellungen"
                    Dim txtLblA8 = FunAddTextBox(flpTeil, "txtSort", "Makrokette sortieren nach:", flpTeil.Width / 5 - 10, 10, Color.WhiteSmoke, True, "-x-")
                    txtLblA8.Enabled = False
                    ' The item array goes directly to AddLstBoxflpButt. The list is 80 high and
                    ' Width/5*4 - 10 wide, 10 pixels wider than the value text boxes.
                    Dim LstBox As ListBox = AddLstBoxflpButt(flpTeil, "LstBoxSort", "LstBoxSort", flpTeil.Width / 5 * 4 - 10, 80, Color.White, True, "SettingSave", {"MakroKetteName", "MakroKetteText", "Nutzung"})
                    LstBox.Enabled = True
                    ' Selects each item in turn and stops at the first whose text equals
                    ' setTing.MakroSort exactly. With "MakroKetteText" stored, index 0 is selected
                    ' and rejected, then index 1 matches and stays selected. If nothing matches,
                    ' the loop ends with "Nutzung" selected. Each assignment raises
                    ' SelectedIndexChanged, so any handler on the list runs once per step.
                    For i = 0 To LstBox.Items.Count - 1
                        LstBox.SelectedIndex = i
                        If setTing.MakroSort = LstBox.SelectedItems(0).ToString Then
                            Exit For
                        End If
                    Next

                ' A destructive rebuild of the macro data, confirmed first. Answering No leaves
                ' before anything is deleted.
                Case "TsdGrundMakros"
                    Dim result = MsgBox("Alle vorhandene Makros löschen und Grundmakros erstellen?", MsgBoxStyle.YesNo)
                    If result = vbNo Then
                        Cursor = Cursors.Default
                        Exit Sub
                    End If
                    ' Tables are emptied in the order tblMakroKetteCommandEnum,
                    ' tblMakroKetteCommand, tblMakroKette, so the chain table goes last. All three
                    ' calls pass the same "-x-" pair.
                    DeleteFromTable("tblMakroKetteCommandEnum", "-x-", "-x-", ConnString)
                    DeleteFromTable("tblMakroKetteCommand", "-x-", "-x-", ConnString)
                    DeleteFromTable("tblMakroKette", "-x-", "-x-", ConnString)
                    ' The seven chains cover every non-empty combination of the three Yes/No flags
                    ' (2^3 - 1 = 7), from Yes, No, No to Yes, Yes, Yes. Each passes 0 as its first
                    ' argument and the same "Selected" and "0" values.
                    MakroKetteSave(0, "Makros für Teile", "Yes", "No", "No", "Selected", "0")
                    MakroKetteSave(0, "Makros für Teile und Baugruppe", "Yes", "Yes", "No", "Selected", "0")
                    MakroKetteSave(0, "Makros für Baugruppe", "No", "Yes", "No", "Selected", "0")
                    MakroKetteSave(0, "Makros für Baugruppe und Zeichnungen", "No", "Yes", "Yes", "Selected", "0")
                    MakroKetteSave(0, "Makros für Zeichnungen", "No", "No", "Yes", "Selected", "0")
                    MakroKetteSave(0, "Makros für Teile und Zeichnungen", "Yes", "No", "Yes", "Selected", "0")
                    MakroKetteSave(0, "Makros für Teile, Baugruppe und Zeichnungen", "Yes", "Yes", "Yes", "Selected", "0")
                    ' MakroKetteEin("TsmMakro") follows every macro or grid-factor change in this
                    ' method, always after the data or settings are written.
                    MakroKetteEin("TsmMakro")

                ' Unlike the basic macros, no confirmation is asked and no tables are emptied
                ' before ErweiterteMakrosErstellen runs.
                Case "TsdErweiterteMakros"
                    ErweiterteMakrosErstellen()
                    MakroKetteEin("TsmMakro")

                ' The 24 grid cases H1A3 to H3A10 encode FaktorHohe after H and FaktorBreite after
                ' A; "H2A7", for example, stores 2 and 7. Hohe runs 1 to 3 and Breite 3 to 10, and
                ' any other name falls to Case Else and changes nothing.
                Case "H1A3"
                    setTing.FaktorHohe = 1
                    setTing.FaktorBreite = 3
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H1A4"
                    setTing.FaktorHohe = 1
                    setTing.FaktorBreite = 4
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H1A5"
                    setTing.FaktorHohe = 1
                    setTing.FaktorBreite = 5
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H1A6"
                    setTing.FaktorHohe = 1
                    setTing.FaktorBreite = 6
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H1A7"
                    setTing.FaktorHohe = 1
                    setTing.FaktorBreite = 7
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H1A8"
                    setTing.FaktorHohe = 1
                    setTing.FaktorBreite = 8
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H1A9"
                    setTing.FaktorHohe = 1
                    setTing.FaktorBreite = 9
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H1A10"
                    setTing.FaktorHohe = 1
                    setTing.FaktorBreite = 10
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H2A3"
                    setTing.FaktorHohe = 2
                    setTing.FaktorBreite = 3
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H2A4"
                    setTing.FaktorHohe = 2
                    setTing.FaktorBreite = 4
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H2A5"
                    setTing.FaktorHohe = 2
                    setTing.FaktorBreite = 5
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H2A6"
                    setTing.FaktorHohe = 2
                    setTing.FaktorBreite = 6
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H2A7"
                    setTing.FaktorHohe = 2
                    setTing.FaktorBreite = 7
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H2A8"
                    setTing.FaktorHohe = 2
                    setTing.FaktorBreite = 8
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H2A9"
                    setTing.FaktorHohe = 2
                    setTing.FaktorBreite = 9
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H2A10"
                    setTing.FaktorHohe = 2
                    setTing.FaktorBreite = 10
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H3A3"
                    setTing.FaktorHohe = 3
                    setTing.FaktorBreite = 3
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H3A4"
                    setTing.FaktorHohe = 3
                    setTing.FaktorBreite = 4
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H3A5"
                    setTing.FaktorHohe = 3
                    setTing.FaktorBreite = 5
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H3A6"
                    setTing.FaktorHohe = 3
                    setTing.FaktorBreite = 6
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H3A7"
                    setTing.FaktorHohe = 3
                    setTing.FaktorBreite = 7
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H3A8"
                    setTing.FaktorHohe = 3
                    setTing.FaktorBreite = 8
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H3A9"
                    setTing.FaktorHohe = 3
                    setTing.FaktorBreite = 9
                    setTing.Save()
                    MakroKetteEin("TsmMakro")
                Case "H3A10"
                    setTing.FaktorHohe = 3
                    setTing.Save()
                    setTing.FaktorBreite = 10
                    setTing.Save()
                    MakroKetteEin("TsmMakro")

                ' BildschirmToOpen takes 0 to 3 from the item's number. GrosseStandard is then
                ' called with Nothing for both arguments, after Save, so the new value is already
                ' stored when it runs.
                Case "TsdSchirm0"
                    setTing.BildschirmToOpen = 0
                    setTing.Save()
                    GrosseStandard(Nothing, Nothing)
                Case "TsdSchirm1"
                    setTing.BildschirmToOpen = 1
                    setTing.Save()
                    GrosseStandard(Nothing, Nothing)
                Case "TsdSchirm2"
                    setTing.BildschirmToOpen = 2
                    setTing.Save()
                    GrosseStandard(Nothing, Nothing)
                Case "TsdSchirm3"
                    setTing.BildschirmToOpen = 3
                    setTing.Save()
                    GrosseStandard(Nothing, Nothing)
                ' Stores the literal "EspDate" in MyPass, as the TsdMyPass case does. The message
                ' then shows intEspMonth and intEspJahr as they stand after GrosseStandard
                ' returns, joined by a single space.
                Case "TsdEspireDate"
                    setTing.MyPass = "EspDate"
                    setTing.Save()
                    GrosseStandard(Nothing, Nothing)
                    MessageBox.Show("Espire Date: " & intEspMonth & " " & intEspJahr)
                ' This case differs from TsdEspireDate only in showing no message.
                Case "TsdMyPass"
                    setTing.MyPass = "EspDate"
                    setTing.Save()
                    GrosseStandard(Nothing, Nothing)

                ' Only shows a message; no settings or data change, and the panel stays empty.
                Case "Entwicklung1"
                    MessageBox.Show(" Noch nicht! ")

                ' Unknown item names get only the cleared host, an empty flpTeil and one more
                ' status line.
                Case Else
                    Exit Select
                End Select

                ' The status list is built only while lstNestSw is Nothing. Later clicks put the
                ' same list object back below the view and only add lines to it.
                If IsNothing(lstNestSw) = True Then
                    ' On the first click only, for a 500 x 400 host, the list is 484 wide and 100
                    ' high. Together with the 280-high panel the two take 380 of the 400 pixels.
                    Dim LST As New ListBox
                    flpNestSw.Controls.Add(LST)
                    LST.Name = "lstNestSw"
                    ' Keeping the list in lstNestSw is what exempts it from disposal on later
                    ' clicks.
                    lstNestSw = LST
                    LST.Width = flpNestSw.Width - 16
                    LST.Height = flpNestSw.Height * 0.25
                Else
                    ' Re-adding the kept list after the new flpTeil places it below the panel in
                    ' flow order. Clear removed it without disposing it, so it keeps its earlier
                    ' lines.
                    flpNestSw.Controls.Add(lstNestSw)
                End If

                ' Each click appends one blank line and selects it. Selecting the last item
                ' scrolls the list to its end, so the list grows by one item per click.
                If IsNothing(lstNestSw) = False Then
                    lstNestSw.Items.Add(" ")
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                End If
            End With
            ' This is the normal exit; cases that leave early reset the cursor themselves.
            Cursor = Cursors.Default
        Catch ex As Exception
            ' Any exception ends here, including one from the table deletes or MakroKetteSave. The
            ' cursor is reset and the message is prefixed with the method name. Work done before
            ' the failure, such as emptied tables or saved settings, stays in place.
            Cursor = Cursors.Default
            MessageBox.Show("Menu_DropDownItemmClicked: " & ex.Message)
        End Try

    End Sub

End Class

' Builds text boxes at runtime and writes user edits back into the shared setTing object, logging
' each change to the lstNestSw list box. FunAddTextBox creates a box, places it in a
' FlowLayoutPanel and, depending on a string tag, wires it either to SettSave (on Leave) or
' NameNutzung (on DoubleClick). SettSave picks the setting to update from the sender's control
' Name, so the names given at creation must match its Select Case labels exactly. SettSaveListBox
' does the same for one list box selection. Every handler calls setTing.Save() itself and reports
' exceptions in a MessageBox instead of letting them propagate.
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the new TextBox, or Nothing if anything in the Try block throws, so callers must
    ''' check the result before using it. Only the CodeAdres values "SettSave" and "NameNutzung"
    ''' attach a handler; any other string, including an empty one, yields a box with no event
    ''' wired.
    ''' </summary>
    Private Function FunAddTextBox(ByVal FlowPan As System.Windows.Forms.FlowLayoutPanel, ByVal Name As String, ByVal Text As String, ByVal L As Long, ByVal H As Long, ByVal frbBack As Color, ByVal bolReadOnly As Boolean, ByVal CodeAdres As String) As TextBox
        Dim RetVal As TextBox = Nothing
        Try
            Dim TBox As System.Windows.Forms.TextBox
            TBox = New TextBox With {
                .Name = Name,
                .Text = Text,
                .Font = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point),
                .ForeColor = Color.Black,
                .BackColor = frbBack,
                .Size = New Size(L, H),
                .AutoSize = True,
                .TextAlign = HorizontalAlignment.Center,
                .ReadOnly = bolReadOnly
            }

            ' Leave fires when focus moves away, so a setting is stored once per edit rather than
            ' on every keystroke.
            If CodeAdres = "SettSave" Then
                AddHandler TBox.Leave, AddressOf SettSave
            End If
            If CodeAdres = "NameNutzung" Then
                AddHandler TBox.DoubleClick, AddressOf NameNutzung
            End If

            ' The box is added to the panel before being returned, so the FlowLayoutPanel places
            ' it after any controls already in it.
            FlowPan.Controls.Add(TBox)
            RetVal = TBox
        Catch ex As Exception
            ' After this message RetVal is still Nothing, which is what the caller receives.
            MessageBox.Show("FunAddTextBox: " & ex.Message)
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Double-click toggles the box between two fixed values: "Name" becomes "Nutzung", "Nutzung"
    ''' becomes "Name", and any other text, including empty, becomes "Name". The result is stored
    ''' and saved immediately, with no entry in lstNestSw.
    ''' </summary>
    Private Sub NameNutzung(sender As Object, e As EventArgs)
        Try
            ' Late-bound access to Name; a sender without that member throws, and the Catch below
            ' shows the error.
            Dim NameSender As String = sender.name
            ' Implicit cast; a sender that is not a TextBox raises an InvalidCastException before
            ' any setting is touched.
            Dim txtBox As TextBox = sender
            Select Case txtBox.Text
                Case "Name"
                    txtBox.Text = "Nutzung"
                Case "Nutzung"
                    txtBox.Text = "Name"
                Case Else
                    txtBox.Text = "Name"
            End Select
            ' SettSave also writes VorlageA0 for a box named txtA0, so whichever handler runs last
            ' decides the stored value.
            setTing.VorlageA0 = txtBox.Text
            setTing.Save()
        Catch ex As Exception
            MessageBox.Show("NameNutzung: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the control's Name, not its text. For example, leaving a box named "EigTblB_3"
    ''' containing "Stahl" sets setTing.EigTblB_3 to "Stahl" and logs that change.
    ''' </summary>
    Private Sub SettSave(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim NameSender As String = sender.name
            Dim txtBox As TextBox = sender
            ' A name that matches no Case updates nothing and logs no change message, but the Save
            ' call and blank separator line below still run.
            Select Case NameSender
                Case "txtA0"
                    setTing.VorlageA0 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA0 ist geändert zu: " & txtBox.Text)
                Case "txtA1"
                    setTing.VorlageA1 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA1 ist geändert zu: " & txtBox.Text)
                Case "txtA2"
                    setTing.VorlageA2 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA2 ist geändert zu: " & txtBox.Text)
                Case "txtA3"
                    setTing.VorlageA3 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA3 ist geändert zu: " & txtBox.Text)
                Case "txtA4_H"
                    setTing.VorlageA4_H = txtBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA4_H ist geändert zu: " & txtBox.Text)
                Case "txtA4_V"
                    setTing.VorlageA4_V = txtBox.Text
                    lstNestSw.Items.Add("Einstellung: VorlageA4_V ist geändert zu: " & txtBox.Text)

                ' Parts-list settings: three boxes map one-to-one onto StListeA, StListeB and
                ' StListeC.
                Case "txtSlA"
                    setTing.StListeA = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:Stückliste A ist geändert zu: " & txtBox.Text)
                Case "txtSlB"
                    setTing.StListeB = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:Stückliste B ist geändert zu: " & txtBox.Text)
                Case "txtSlC"
                    setTing.StListeC = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:Stückliste C ist geändert zu: " & txtBox.Text)
                ' Thirty cases follow, EigTblA_0 through EigTblC_9 (ten per letter). Here the
                ' control name is identical to the setting property name, unlike the txt-prefixed
                ' boxes above.
                Case "EigTblA_0"
                    setTing.EigTblA_0 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_0 ist geändert zu: " & txtBox.Text)
                Case "EigTblA_1"
                    setTing.EigTblA_1 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_1 ist geändert zu: " & txtBox.Text)
                Case "EigTblA_2"
                    setTing.EigTblA_2 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_2 ist geändert zu: " & txtBox.Text)
                Case "EigTblA_3"
                    setTing.EigTblA_3 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_3 ist geändert zu: " & txtBox.Text)
                Case "EigTblA_4"
                    setTing.EigTblA_4 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_4 ist geändert zu: " & txtBox.Text)
                Case "EigTblA_5"
                    setTing.EigTblA_5 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_5 ist geändert zu: " & txtBox.Text)
                Case "EigTblA_6"
                    setTing.EigTblA_6 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_6 ist geändert zu: " & txtBox.Text)
                Case "EigTblA_7"
                    setTing.EigTblA_7 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_7 ist geändert zu: " & txtBox.Text)
                Case "EigTblA_8"
                    setTing.EigTblA_8 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_8 ist geändert zu: " & txtBox.Text)
                Case "EigTblA_9"
                    setTing.EigTblA_9 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblA_9 ist geändert zu: " & txtBox.Text)
                Case "EigTblB_0"
                    setTing.EigTblB_0 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_0 ist geändert zu: " & txtBox.Text)
                Case "EigTblB_1"
                    setTing.EigTblB_1 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_1 ist geändert zu: " & txtBox.Text)
                Case "EigTblB_2"
                    setTing.EigTblB_2 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_2 ist geändert zu: " & txtBox.Text)
                Case "EigTblB_3"
                    setTing.EigTblB_3 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_3 ist geändert zu: " & txtBox.Text)
                Case "EigTblB_4"
                    setTing.EigTblB_4 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_4 ist geändert zu: " & txtBox.Text)
                Case "EigTblB_5"
                    setTing.EigTblB_5 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_5 ist geändert zu: " & txtBox.Text)
                Case "EigTblB_6"
                    setTing.EigTblB_6 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_6 ist geändert zu: " & txtBox.Text)
                Case "EigTblB_7"
                    setTing.EigTblB_7 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_7 ist geändert zu: " & txtBox.Text)
                Case "EigTblB_8"
                    setTing.EigTblB_8 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_8 ist geändert zu: " & txtBox.Text)
                Case "EigTblB_9"
                    setTing.EigTblB_9 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblB_9 ist geändert zu: " & txtBox.Text)
                Case "EigTblC_0"
                    setTing.EigTblC_0 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_0 ist geändert zu: " & txtBox.Text)
                Case "EigTblC_1"
                    setTing.EigTblC_1 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_1 ist geändert zu: " & txtBox.Text)
                Case "EigTblC_2"
                    setTing.EigTblC_2 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_2 ist geändert zu: " & txtBox.Text)
                Case "EigTblC_3"
                    setTing.EigTblC_3 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_3 ist geändert zu: " & txtBox.Text)
                Case "EigTblC_4"
                    setTing.EigTblC_4 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_4 ist geändert zu: " & txtBox.Text)
                Case "EigTblC_5"
                    setTing.EigTblC_5 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_5 ist geändert zu: " & txtBox.Text)
                Case "EigTblC_6"
                    setTing.EigTblC_6 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_6 ist geändert zu: " & txtBox.Text)
                Case "EigTblC_7"
                    setTing.EigTblC_7 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_7 ist geändert zu: " & txtBox.Text)
                Case "EigTblC_8"
                    setTing.EigTblC_8 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_8 ist geändert zu: " & txtBox.Text)
                Case "EigTblC_9"
                    setTing.EigTblC_9 = txtBox.Text
                    lstNestSw.Items.Add("Einstellung:EigTblC_9 ist geändert zu: " & txtBox.Text)
                ' The last four boxes use abbreviated control names that map to the DrwDot
                ' settings, so the name-to-property pairing must be read case by case here.
                Case "txtVoTe"
                    setTing.DrwDotTeil = txtBox.Text
                    lstNestSw.Items.Add("Einstellung: Vorlage .DrwDotTeil ist geändert zu: " & txtBox.Text)
                Case "txtVoBlTe"
                    setTing.DrwDotBlech = txtBox.Text
                    lstNestSw.Items.Add("Einstellung: Vorlage .DrwDotBlech ist geändert zu: " & txtBox.Text)
                Case "txtVoBG"
                    setTing.DrwDotBg = txtBox.Text
                    lstNestSw.Items.Add("Einstellung: Vorlage .DrwDotBg ist geändert zu: " & txtBox.Text)
                Case "txtVoBgBe"
                    setTing.DrwDotBgMitBearbeitung = txtBox.Text
                    lstNestSw.Items.Add("Einstellung: Vorlage .DrwDotBgMitBearbeitung ist geändert zu: " & txtBox.Text)

            End Select
            ' Save runs after the Select regardless of whether a case matched, so every Leave
            ' writes the settings even when the text is unchanged.
            setTing.Save()
            ' A blank entry separates this change from the next one in the log. Selecting the last
            ' index scrolls the list so the newest lines stay visible.
            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
        Catch ex As Exception
            MessageBox.Show("SettSave: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the text of the list box's current selection as MakroSort. If nothing is selected,
    ''' SelectedItem is Nothing and ToString throws; the Catch shows it and neither the setting nor
    ''' the log changes.
    ''' </summary>
    Private Sub SettSaveListBox(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim LstBox As ListBox = sender
            setTing.MakroSort = LstBox.SelectedItem.ToString
            ' The log is written after the assignment, so it reports the value actually held in
            ' setTing, which Save then persists.
            lstNestSw.Items.Add("Einstellung: MakroSort ist geändert zu: " & setTing.MakroSort)
            setTing.Save()
            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
        Catch ex As Exception
            MessageBox.Show("SettSaveListBox: " & ex.Message)
        End Try
    End Sub

End Class

''' <summary>J1: the program starts with its menus, the chain buttons in their groups and the status list.</summary>
Public Class StartTests

    <Fact>
    Public Sub WindowOpensWithMenusAndChainButtonsInTheirGroups()
        Using h As New Harness(Show:=False)
            h.Call("MakroKetteSave", 0L, "Teil Kette", "Yes", "No", "No", "Selected", "0")
            ' Chains 2 to 9 are empty, so the options of chain 10 must not show in chain 1's tooltip.
            For i = 2 To 9
                h.Call("MakroKetteSave", 0L, "Leer", "No", "No", "Yes", "Blatt", "0")
            Next
            Dim zeichnung = h.NewChain("Zeichnung Struktur", "Blatt")
            h.Call("MakroKetteSave", 0L, "Baugruppe Kette", "No", "Yes", "No", "Dokument", "0")
            h.Form.Show()
            Application.DoEvents()

            Assert.Equal(12, h.Form.MainMenuStrip.Items.Count)
            ' All of them fit in the menu bar (fonts.conf); one that does not is placed nowhere.
            Assert.All(h.Form.MainMenuStrip.Items.Cast(Of ToolStripItem), Sub(m) Assert.Equal(ToolStripItemPlacement.Main, m.Placement))
            Assert.Contains("Espire Date: 6/2025", h.Form.Text)
            Dim tips = CType(h.Field("_ToolTip1"), ToolTip)
            Dim teil = h.Find(Of FlowLayoutPanel)("FlpTeil").Controls.Cast(Of Button).Single()
            Assert.Equal("Teil Kette", teil.Text)
            Assert.StartsWith("Bereich = Selected Keine MakroKette-Command Enumeration", tips.GetToolTip(teil))
            Assert.Equal("Baugruppe Kette", h.Find(Of FlowLayoutPanel)("FlpBg").Controls.Cast(Of Button).Single().Text)
            ' A chain for all three document types stands in the group "FlpZeiTeil", its options in the tooltip.
            Dim alle = h.Find(Of Button)(zeichnung)
            Assert.Equal("FlpZeiTeil", alle.Parent.Name)
            Assert.Contains("Bereich = Blatt" & vbCrLf & "Zeichnung Struktur  -  ", tips.GetToolTip(alle))
            Assert.Same(h.Status.Parent, h.Form.Controls("flpNestSw"))
        End Using
    End Sub

End Class

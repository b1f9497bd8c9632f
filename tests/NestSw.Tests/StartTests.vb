''' <summary>J1: the program starts with its menus, the chain buttons in their groups and the status list.</summary>
Public Class StartTests

    <Fact>
    Public Sub WindowOpensWithMenusAndChainButtonsInTheirGroups()
        Using h As New Harness(Show:=False)
            h.Call("MakroKetteSave", 0, "Teil Kette", "Yes", "No", "No", "Selected", "0")
            h.Call("MakroKetteSave", 0, "Zeichnung Kette", "No", "No", "Yes", "Blatt", "0")
            h.Form.Show()
            Application.DoEvents()

            Assert.Equal(12, h.Form.MainMenuStrip.Items.Count)
            Assert.Contains("Espire Date: 6/2025", h.Form.Text)
            Dim teil = h.Find(Of FlowLayoutPanel)("FlpTeil")
            Assert.Equal(1, teil.Controls.Count)
            Dim ids = h.Rows("SELECT ID, MakroKetteName FROM tblMakroKette ORDER BY ID")
            Assert.Equal(2, ids.Count)
            Dim button = teil.Controls(0)
            Assert.Contains("Teil Kette", button.Text)
            Assert.Contains("Selected", CType(h.Field("_ToolTip1"), ToolTip).GetToolTip(button))
            Assert.NotNull(h.Status)
        End Using
    End Sub

End Class

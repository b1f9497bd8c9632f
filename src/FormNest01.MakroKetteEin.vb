' Rebuilds the macro-chain area of the form. MakroKetteEin empties the flow panel flpNestSw, reads
' chain rows from the SQLite table tblMakroKette and fills one or more FlowLayoutPanel groups with
' buttons, then appends a new list box that gets the height left over. AddNeuMakroKetteFlow
' creates each button and runs its own query against tblMakroKetteCommandEnum to build the
' button's tooltip. It also attaches the shared context menu and MouseDown handler. Button sizes,
' group heights and the list height all come from the width and height factors in setTing, so both
' methods depend on the same factors. MakroKetteEin reuses one connection object for its queries,
' while each call of AddNeuMakroKetteFlow opens a new connection.
Imports System.Data.SQLite

Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The menu item name passed in picks the groups. "TsmMakro" builds seven groups, one per
    ''' combination of the SldPrt, SldAsm and SldDrw flags that has at least one 'Yes'. "TsmSldPrt",
    ''' "TsmSldAsm" and "TsmSldDrw" each build a single group of the rows with that flag 'Yes'. Any
    ''' other value adds no group and shows only the list box. The wait cursor set next is reset on
    ''' both the normal path and the error path.
    ''' </summary>
    Private Sub MakroKetteEin(strAcsName As Object)
        'Muster in die fpl einlesen
        Me.Cursor = Cursors.WaitCursor

        Dim cmd As SQLiteCommand
        Dim r As SQLiteDataReader
        Dim r1 As SQLiteDataReader
        ' This one connection object serves all queries below. It is opened before each read and
        ' closed after it, so at most one reader is open at a time.
        Dim conn As SQLiteConnection = New SQLiteConnection(ConnString)
        Dim flpMakroWight As Long
        Dim flpHeight As Long
        Dim lstHeight As Long
        Dim pnlHeight As Long
        Dim index As Integer
        Dim FrdBreite As Integer
        Dim FrdHeight As Integer
        Dim sqlQuery As String
        ' ArrMakroName and ArrMakroText are parallel arrays of button names and captions. When a
        ' query returns rows, its read loop sizes them to exactly that row count. When it returns
        ' none, they keep the previous query's content, which is why each add loop is guarded by
        ' index >= 0.
        Dim ArrMakroName(0) As String
        Dim ArrMakroText(0) As String
        Dim sort As String
        Dim lstMakroKette As ListBox

        ' Old groups and their tooltips are removed before rebuilding. Otherwise repeated calls
        ' would stack groups and the tooltip would keep entries for buttons no longer shown. The
        ' removed controls are disposed, except the status list, which stays in use until the
        ' new one below replaces and disposes it.
        Dim alt As Control() = flpNestSw.Controls.Cast(Of Control).ToArray()
        flpNestSw.Controls.Clear()
        For Each c As Control In alt
            If c IsNot lstNestSw Then c.Dispose()
        Next

        ToolTip1.RemoveAll()

        ' The groups and the list box below all use flpNestSw.Width - 32 as their width.
        flpMakroWight = flpNestSw.Width - 32
        ' The width factor is the number of buttons per group row. It is held within 3 to 10. A
        ' stored value outside that range is corrected and saved, so later reads get the clamped
        ' value, and the Select Case below always reaches a branch.
        FrdBreite = setTing.FaktorBreite
        If FrdBreite < 3 Then
            setTing.FaktorBreite = 3
            setTing.Save()
            FrdBreite = 3
        End If
        If FrdBreite > 10 Then
            setTing.FaktorBreite = 10
            setTing.Save()
            FrdBreite = 10
        End If
        ' Raw share of the width per button. For example, a flpNestSw 632 wide gives 600, and a
        ' factor of 4 gives 150 per button.
        Dim ButtonBreite As Long = CLng(flpMakroWight / FrdBreite)

        ' Each button is shrunk by roughly 3 to 5 percent, depending on the factor. Worked: factor
        ' 4 gives 150 × 0.96 = 144. Factor 6 on 600 gives 100 × (100 − 4) / 100 = 96. Factor 10
        ' gives 60 × 0.96 = 57.6, which CLng rounds to 58. The height formula further down assumes
        ' FrdBreite buttons per row, so this width times the factor, plus button margins, has to
        ' fit across one group.
        Select Case FrdBreite
            Case 3, 4, 5
                ButtonBreite = CLng(ButtonBreite * ((100 - FrdBreite) / 100))
            Case 6, 7
                ButtonBreite = CLng(ButtonBreite * ((100 - FrdBreite / 1.5) / 100))
            Case 8, 9
                ButtonBreite = CLng(ButtonBreite * ((100 - FrdBreite / 2) / 100))
            Case 10
                ButtonBreite = CLng(ButtonBreite * ((100 - FrdBreite / 2.5) / 100))
        End Select

        ' Height factor: buttons are 30 pixels high and group rows 38 pixels per unit. Unlike the
        ' width factor, this value is not range-checked.
        FrdHeight = setTing.FaktorHohe
        flpHeight = FrdHeight * 30
        ' Starts at the inner height of flpNestSw. Each group built below subtracts its own height
        ' plus 8, and what remains becomes the list box height.
        lstHeight = flpNestSw.Height - 16

        'MakroKette laden
        Try
            ' The stored sort setting is concatenated into each ORDER BY as it stands. It must
            ' therefore be valid SQL for tblMakroKette, or the query fails into the catch below.
            ' Button order within a group follows it.
            sort = setTing.MakroSort

            Select Case strAcsName
                Case "TsmMakro"
                    ' Records the mode that was built in the panel's AccessibleName: "SldAle"
                    ' here, or the flag column name in the single-group modes.
                    flpNestSw.AccessibleName = "SldAle"
                    ' First of seven queries, each matching exactly one combination of the three
                    ' flags. The flags are compared against the strings 'Yes' and 'No'. A row with
                    ' all three 'No', or with any other value, therefore appears in no group of
                    ' this mode.
                    sqlQuery = "Select * FROM tblMakroKette WHERE SldPrt = 'Yes' AND SldAsm = 'No' AND SldDrw = 'No' ORDER By " & sort & " ASC;"

                    conn.Open()
                    cmd = conn.CreateCommand
                    cmd.CommandText = sqlQuery

                    r = cmd.ExecuteReader()
                    ' After the loop, index holds the last row index (row count − 1), or −1 when
                    ' the query returned nothing.
                    index = -1

                    Do While r.Read()
                        index = index + 1
                        ' Each ReDim Preserve to index makes the arrays one element longer per
                        ' row. On the first row it cuts them back to a single element, dropping
                        ' whatever an earlier query left behind.
                        ReDim Preserve ArrMakroName(index)
                        ReDim Preserve ArrMakroText(index)
                        ArrMakroName(index) = r("MakroKetteName")
                        ArrMakroText(index) = r("MakroKetteText")

                    Loop
                    r.Close()
                    conn.Close()
                    If Not conn Is Nothing Then
                        If conn.State = ConnectionState.Open Then
                            conn.Close()
                        End If
                    End If

                    ' Group height is 38 × height factor per row of FrdBreite buttons, where rows
                    ' = Int(index / FrdBreite) + 1. Example: 7 rows, factor 3, height factor 1
                    ' gives index 6, Int(2) + 1 = 3 rows, so 114 pixels. With no rows, index is −1
                    ' and Int(−1/3) is −1, so the group gets height 0.
                    pnlHeight = 38 * FrdHeight * (Int(index / FrdBreite) + 1)
                    ' Reserves the group's height plus 8, even when the group is empty.
                    lstHeight = lstHeight - (pnlHeight + 8)

                    ' Each group is added to flpNestSw before the next one is built. Groups
                    ' therefore appear in the order of this code, and all of them sit above the
                    ' list box added last.
                    Dim pnlTeil As FlowLayoutPanel = New FlowLayoutPanel
                    flpNestSw.Controls.Add(pnlTeil)
                    pnlTeil.Name = "FlpTeil"
                    pnlTeil.Width = flpMakroWight
                    pnlTeil.Height = pnlHeight
                    pnlTeil.BackColor = Color.SkyBlue
                    ' AutoScroll lets a group scroll when its buttons need more room than the
                    ' computed height.
                    pnlTeil.AutoScroll = True
                    pnlTeil.Controls.Clear()
                    pnlTeil.BorderStyle = BorderStyle.FixedSingle

                    ' Skips the empty case, in which the arrays still hold the previous query's
                    ' rows.
                    If Not index < 0 Then
                        For index = 0 To ArrMakroName.GetUpperBound(0)
                            ' Buttons get the width computed above, a height of 30 × height
                            ' factor, and the group's background color. The For loop reuses index,
                            ' which is reset to −1 before the next query.
                            AddNeuMakroKetteFlow(pnlTeil, ArrMakroName(index), ArrMakroText(index), ButtonBreite, flpHeight, Color.White)
                        Next
                    End If

                    ' Second group: SldPrt and SldAsm 'Yes', SldDrw 'No'. Its buttons are light
                    ' gray.
                    sqlQuery = "Select * FROM tblMakroKette WHERE SldPrt = 'Yes' AND SldAsm = 'Yes' AND SldDrw = 'No' ORDER By " & sort & " ASC;"

                    conn.Open()
                    cmd = conn.CreateCommand
                    cmd.CommandText = sqlQuery

                    index = -1
                    r = cmd.ExecuteReader()

                    Do While r.Read()
                        index = index + 1
                        ReDim Preserve ArrMakroName(index)
                        ReDim Preserve ArrMakroText(index)
                        ArrMakroName(index) = r("MakroKetteName")
                        ArrMakroText(index) = r("MakroKetteText")

                    Loop
                    r.Close()
                    conn.Close()
                    If Not conn Is Nothing Then
                        If conn.State = ConnectionState.Open Then
                            conn.Close()
                        End If
                    End If

                    pnlHeight = 38 * FrdHeight * (Int(index / FrdBreite) + 1)
                    lstHeight = lstHeight - (pnlHeight + 8)

                    Dim pnlTeilBg As FlowLayoutPanel = New FlowLayoutPanel
                    flpNestSw.Controls.Add(pnlTeilBg)
                    pnlTeilBg.Name = "FlpTeilBg"
                    pnlTeilBg.Width = flpMakroWight
                    pnlTeilBg.Height = pnlHeight
                    pnlTeilBg.BackColor = Color.SkyBlue
                    pnlTeilBg.AutoScroll = True
                    pnlTeilBg.Controls.Clear()
                    pnlTeilBg.BorderStyle = BorderStyle.FixedSingle

                    If Not index < 0 Then
                        For index = 0 To ArrMakroName.GetUpperBound(0)
                            AddNeuMakroKetteFlow(pnlTeilBg, ArrMakroName(index), ArrMakroText(index), ButtonBreite, flpHeight, Color.LightGray)
                        Next
                    End If

                    ' Third group: only SldAsm 'Yes'.
                    sqlQuery = "Select * FROM tblMakroKette WHERE SldPrt = 'No' AND SldAsm = 'Yes' AND SldDrw = 'No' ORDER By " & sort & " ASC;"

                    conn.Open()
                    cmd = conn.CreateCommand
                    cmd.CommandText = sqlQuery

                    index = -1
                    r = cmd.ExecuteReader()

                    Do While r.Read()
                        index = index + 1
                        ReDim Preserve ArrMakroName(index)
                        ReDim Preserve ArrMakroText(index)
                        ArrMakroName(index) = r("MakroKetteName")
                        ArrMakroText(index) = r("MakroKetteText")

                    Loop
                    r.Close()
                    conn.Close()
                    If Not conn Is Nothing Then
                        If conn.State = ConnectionState.Open Then
                            conn.Close()
                        End If
                    End If

                    pnlHeight = 38 * FrdHeight * (Int(index / FrdBreite) + 1)
                    lstHeight = lstHeight - (pnlHeight + 8)

                    Dim pnlBg As FlowLayoutPanel = New FlowLayoutPanel
                    flpNestSw.Controls.Add(pnlBg)
                    pnlBg.Name = "FlpBg"
                    pnlBg.Width = flpMakroWight
                    pnlBg.Height = pnlHeight
                    pnlBg.BackColor = Color.SkyBlue
                    pnlBg.AutoScroll = True
                    pnlBg.Controls.Clear()
                    pnlBg.BorderStyle = BorderStyle.FixedSingle

                    If Not index < 0 Then
                        For index = 0 To ArrMakroName.GetUpperBound(0)
                            AddNeuMakroKetteFlow(pnlBg, ArrMakroName(index), ArrMakroText(index), ButtonBreite, flpHeight, Color.White)
                        Next
                    End If

                    ' Fourth group: SldAsm and SldDrw 'Yes', SldPrt 'No'.
                    sqlQuery = "Select * FROM tblMakroKette WHERE SldPrt = 'No' AND SldAsm = 'Yes' AND SldDrw = 'Yes' ORDER By " & sort & " ASC;"

                    conn.Open()
                    cmd = conn.CreateCommand
                    cmd.CommandText = sqlQuery

                    index = -1
                    r = cmd.ExecuteReader()

                    Do While r.Read()
                        index = index + 1
                        ReDim Preserve ArrMakroName(index)
                        ReDim Preserve ArrMakroText(index)
                        ArrMakroName(index) = r("MakroKetteName")
                        ArrMakroText(index) = r("MakroKetteText")

                    Loop
                    r.Close()
                    conn.Close()
                    If Not conn Is Nothing Then
                        If conn.State = ConnectionState.Open Then
                            conn.Close()
                        End If
                    End If

                    pnlHeight = 38 * FrdHeight * (Int(index / FrdBreite) + 1)
                    lstHeight = lstHeight - (pnlHeight + 8)

                    Dim pnlBgZei As FlowLayoutPanel = New FlowLayoutPanel
                    flpNestSw.Controls.Add(pnlBgZei)
                    pnlBgZei.Name = "FlpBgZei"
                    pnlBgZei.Width = flpMakroWight
                    pnlBgZei.Height = pnlHeight
                    pnlBgZei.BackColor = Color.SkyBlue
                    pnlBgZei.AutoScroll = True
                    pnlBgZei.Controls.Clear()
                    pnlBgZei.BorderStyle = BorderStyle.FixedSingle

                    If Not index < 0 Then
                        For index = 0 To ArrMakroName.GetUpperBound(0)
                            AddNeuMakroKetteFlow(pnlBgZei, ArrMakroName(index), ArrMakroText(index), ButtonBreite, flpHeight, Color.LightGray)
                        Next
                    End If

                    ' Fifth group: only SldDrw 'Yes'.
                    sqlQuery = "Select * FROM tblMakroKette WHERE SldPrt = 'No' AND SldAsm = 'No' AND SldDrw = 'Yes' ORDER By " & sort & " ASC;"

                    conn.Open()
                    cmd = conn.CreateCommand
                    cmd.CommandText = sqlQuery

                    index = -1
                    r = cmd.ExecuteReader()

                    Do While r.Read()
                        index = index + 1
                        ReDim Preserve ArrMakroName(index)
                        ReDim Preserve ArrMakroText(index)
                        ArrMakroName(index) = r("MakroKetteName")
                        ArrMakroText(index) = r("MakroKetteText")

                    Loop
                    r.Close()
                    conn.Close()
                    If Not conn Is Nothing Then
                        If conn.State = ConnectionState.Open Then
                            conn.Close()
                        End If
                    End If

                    pnlHeight = 38 * FrdHeight * (Int(index / FrdBreite) + 1)
                    lstHeight = lstHeight - (pnlHeight + 8)

                    Dim pnlZei As FlowLayoutPanel = New FlowLayoutPanel
                    flpNestSw.Controls.Add(pnlZei)
                    pnlZei.Name = "FlpZei"
                    pnlZei.Width = flpMakroWight
                    pnlZei.Height = pnlHeight
                    pnlZei.BackColor = Color.SkyBlue
                    pnlZei.AutoScroll = True
                    pnlZei.Controls.Clear()
                    pnlZei.BorderStyle = BorderStyle.FixedSingle

                    If Not index < 0 Then
                        For index = 0 To ArrMakroName.GetUpperBound(0)
                            AddNeuMakroKetteFlow(pnlZei, ArrMakroName(index), ArrMakroText(index), ButtonBreite, flpHeight, Color.White)
                        Next
                    End If

                    ' Sixth group: SldPrt and SldDrw 'Yes', SldAsm 'No'.
                    sqlQuery = "Select * FROM tblMakroKette WHERE SldPrt = 'Yes' AND SldAsm = 'No' AND SldDrw = 'Yes' ORDER By " & sort & " ASC;"

                    conn.Open()
                    cmd = conn.CreateCommand
                    cmd.CommandText = sqlQuery

                    index = -1
                    r = cmd.ExecuteReader()

                    Do While r.Read()
                        index = index + 1
                        ReDim Preserve ArrMakroName(index)
                        ReDim Preserve ArrMakroText(index)
                        ArrMakroName(index) = r("MakroKetteName")
                        ArrMakroText(index) = r("MakroKetteText")

                    Loop
                    r.Close()
                    conn.Close()
                    If Not conn Is Nothing Then
                        If conn.State = ConnectionState.Open Then
                            conn.Close()
                        End If
                    End If

                    pnlHeight = 38 * FrdHeight * (Int(index / FrdBreite) + 1)
                    lstHeight = lstHeight - (pnlHeight + 8)

                    Dim pnlZeiTeil As FlowLayoutPanel = New FlowLayoutPanel
                    flpNestSw.Controls.Add(pnlZeiTeil)
                    pnlZeiTeil.Name = "FlpZeiTeil"
                    pnlZeiTeil.Width = flpMakroWight
                    pnlZeiTeil.Height = pnlHeight
                    pnlZeiTeil.BackColor = Color.SkyBlue
                    pnlZeiTeil.AutoScroll = True
                    pnlZeiTeil.Controls.Clear()
                    pnlZeiTeil.BorderStyle = BorderStyle.FixedSingle

                    If Not index < 0 Then
                        For index = 0 To ArrMakroName.GetUpperBound(0)
                            AddNeuMakroKetteFlow(pnlZeiTeil, ArrMakroName(index), ArrMakroText(index), ButtonBreite, flpHeight, Color.LightGray)
                        Next
                    End If

                    ' Last group of this mode: all three flags 'Yes'.
                    sqlQuery = "Select * FROM tblMakroKette WHERE SldPrt = 'Yes' AND SldAsm = 'Yes' AND SldDrw = 'Yes' ORDER By " & sort & " ASC;"

                    conn.Open()
                    cmd = conn.CreateCommand
                    cmd.CommandText = sqlQuery

                    index = -1
                    r = cmd.ExecuteReader()

                    Do While r.Read()
                        index = index + 1
                        ReDim Preserve ArrMakroName(index)
                        ReDim Preserve ArrMakroText(index)
                        ArrMakroName(index) = r("MakroKetteName")
                        ArrMakroText(index) = r("MakroKetteText")

                    Loop
                    r.Close()
                    conn.Close()
                    If Not conn Is Nothing Then
                        If conn.State = ConnectionState.Open Then
                            conn.Close()
                        End If
                    End If

                    pnlHeight = 38 * FrdHeight * (Int(index / FrdBreite) + 1)
                    lstHeight = lstHeight - (pnlHeight + 8)

                    Dim pnlTeilBgZei As FlowLayoutPanel = New FlowLayoutPanel
                    flpNestSw.Controls.Add(pnlTeilBgZei)
                    pnlTeilBgZei.Name = "FlpZeiTeil"
                    pnlTeilBgZei.Width = flpMakroWight
                    pnlTeilBgZei.Height = pnlHeight
                    pnlTeilBgZei.BackColor = Color.SkyBlue
                    pnlTeilBgZei.AutoScroll = True
                    pnlTeilBgZei.Controls.Clear()
                    pnlTeilBgZei.BorderStyle = BorderStyle.FixedSingle

                    If Not index < 0 Then
                        For index = 0 To ArrMakroName.GetUpperBound(0)
                            AddNeuMakroKetteFlow(pnlTeilBgZei, ArrMakroName(index), ArrMakroText(index), ButtonBreite, flpHeight, Color.LightGray)
                        Next
                    End If

                ' Single-group modes filter on one flag column and ignore the other two. A row can
                ' therefore appear in more than one of these modes, and also in one of the seven
                ' groups above.
                Case "TsmSldPrt"

                    flpNestSw.AccessibleName = "SldPrt"
                    sqlQuery = "Select * FROM tblMakroKette WHERE SldPrt = 'Yes' ORDER By " & sort & " ASC;"

                    conn.Open()
                    cmd = conn.CreateCommand
                    cmd.CommandText = sqlQuery

                    ' The single-group modes read through r1. The catch closes whichever of r and
                    ' r1 was assigned.
                    r1 = cmd.ExecuteReader()
                    index = -1

                    Do While r1.Read()
                        index = index + 1
                        ReDim Preserve ArrMakroName(index)
                        ReDim Preserve ArrMakroText(index)
                        ArrMakroName(index) = r1("MakroKetteName")
                        ArrMakroText(index) = r1("MakroKetteText")

                    Loop
                    r1.Close()
                    conn.Close()
                    If Not conn Is Nothing Then
                        If conn.State = ConnectionState.Open Then
                            conn.Close()
                        End If
                    End If

                    pnlHeight = 38 * FrdHeight * (Int(index / FrdBreite) + 1)
                    lstHeight = lstHeight - (pnlHeight + 8)

                    Dim pnlTeil As FlowLayoutPanel = New FlowLayoutPanel
                    flpNestSw.Controls.Add(pnlTeil)
                    pnlTeil.Name = "FlpTeil"
                    pnlTeil.Width = flpMakroWight
                    pnlTeil.Height = pnlHeight
                    pnlTeil.BackColor = Color.SkyBlue
                    pnlTeil.AutoScroll = True
                    pnlTeil.Controls.Clear()
                    pnlTeil.BorderStyle = BorderStyle.FixedSingle

                    If Not index < 0 Then
                        For index = 0 To ArrMakroName.GetUpperBound(0)
                            AddNeuMakroKetteFlow(pnlTeil, ArrMakroName(index), ArrMakroText(index), ButtonBreite, flpHeight, Color.White)
                        Next
                    End If


                ' One group of the rows with SldAsm 'Yes', with white buttons.
                Case "TsmSldAsm"

                    flpNestSw.AccessibleName = "SldAsm"
                    sqlQuery = "Select * FROM tblMakroKette WHERE SldAsm = 'Yes' ORDER By " & sort & " ASC;"

                    conn.Open()
                    cmd = conn.CreateCommand
                    cmd.CommandText = sqlQuery

                    r1 = cmd.ExecuteReader()
                    index = -1

                    Do While r1.Read()
                        index = index + 1
                        ReDim Preserve ArrMakroName(index)
                        ReDim Preserve ArrMakroText(index)
                        ArrMakroName(index) = r1("MakroKetteName")
                        ArrMakroText(index) = r1("MakroKetteText")

                    Loop
                    r1.Close()
                    conn.Close()
                    If Not conn Is Nothing Then
                        If conn.State = ConnectionState.Open Then
                            conn.Close()
                        End If
                    End If

                    pnlHeight = 38 * FrdHeight * (Int(index / FrdBreite) + 1)
                    lstHeight = lstHeight - (pnlHeight + 8)

                    Dim pnlBg As FlowLayoutPanel = New FlowLayoutPanel
                    flpNestSw.Controls.Add(pnlBg)
                    pnlBg.Name = "FlpBg"
                    pnlBg.Width = flpMakroWight
                    pnlBg.Height = pnlHeight
                    pnlBg.BackColor = Color.SkyBlue
                    pnlBg.AutoScroll = True
                    pnlBg.Controls.Clear()
                    pnlBg.BorderStyle = BorderStyle.FixedSingle

                    If Not index < 0 Then
                        For index = 0 To ArrMakroName.GetUpperBound(0)
                            AddNeuMakroKetteFlow(pnlBg, ArrMakroName(index), ArrMakroText(index), ButtonBreite, flpHeight, Color.White)
                        Next
                    End If

                ' One group of the rows with SldDrw 'Yes', with white buttons.
                Case "TsmSldDrw"

                    flpNestSw.AccessibleName = "SldDrw"
                    sqlQuery = "Select * FROM tblMakroKette WHERE SldDrw = 'Yes' ORDER By " & sort & " ASC;"

                    conn.Open()
                    cmd = conn.CreateCommand
                    cmd.CommandText = sqlQuery

                    index = -1
                    r1 = cmd.ExecuteReader()

                    Do While r1.Read()
                        index = index + 1
                        ReDim Preserve ArrMakroName(index)
                        ReDim Preserve ArrMakroText(index)
                        ArrMakroName(index) = r1("MakroKetteName")
                        ArrMakroText(index) = r1("MakroKetteText")

                    Loop
                    r1.Close()
                    conn.Close()
                    If Not conn Is Nothing Then
                        If conn.State = ConnectionState.Open Then
                            conn.Close()
                        End If
                    End If

                    pnlHeight = 38 * FrdHeight * (Int(index / FrdBreite) + 1)
                    lstHeight = lstHeight - (pnlHeight + 8)

                    Dim pnlZei As FlowLayoutPanel = New FlowLayoutPanel
                    flpNestSw.Controls.Add(pnlZei)
                    pnlZei.Name = "FlpZei"
                    pnlZei.Width = flpMakroWight
                    pnlZei.Height = pnlHeight
                    pnlZei.BackColor = Color.SkyBlue
                    pnlZei.AutoScroll = True
                    pnlZei.Controls.Clear()
                    pnlZei.BorderStyle = BorderStyle.FixedSingle

                    If Not index < 0 Then
                        For index = 0 To ArrMakroName.GetUpperBound(0)
                            AddNeuMakroKetteFlow(pnlZei, ArrMakroName(index), ArrMakroText(index), ButtonBreite, flpHeight, Color.White)
                        Next
                    End If

            End Select

            ' lstNestSw is pointed at a new list box on every call; the previous one was removed
            ' by the Clear above and is disposed here.
            lstMakroKette = New ListBox()
            ' Added after all groups, so the list box sits below them in the flow.
            flpNestSw.Controls.Add(lstMakroKette)
            lstMakroKette.Name = "lstNestSw"
            If lstNestSw IsNot Nothing Then lstNestSw.Dispose()
            lstNestSw = lstMakroKette
            lstMakroKette.Width = flpNestSw.Width - 32

            ' The list keeps at least 150 pixels. Once the groups use up more than that, the
            ' groups and the list together are taller than flpNestSw. Example: a height of 816
            ' gives 800, and one group of 114 leaves 800 − 122 = 678.
            If lstHeight < 150 Then
                lstHeight = 150
            End If
            lstMakroKette.Height = lstHeight
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' r and r1 are Nothing until a query runs, so only readers that were opened get closed
            ' here. The connection is closed whatever its state. If the failure comes before the
            ' list box is created, no list is added, and lstNestSw still refers to the previous
            ' list that the Clear at the top removed.
            If r IsNot Nothing Then r.Close()
            If r1 IsNot Nothing Then r1.Close()
            conn.Close()
            Me.Cursor = Cursors.Default
            MessageBox.Show("MakroKetteEin: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates one chain button of size L × H with the given background and builds its tooltip from
    ''' the chain's command entries. It then attaches the shared context menu and MouseDown handler
    ''' and adds the button to FlowPan. Adding is the last step, so a failure before it shows a
    ''' message and leaves FlowPan without this button. Name becomes the control name and is the key
    ''' for both lookups; Text is only the caption.
    ''' </summary>
    Private Sub AddNeuMakroKetteFlow(ByVal FlowPan As FlowLayoutPanel, Name As String, Text As String, L As Long, H As Long, frbBack As Color)
        Try
            Dim btn = New Button()

            btn.Name = Name
            btn.Text = Text
            btn.Font = New System.Drawing.Font("Arial", 9, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)

            btn.ForeColor = Color.Black
            btn.BackColor = frbBack
            btn.Size = New System.Drawing.Size(L, H)

            ' Each button opens its own connection, so a group of n buttons runs n queries here in
            ' addition to the one that listed them.
            Dim conn As SQLiteConnection = New SQLiteConnection(ConnString)
            Dim cmd As SQLiteCommand

            conn.Open()
            cmd = conn.CreateCommand()
            ' LIKE with Name, ÷ and % matches the entries of this chain only, whose MaccComm keys
            ' are "<chain name>÷<command>÷<id>". A % or _ inside the name acts as a wildcard. By
            ' default, SQLite LIKE ignores case for ASCII letters.
            cmd.CommandText = "SELECT * FROM tblMakroKetteCommandEnum WHERE MaccComm LIKE @MaccComm ORDER By ID;"
            cmd.Parameters.AddWithValue("@MaccComm", Name & "÷%")


            Dim ArrTipZeilen() As String
            ReDim ArrTipZeilen(0)

            ' index counts the rows read and is also the next free slot in ArrTipZeilen.
            Dim index As Integer = 0
            Try
                Dim r As SQLiteDataReader = cmd.ExecuteReader()
                Do While r.Read()
                    ReDim Preserve ArrTipZeilen(index)
                    Dim strTemp() As String
                    ' The key splits on ÷ into chain name, command and id, so element 1 is the
                    ' command that starts each tooltip line. For example, "A÷Save÷3" gives "Save
                    ' -  " followed by the Enum, EnumWert and EnumBool columns.
                    strTemp = Split(r("MaccComm"), "÷")
                    If strTemp.GetUpperBound(0) > 0 Then
                        ArrTipZeilen(index) = strTemp(1) & "  -  " & r("Enum") & "  -  " & r("EnumWert") & "  -  " & r("EnumBool")
                    Else
                        ArrTipZeilen(index) = r("Enum") & "  -  " & r("EnumWert") & "  -  " & r("EnumBool")
                    End If
                    index = index + 1
                Loop
                r.Close()
                conn.Close()
                If Not conn Is Nothing Then
                    If conn.State = ConnectionState.Open Then
                        conn.Close()
                    End If
                End If
            Catch ex As Exception
                ' A failed read is reported but not rethrown. The button is still built, with
                ' whatever lines were collected before the failure.
                conn.Close()
                MessageBox.Show("MakroKetteEin: " & ex.Message)
            End Try

            Dim strMakroTip As String
            ' The tooltip's first line is "Bereich = " followed by what WertStrAuslesen returns
            ' for table tblMakroKette, key column MakroKetteName with this Name, and column
            ' Bereich.
            strMakroTip = "Bereich = " & WertStrAuslesen(ConnString, "tblMakroKette", "MakroKetteName", Name, "-x-", "-x-", "Bereich")
            ' index counts the rows read, so 0 means no matching entries or a failed query. In
            ' that case ArrTipZeilen was never filled and the notice is appended instead of list lines.
            If index = 0 Then
                strMakroTip = strMakroTip & " " & "Keine MakroKette-Command Enumeration!!!"
            Else
                ' ArrTipZeilen was grown once per row, so its upper bound is index - 1 and every element
                ' holds a line.
                For index = 0 To ArrTipZeilen.GetUpperBound(0)
                    ' Each command entry goes on its own line below the header, in the ID order of
                    ' the query.
                    strMakroTip = strMakroTip & vbCrLf & ArrTipZeilen(index)
                Next
            End If


            ' Registered on the shared ToolTip1, whose entries MakroKetteEin clears at each
            ' rebuild.
            ToolTip1.SetToolTip(btn, strMakroTip)

            ' All buttons get the same ContextMenuMakroKette and the same NeuMakroKette_Code
            ' handler. Anything specific to a chain has to come from the button itself, such as
            ' its Name, which holds the chain name.
            btn.ContextMenuStrip = ContextMenuMakroKette
            btn.FlatStyle = FlatStyle.Flat
            btn.FlatAppearance.BorderSize = 2
            btn.FlatAppearance.BorderColor = Color.Blue
            AddHandler btn.MouseDown, AddressOf NeuMakroKette_Code
            ' Buttons are added in call order, so within a group they follow the sort of the query
            ' that listed them.
            FlowPan.Controls.Add(btn)

        Catch ex As Exception
            ' Covers failures outside the inner query, such as opening the connection or setting
            ' up the button. In that case no button is added.
            MessageBox.Show("AddNeuMakroKetteFlow: " & ex.Message)
        End Try
    End Sub
End Class

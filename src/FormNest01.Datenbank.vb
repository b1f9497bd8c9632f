' Helper routines for the form that read, update, insert and delete rows in SQLite tables. Each
' one opens its own connection from a connection string, runs one command and closes the
' connection again. Table and column names are joined into the SQL text, while most filter and
' field values are passed as parameters. The string "-x-" has two jobs: as an argument it drops a
' filter clause, and string reads return it when no row matches. Errors caught inside each Try are
' shown in a MessageBox, and the method then returns whatever its result held at that point. The
' three double-click handlers at the end cycle the text of a TextBox found inside the
' FlpMakroKette panel by the sender's name.
Imports System.Data.SQLite

Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the LesenIn column of the row whose ID equals Id. The result is "-x-" when Id is
    ''' zero or negative or when no row matches. Because the read loop overwrites the result, the
    ''' last row read wins if several rows share the ID.
    ''' </summary>
    Private Function WertStrAuslesenId(ConnStr As String, Tabele As String, Id As Long, LesenIn As String) As String
        Dim myConnection As New SQLiteConnection(ConnStr)
        myConnection.Open()
        Dim myCommand As SQLiteCommand = myConnection.CreateCommand
        myCommand.CommandText = "Select * FROM " & Tabele & " WHERE ID = " & Id & ";"
        WertStrAuslesenId = "-x-"
        ' The guard comes after the command text is built but before anything runs, so a
        ' non-positive Id never reaches the database. The connection opened above is closed before
        ' returning.
        If Id <= 0 Then
            myConnection.Close()
            Return WertStrAuslesenId
        End If
        Dim sqlReader As SQLiteDataReader
        Try
            sqlReader = myCommand.ExecuteReader()
            While sqlReader.Read()
                ' The column value is converted implicitly to String. A DBNull value fails that
                ' conversion and ends up in the Catch block, so the result stays "-x-" or keeps
                ' the previously read value.
                WertStrAuslesenId = sqlReader(LesenIn)
            End While
            sqlReader.Close()
            myConnection.Close()
            If myConnection IsNot Nothing AndAlso
               myConnection.State = ConnectionState.Open Then myConnection.Close()

        Catch ex As Exception
            If sqlReader IsNot Nothing Then sqlReader.Close()
            myConnection.Close()
            ' The first argument of MessageBox.Show is the body and the second is the caption, so
            ' the method name is shown as the text and the exception message as the window title.
            MessageBox.Show(" WertStrAuslesenId", ex.Message)
        End Try
        Return WertStrAuslesenId
    End Function
    ''' <summary>
    ''' Reads every row ordered by ID and keeps the ID of the last one, which gives the largest ID.
    ''' An empty table gives 0. Example: with IDs 3, 7 and 12 the loop ends holding 12.
    ''' </summary>
    Private Function WertIdMax(ConnStr As String, Tabele As String) As Long
        Dim myConnection As New SQLiteConnection(ConnStr)
        Dim myCommand As SQLiteCommand = myConnection.CreateCommand
        myCommand.CommandText = ""
        myConnection.Open()
        myCommand = myConnection.CreateCommand
        WertIdMax = 0
        myCommand.CommandText = "Select * FROM " & Tabele & " ORDER By ID;"
        Dim sqlReader As SQLiteDataReader
        Try
            sqlReader = myCommand.ExecuteReader()
            While sqlReader.Read()
                WertIdMax = sqlReader("ID")
            End While
            sqlReader.Close()
            myConnection.Close()
            If myConnection IsNot Nothing AndAlso
               myConnection.State = ConnectionState.Open Then myConnection.Close()

        Catch ex As Exception
            If sqlReader IsNot Nothing Then sqlReader.Close()
            myConnection.Close()
            MessageBox.Show("WertIdMax", ex.Message)
        End Try
        Return WertIdMax
    End Function
    ''' <summary>
    ''' Returns the LesenIn text of the last row matching FieldA = FieldFilterA, and also FieldB =
    ''' FieldFilterB unless FieldB is "-x-". If nothing matches, the result is "-x-".
    ''' </summary>
    Private Function WertStrAuslesen(ConnStr As String, Tabele As String, FieldA As String, FieldFilterA As String, FieldB As String, FieldFilterB As String, LesenIn As String) As String   ' nur String Werte (Text)
        Dim myConnection As New SQLiteConnection(ConnStr)
        Dim myCommand As SQLiteCommand = myConnection.CreateCommand
        myCommand.CommandText = ""
        myConnection.Open()
        myCommand = myConnection.CreateCommand
        WertStrAuslesen = "-x-"
        If FieldB = "-x-" Then
            myCommand.CommandText = "Select * FROM " & Tabele & " WHERE " & FieldA & " = @FilterA;"
        Else
            myCommand.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA & " = @FilterA And " & FieldB & " = @FilterB;"
        End If
        ' Both parameters are always added. With the single-filter statement @FilterB is simply
        ' not referenced.
        myCommand.Parameters.AddWithValue("@FilterA", FieldFilterA)
        myCommand.Parameters.AddWithValue("@FilterB", FieldFilterB)
        Dim sqlReader As SQLiteDataReader = Nothing
        Try
            sqlReader = myCommand.ExecuteReader()
            While sqlReader.Read()
                WertStrAuslesen = sqlReader(LesenIn)
            End While
            sqlReader.Close()
            myConnection.Close()
            If myConnection IsNot Nothing AndAlso
               myConnection.State = ConnectionState.Open Then myConnection.Close()

        Catch ex As Exception
            If sqlReader IsNot Nothing Then sqlReader.Close()
            myConnection.Close()
            ' The body of the message is the current return value, often "-x-", and the caption is
            ' the exception message.
            MessageBox.Show(WertStrAuslesen, ex.Message)
        End Try
        Return WertStrAuslesen
    End Function
    ''' <summary>
    ''' Updates FieldToUpdate to WertToUpdate in every row matching one or two filters, using the
    ''' same "-x-" rule for FieldB as the reads. It returns the number of changed rows from
    ''' ExecuteNonQuery, which is 0 when nothing matches or the statement fails.
    ''' </summary>
    Private Function WertUpdateStr(ConnStr As String, Tabele As String, FieldA As String, FieldFilterA As String, FieldB As String, FieldFilterB As String, FieldToUpdate As String, WertToUpdate As String) As Long   ' nur String Werte (Text)
        Dim myConnection As New SQLiteConnection(ConnStr)
        Dim myCommand As SQLiteCommand = myConnection.CreateCommand
        myCommand.CommandText = ""
        myConnection.Open()
        myCommand = myConnection.CreateCommand
        WertUpdateStr = 0
        If FieldB = "-x-" Then
            myCommand.CommandText = "UPDATE '" & Tabele & "' SET " & FieldToUpdate & " = @Value WHERE " & FieldA & " = @FilterA;"
        Else
            myCommand.CommandText = "UPDATE '" & Tabele & "' SET " & FieldToUpdate & " = @Value WHERE " & FieldA & " = @FilterA And " & FieldB & " = @FilterB;"
        End If
        myCommand.Parameters.AddWithValue("@Value", WertToUpdate)
        myCommand.Parameters.AddWithValue("@FilterA", FieldFilterA)
        myCommand.Parameters.AddWithValue("@FilterB", FieldFilterB)
        Try
            WertUpdateStr = myCommand.ExecuteNonQuery()
            myConnection.Close()
            If myConnection IsNot Nothing AndAlso
               myConnection.State = ConnectionState.Open Then myConnection.Close()

        Catch ex As Exception
            myConnection.Close()
            MessageBox.Show("WertUpdateStr", ex.Message)
        End Try
        Return WertUpdateStr
    End Function
    ''' <summary>
    ''' Works like WertStrAuslesen, but the value of the last matching row is converted to Long, and
    ''' the result is 0 when no row matches.
    ''' </summary>
    Private Function WertLongAuslesen(ConnStr As String, Tabele As String, FieldA As String, FieldFilterA As String, FieldB As String, FieldFilterB As String, LesenIn As String) As Long
        Dim myConnection As New SQLiteConnection(ConnStr)
        Dim myCommand As SQLiteCommand = myConnection.CreateCommand
        myCommand.CommandText = ""
        myConnection.Open()
        myCommand = myConnection.CreateCommand
        WertLongAuslesen = 0
        If FieldB = "-x-" Then
            myCommand.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA & " = @FilterA;"
        Else
            myCommand.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA & " = @FilterA And " & FieldB & " = @FilterB;"
        End If
        myCommand.Parameters.AddWithValue("@FilterA", FieldFilterA)
        myCommand.Parameters.AddWithValue("@FilterB", FieldFilterB)
        Dim sqlReader As SQLiteDataReader
        Try
            sqlReader = myCommand.ExecuteReader()
            While sqlReader.Read()
                ' A non-numeric or DBNull value fails the Long conversion and jumps to Catch,
                ' leaving 0 or the value from an earlier row.
                WertLongAuslesen = sqlReader(LesenIn)
            End While
            sqlReader.Close()
            myConnection.Close()
            If myConnection IsNot Nothing AndAlso
               myConnection.State = ConnectionState.Open Then myConnection.Close()

        Catch ex As Exception
            If sqlReader IsNot Nothing Then sqlReader.Close()
            myConnection.Close()
            MessageBox.Show("", ex.Message)
        End Try
        Return WertLongAuslesen
    End Function
    ''' <summary>
    ''' Unlike the other helpers, this one takes no connection string and uses the form's
    ''' ConnString.
    ''' </summary>
    Private Function WertStrAuslesenx3(Tabele As String, FieldA As String, FieldFilterA As String, FieldB As String, FieldFilterB As String, FieldC As String, FieldFilterC As String, LesenIn As String) As String   ' nur String Werte (Text)
        Dim myConnection As New SQLiteConnection(ConnString)
        Dim myCommand As SQLiteCommand = myConnection.CreateCommand
        myCommand.CommandText = ""
        myConnection.Open()
        myCommand = myConnection.CreateCommand
        WertStrAuslesenx3 = "-x-"
        ' The default statement uses three filters. FieldC = "-x-" reduces it to the FieldA and
        ' FieldB filters, and FieldB = "-x-" as well to the FieldA filter alone.
        myCommand.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA & " = @FilterA And " & FieldB & " = @FilterB And " & FieldC & " = @FilterC;"
        ' Only the two combinations tested here shorten the statement. If FieldB is "-x-" but
        ' FieldC is set, the three-filter text stays in place.
        If FieldB = "-x-" And FieldC = "-x-" Then
            myCommand.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA & " = @FilterA;"
        End If
        If FieldC = "-x-" And FieldB <> "-x-" Then
            myCommand.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA & " = @FilterA And " & FieldB & " = @FilterB;"
        End If
        myCommand.Parameters.AddWithValue("@FilterA", FieldFilterA)
        myCommand.Parameters.AddWithValue("@FilterB", FieldFilterB)
        myCommand.Parameters.AddWithValue("@FilterC", FieldFilterC)

        Dim sqlReader As SQLiteDataReader
        Try
            sqlReader = myCommand.ExecuteReader()
            While sqlReader.Read()
                WertStrAuslesenx3 = sqlReader(LesenIn)
            End While
            sqlReader.Close()
            myConnection.Close()
            If myConnection IsNot Nothing AndAlso
               myConnection.State = ConnectionState.Open Then myConnection.Close()

        Catch ex As Exception
            If sqlReader IsNot Nothing Then sqlReader.Close()
            myConnection.Close()
            MessageBox.Show(" WertStrAuslesenx3", ex.Message)
        End Try
        Return WertStrAuslesenx3
    End Function
    ''' <summary>
    ''' Deletes the rows matching up to three filters and returns the number of deleted rows. Any
    ''' failure returns 0.
    ''' </summary>
    Private Function Loeschen_aus_Tbl(ConnStr As String, Tabele As String, FieldA As String, FieldFilterA As String, FieldB As String, FieldFilterB As String, FieldC As String, FieldFilterC As String) As Integer
        Dim anz As Integer = 0
        Dim myConnection As New SQLiteConnection(ConnStr)
        myConnection.Open()
        Dim myCommand As SQLiteCommand = myConnection.CreateCommand
        myCommand.CommandText = "DELETE FROM " & Tabele & " WHERE " & FieldA & " = @FilterA And " & FieldB & " = @FilterB And " & FieldC & " =  @FilterC;"
        If FieldC = "-x-" Then
            myCommand.CommandText = "DELETE FROM " & Tabele & " WHERE " & FieldA & " = @FilterA And " & FieldB & " = @FilterB;"
        End If
        ' This check runs after the FieldC check and overrides it. So FieldB = "-x-" always leaves
        ' only the FieldA filter, whatever FieldC holds. Example: FieldB "-x-" and FieldC "Name"
        ' give DELETE ... WHERE FieldA = @FilterA.
        If FieldB = "-x-" Then
            myCommand.CommandText = "DELETE FROM " & Tabele & " WHERE " & FieldA & " = @FilterA;"

        End If
        myCommand.Parameters.AddWithValue("@FilterA", FieldFilterA)
        myCommand.Parameters.AddWithValue("@FilterB", FieldFilterB)
        myCommand.Parameters.AddWithValue("@FilterC", FieldFilterC)
        Try
            anz = myCommand.ExecuteNonQuery()
            myConnection.Close()

            If myConnection IsNot Nothing AndAlso
                   myConnection.State = ConnectionState.Open Then myConnection.Close()
        Catch ex As Exception
            myConnection.Close()
            MessageBox.Show("Loeschen_aus_Tbl: " & ex.Message)
        End Try
        Return anz
    End Function
    ''' <summary>
    ''' Deletes the rows whose strColumnName equals strToDelete and returns how many were removed.
    ''' </summary>
    Private Function DeleteFromTable(tblName As String, strColumnName As String, strToDelete As String, ConnStr As String) As Long
        Dim anz As Long = 0
        Dim myConnection As New SQLiteConnection(ConnStr)
        Try
            myConnection.Open()
            Dim myCommand As SQLiteCommand = myConnection.CreateCommand
            myCommand.CommandText = "DELETE FROM " & tblName & " WHERE " & strColumnName & " = @Value;"
            myCommand.Parameters.AddWithValue("@Value", strToDelete)
            ' Only when both the column name and the value are "-x-" is the WHERE clause dropped,
            ' and then every row of the table is deleted. If just one of them is "-x-", the
            ' filtered statement is kept, and the parameter added above goes unused.
            If strColumnName = "-x-" And strToDelete = "-x-" Then
                myCommand.CommandText = "DELETE FROM " & tblName & ";"
            End If
            anz = myCommand.ExecuteNonQuery()
            myConnection.Close()
            If myConnection IsNot Nothing AndAlso
               myConnection.State = ConnectionState.Open Then myConnection.Close()

        Catch ex As Exception
            myConnection.Close()
            MessageBox.Show("DeleteFromTable: " & ex.Message)
        End Try
        Return anz
    End Function
    ''' <summary>
    ''' The numeric id is written straight into the statement text. The return value is the number
    ''' of deleted rows, or 0 if the statement fails.
    ''' </summary>
    Private Function DeleteFromTableId(tblName As String, strColumnName As String, IdToDelete As Integer, ConnStr As String) As Long
        Dim anz As Long = 0
        Dim myConnection As New SQLiteConnection(ConnStr)
        Try
            myConnection.Open()
            Dim myCommand As SQLiteCommand = myConnection.CreateCommand
            myCommand.CommandText = "DELETE FROM " & tblName & " WHERE " & strColumnName & " = " & IdToDelete & ";"
            anz = myCommand.ExecuteNonQuery()
            myConnection.Close()
        Catch ex As Exception
            myConnection.Close()
            MessageBox.Show("DeleteFromTableId: " & ex.Message)
        End Try
        Return anz
    End Function
    ''' <summary>
    ''' Deletes the rows whose column starts with strToDelete and returns the count.
    ''' </summary>
    Private Function DeleteFromTableLike(tblName As String, strColumnName As String, strToDelete As String, ConnStr As String) As Long
        Dim anz As Long = 0
        Dim myConnection As New SQLiteConnection(ConnStr)
        Try
            myConnection.Open()
            Dim myCommand As SQLiteCommand = myConnection.CreateCommand
            myCommand.CommandText = "DELETE FROM " & tblName & " WHERE " & strColumnName & " Like @Value;"
            ' The appended "%" turns the value into a prefix pattern. Example: "Ab" becomes "Ab%"
            ' and matches "Abc". An empty strToDelete becomes "%", which matches every non-null
            ' value, and any "_" or "%" inside the value also acts as a wildcard.
            myCommand.Parameters.AddWithValue("@Value", strToDelete & "%")
            anz = myCommand.ExecuteNonQuery()
            myConnection.Close()

            If myConnection IsNot Nothing AndAlso
               myConnection.State = ConnectionState.Open Then myConnection.Close()
        Catch ex As Exception
            myConnection.Close()
            MessageBox.Show("DeleteFromTableLike: " & ex.Message)
        End Try
        Return anz
    End Function
    ''' <summary>
    ''' Inserts one row whose values come from strValueArray, taken in the table's column order. The
    ''' column list is read first through a separate connection, then the INSERT runs on a second
    ''' one.
    ''' </summary>
    Private Function InsertInTable(ConnStr As String, TableName As String, strValueArray() As String) As Long
        Dim anz As Long = 0
        Dim FieldCount As Integer = 0
        ' GetUpperBound(0) is the highest index, one less than the element count. An empty array
        ' gives -1.
        Dim FieldCountArray As Integer = strValueArray.GetUpperBound(0)  ' entspricht Array from 1 to x
        Dim sqlCommand As SQLiteCommand
        Dim sqlDataAdapter As SQLiteDataAdapter
        '=== schema for each field name and field typ ====
        Dim tables As DataTableCollection = Nothing
        Dim CreateDefaultSQL As String
        Dim CreateDefaultSQLColumns As String
        Dim CreateDefaultSQLValues As String
        Dim ValueList As New List(Of String)
        Dim sqlConnectionSchema As SQLiteConnection = Nothing
        Dim myConnection As SQLiteConnection = Nothing
        Try
            CreateDefaultSQL = "INSERT INTO " & TableName
            CreateDefaultSQLColumns = " ("
            CreateDefaultSQLValues = " VALUES( "
            sqlConnectionSchema = New SQLiteConnection(ConnStr)
            sqlConnectionSchema.Open()
            sqlCommand = sqlConnectionSchema.CreateCommand
            sqlCommand.CommandText = "SELECT * FROM " & TableName
            ' The adapter runs its own copy of the SELECT text on the schema connection. Fill
            ' loads the whole table, but only the column collection of the first DataTable is used
            ' afterwards.
            sqlDataAdapter = New SQLiteDataAdapter(sqlCommand.CommandText, sqlConnectionSchema)
            Dim SchmaDataSet As New DataSet
            sqlDataAdapter.Fill(SchmaDataSet, TableName)
            tables = SchmaDataSet.Tables
            For Each myColumn In tables(0).Columns    ' werden 2 Werte über die SQLTabelle ausgelesen
                Select Case FieldCount
                    ' The first column is skipped entirely: it gets no placeholder and no value.
                    ' Column n (n >= 1) gets placeholder @pn and array element n - 1.
                    Case 0
                    Case 1
                        CreateDefaultSQLColumns = CreateDefaultSQLColumns & myColumn.ColumnName
                        CreateDefaultSQLValues = CreateDefaultSQLValues & "@p" & FieldCount
                        ' There is no bound check here. An empty array makes this index fail,
                        ' which jumps to Catch and returns 0.
                        ValueList.Add(strValueArray(FieldCount - 1))
                    Case Else
                        CreateDefaultSQLColumns = CreateDefaultSQLColumns & "," & myColumn.ColumnName
                        CreateDefaultSQLValues = CreateDefaultSQLValues & ",@p" & FieldCount
                        ' Columns beyond the end of the array receive "-x-". Example: with 5
                        ' columns and a 2-element array (upper bound 1), columns 1 and 2 take
                        ' elements 0 and 1, while columns 3 and 4 fail 3 > 2 and 4 > 2 and get
                        ' "-x-". Array elements past the last column are ignored.
                        If FieldCount > FieldCountArray + 1 Then
                            ValueList.Add("-x-")
                        Else
                            ValueList.Add(strValueArray(FieldCount - 1))
                        End If
                End Select
                FieldCount += 1
            Next
            ' anz briefly holds the column count, including the skipped first column. It is reset
            ' before the insert runs, so on success the method returns the ExecuteNonQuery count.
            anz = FieldCount
            sqlConnectionSchema.Close()
            If sqlConnectionSchema IsNot Nothing AndAlso
               sqlConnectionSchema.State = ConnectionState.Open Then sqlConnectionSchema.Close()

            CreateDefaultSQLColumns = CreateDefaultSQLColumns & ")"
            CreateDefaultSQLValues = CreateDefaultSQLValues & ")"

            CreateDefaultSQL = CreateDefaultSQL & CreateDefaultSQLColumns & CreateDefaultSQLValues

            myConnection = New SQLiteConnection(ConnStr)

            myConnection.Open()
            Dim myCommand As SQLiteCommand = myConnection.CreateCommand
            myCommand.CommandText = CreateDefaultSQL
            For ip As Integer = 0 To ValueList.Count - 1
                ' ValueList index ip belongs to the column that got placeholder @p(ip + 1), so the
                ' names line up with the text built above. Nothing entries are sent as empty
                ' strings.
                myCommand.Parameters.AddWithValue("@p" & (ip + 1), If(ValueList(ip), ""))
            Next
            anz = 0
            anz = myCommand.ExecuteNonQuery()
            myConnection.Close()
            If myConnection IsNot Nothing Then
                If myConnection.State = ConnectionState.Open Then myConnection.Close()
                myConnection = Nothing
            End If
        Catch ex As Exception
            If sqlConnectionSchema IsNot Nothing Then sqlConnectionSchema.Close()
            If myConnection IsNot Nothing Then myConnection.Close()
            MessageBox.Show("InsertInTable " & ex.Message & vbNewLine)
        End Try
        Return anz
    End Function
    ''' <summary>
    ''' Sets one text field of the row with the given ID and returns the number of changed rows. The
    ''' result is 0 when the ID does not exist or the update fails.
    ''' </summary>
    Private Function TextUpdateId(ConnStr As String, Tabele As String, IdUpd As Long, FieldName As String, FieldText As String) As Long   ' nur String Werte (Text)
        Dim myConnection As New SQLiteConnection(ConnStr)
        Dim myCommand As SQLiteCommand = myConnection.CreateCommand
        myCommand.CommandText = ""
        myConnection.Open()
        myCommand = myConnection.CreateCommand

        '===== speichern ==============================
        TextUpdateId = 0
        myCommand.CommandText = " UPDATE " & Tabele & " SET " & FieldName & " = @Value WHERE ID = " & IdUpd & ";"
        myCommand.Parameters.AddWithValue("@Value", FieldText)
        Try
            TextUpdateId = myCommand.ExecuteNonQuery()
            myConnection.Close()
            If myConnection IsNot Nothing AndAlso
               myConnection.State = ConnectionState.Open Then myConnection.Close()

        Catch ex As Exception
            myConnection.Close()
            MessageBox.Show("TextUpdateId", ex.Message)
        End Try
        Return TextUpdateId
    End Function
    ''' <summary>
    ''' Collects the Field value of every row, optionally filtered on FieldA and FieldB and sorted
    ''' by Sort, into a string array. It returns Nothing if the query fails.
    ''' </summary>
    Private Function ArrayFillAlles(ConnStr As String, Tabele As String, Field As String, FieldA As String, FieldFilterA As String, FieldB As String, FieldFilterB As String, Sort As String) As String()
        ArrayFillAlles = Nothing
        Dim myConnection As New SQLiteConnection(ConnStr)
        Dim myCommand As SQLiteCommand = myConnection.CreateCommand
        Dim sqlReader As SQLiteDataReader
        ' The starting array already has one element holding Nothing. A query with no rows
        ' therefore returns length 1 rather than an empty array, so a length of 1 alone does not
        ' show whether a row was found.
        Dim Txt() As String = New String(0) {}
        Dim ix As Integer = 0
        myCommand.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA & " = @FilterA And " & FieldB & " = @FilterB ORDER by " & Sort & ";"
        If FieldA = "-x-" And FieldB = "-x-" Then
            myCommand.CommandText = "SELECT * FROM " & Tabele & " ORDER by " & Sort & ";"
        End If
        ' If FieldA is "-x-" but FieldB is set, neither check applies and the two-filter statement
        ' is kept.
        If FieldA <> "-x-" And FieldB = "-x-" Then
            myCommand.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA & " = @FilterA ORDER by " & Sort & ";"
        End If
        myCommand.Parameters.AddWithValue("@FilterA", FieldFilterA)
        myCommand.Parameters.AddWithValue("@FilterB", FieldFilterB)

        Try
            ' Here Open sits inside the Try, so a failure to open is also caught and shown.
            myConnection.Open()
            sqlReader = myCommand.ExecuteReader()
            While sqlReader.Read()
                ' The array grows by one element per row. ix always equals the number of rows
                ' stored so far.
                ReDim Preserve Txt(ix)
                If IsDBNull(sqlReader(Field)) Then
                    ' DBNull values become "." so the implicit conversion to String below never
                    ' sees them.
                    Txt(ix) = "."
                Else
                    Txt(ix) = sqlReader(Field)
                End If

                ix += 1
            End While
            sqlReader.Close()
            myConnection.Close()
            sqlReader = Nothing
            If myConnection.State = ConnectionState.Open Then myConnection.Close()

            ' The result is assigned only after a full successful read. Any exception leaves it as
            ' Nothing.
            ArrayFillAlles = Txt
        Catch ex As Exception
            If sqlReader IsNot Nothing Then sqlReader.Close()
            myConnection.Close()
            MessageBox.Show("ArrayFillAlles: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Double-click handler that flips "Yes" and "No" in the TextBox with the sender's name inside
    ''' FlpMakroKette. Any other text becomes "No".
    ''' </summary>
    Private Sub YesNoDblClick(sender As Object, e As EventArgs)
        Try
            Dim SchalterId As String = sender.name
            ' Find with True searches all nested controls and returns an array. Indexing (0)
            ' throws when nothing is found, and the Catch block reports it.
            Dim FlpMakroKette As FlowLayoutPanel = flpNestSw.Controls.Find("FlpMakroKette", True)(0)
            ' The sender's name is used to look up the TextBox, so the handler also works when the
            ' sender is that TextBox itself. A non-TextBox match fails the cast and is caught.
            Dim txtFeld As TextBox = FlpMakroKette.Controls.Find(SchalterId, True)(0)
            Select Case txtFeld.Text
                Case "Yes"
                    txtFeld.Text = "No"
                Case "No"
                    txtFeld.Text = "Yes"
                Case Else
                    txtFeld.Text = "No"
            End Select
        Catch ex As Exception
            MessageBox.Show("YesNoDblClick: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Cycles the text through Selected, Ansicht, Blatt, Dokument and back to Selected. Any unknown
    ''' text restarts the cycle at "Selected".
    ''' </summary>
    Private Sub SelectedBlatDokumentDblClick(sender As Object, e As EventArgs)
        Try
            Dim SchalterId As String = sender.name
            Dim FlpMakroKette As FlowLayoutPanel = flpNestSw.Controls.Find("FlpMakroKette", True)(0)
            Dim txtFeld As TextBox = FlpMakroKette.Controls.Find(SchalterId, True)(0)

            Select Case txtFeld.Text
                Case "Selected"
                    txtFeld.Text = "Ansicht"
                Case "Ansicht"
                    txtFeld.Text = "Blatt"
                Case "Blatt"
                    txtFeld.Text = "Dokument"
                Case "Dokument"
                    txtFeld.Text = "Selected"
                Case Else
                    txtFeld.Text = "Selected"
            End Select
        Catch ex As Exception
            MessageBox.Show("SelectedBlatDokumentDblClick: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Flips "True" and "False" in the same way as YesNoDblClick. Any other text, including an
    ''' empty box, becomes "False".
    ''' </summary>
    Private Sub TrueFalseDblClick(sender As Object, e As EventArgs)
        Try
            Dim SchalterId As String = sender.name
            Dim FlpMakroKette As FlowLayoutPanel = flpNestSw.Controls.Find("FlpMakroKette", True)(0)
            Dim txtFeld As TextBox = FlpMakroKette.Controls.Find(SchalterId, True)(0)

            Select Case txtFeld.Text
                Case "True"
                    txtFeld.Text = "False"
                Case "False"
                    txtFeld.Text = "True"
                Case Else
                    txtFeld.Text = "False"
            End Select
        Catch ex As Exception
            MessageBox.Show("TrueFalseDblClick: " & ex.Message)
        End Try
    End Sub

End Class

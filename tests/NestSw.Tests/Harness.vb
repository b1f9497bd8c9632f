Imports System.Data.SQLite
Imports System.IO
Imports System.Reflection

''' <summary>
''' Creates the form as the program does, in a temporary folder with a fresh NestSwData.db, calls
''' its private members by reflection and answers its modal dialogs.
''' </summary>
Public Class Harness
    Implements IDisposable

    Public ReadOnly Form As FormNest01
    Public ReadOnly Folder As String
    Private ReadOnly OldFolder As String
    ''' <summary>The texts of the dialogs that were answered, in order.</summary>
    Public ReadOnly Dialogs As New List(Of String)
    Private ReadOnly Answers As New Queue(Of DialogResult)
    Private WithEvents DialogTimer As New Timer With {.Interval = 50}

    Public Sub New(Optional Show As Boolean = True)
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        OldFolder = Environment.CurrentDirectory
        Folder = Path.Combine(Path.GetTempPath(), "NestSwTest" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NestSwData.db"), Path.Combine(Folder, "NestSwData.db"))
        Environment.CurrentDirectory = Folder
        DialogTimer.Start()
        Form = New FormNest01()
        If Show Then
            Form.Show()
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>Answers the next modal dialogs with these results; OK for any that is not queued.</summary>
    Public Sub Answer(ParamArray Results As DialogResult())
        For Each r In Results
            Answers.Enqueue(r)
        Next
    End Sub

    Private Sub DialogTimer_Tick(sender As Object, e As EventArgs) Handles DialogTimer.Tick
        For Each f As Form In Application.OpenForms
            If f IsNot Form AndAlso f.Modal AndAlso f.Visible Then
                Dim text = f.Text
                For Each c As Control In f.Controls
                    If TypeOf c IsNot Button AndAlso c.Text <> "" Then text &= ": " & c.Text
                Next
                Dialogs.Add(text & MessageText(f))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
                Exit For
            End If
        Next
    End Sub

    Private Shared Function MessageText(f As Form) As String
        Dim fld = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(fld Is Nothing, "", ": " & CStr(fld.GetValue(f)))
    End Function

    Public Function [Call](Name As String, ParamArray Args As Object()) As Object
        Dim m = GetType(FormNest01).GetMethods(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).
            First(Function(x) x.Name = Name AndAlso x.GetParameters().Length = Args.Length)
        Try
            Return m.Invoke(Form, Args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    Public Function Field(Name As String) As Object
        Return GetType(FormNest01).GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form)
    End Function

    Public Sub SetField(Name As String, Value As Object)
        GetType(FormNest01).GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Form, Value)
    End Sub

    ''' <summary>The form's status list.</summary>
    Public ReadOnly Property Status As ListBox
        Get
            Return CType(Field("lstNestSw"), ListBox)
        End Get
    End Property

    ''' <summary>Runs a query on the test's database and gives its rows.</summary>
    Public Function Rows(Sql As String) As List(Of Object())
        Dim result As New List(Of Object())
        Using conn As New SQLiteConnection("Data Source=NestSwData.db;Version=3")
            conn.Open()
            Using cmd = conn.CreateCommand()
                cmd.CommandText = Sql
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        Dim row(r.FieldCount - 1) As Object
                        r.GetValues(row)
                        result.Add(row)
                    End While
                End Using
            End Using
        End Using
        Return result
    End Function

    ''' <summary>Clicks an entry of a menu's drop-down, as the user does.</summary>
    Public Sub ClickMenu(Menu As String, Entry As String)
        Dim m = CType(Form.MainMenuStrip.Items(Menu), ToolStripMenuItem)
        Dim item = m.DropDownItems(Entry)
        Dim raise = GetType(ToolStripDropDownItem).GetMethod("OnDropDownItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance)
        raise.Invoke(m, {New ToolStripItemClickedEventArgs(item)})
        Application.DoEvents()
    End Sub

    ''' <summary>Finds a control of the form by name, at any depth.</summary>
    Public Function Find(Of T As Control)(Name As String) As T
        Return CType(Form.Controls.Find(Name, True).FirstOrDefault(), T)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        DialogTimer.Stop()
        Form.Dispose()
        Environment.CurrentDirectory = OldFolder
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class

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
        ' Under Mono, Reset and Save write settings still at their defaults as empty, so every
        ' default is assigned and saved: each test starts from the defaults, also in a new instance.
        Dim settings = CType(Field("setTing"), Global.System.Configuration.ApplicationSettingsBase)
        For Each p As Global.System.Configuration.SettingsProperty In settings.Properties
            settings(p.Name) = Convert.ChangeType(p.DefaultValue, p.PropertyType)
        Next
        settings.Save()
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

    ' ---------------------------------------------------------------- chains and commands

    ''' <summary>Hands the host stand-in to the form, where a successful connection leaves it.</summary>
    Public Sub Connect(App As SldWorks)
        SetField("swApp", App)
        SetField("SolidWorksDa", True)
    End Sub

    ''' <summary>"Makros Erstellen > Erweiterte Makros", answered Yes: the preset chains.
    ''' The program builds them once per test run; later calls take a copy of that database.</summary>
    Public Sub BuildPresets()
        If PresetDatabase Is Nothing Then
            Answer(DialogResult.Yes)
            Me.Call("ErweiterteMakrosErstellen")
            PresetDatabase = Path.Combine(Path.GetTempPath(), "NestSwPresets" & Guid.NewGuid().ToString("N") & ".db")
            File.Copy("NestSwData.db", PresetDatabase)
        Else
            File.Copy(PresetDatabase, "NestSwData.db", True)
        End If
    End Sub

    Private Shared PresetDatabase As String

    ''' <summary>The name ("MakroKette n") of the chain with this text.</summary>
    Public Function Chain(Text As String) As String
        Return CStr(Rows("SELECT MakroKetteName FROM tblMakroKette WHERE MakroKetteText = '" & Text.Replace("'", "''") & "'").Single()(0))
    End Function

    ''' <summary>A new chain for all document types, holding one command with its default options.</summary>
    Public Function NewChain(Command As String, Bereich As String) As String
        Me.Call("MakroKetteSave", 0L, "Test " & Command, "Yes", "Yes", "Yes", Bereich, "0")
        Dim name = CStr(Field("MakroKetteNamePub"))
        Me.Call("BefehlInsert", name, Command, Me.Call("FunArrEnumWert", Command, 0, "ArrEnum"),
                Me.Call("FunArrEnumWert", Command, 0, "ArrEnumWert"), Me.Call("FunArrEnumWert", Command, 0, "ArrTyp"))
        Return name
    End Function

    ''' <summary>Sets one option of every command of a chain to a value.</summary>
    Public Sub SetOption(ChainName As String, OptionName As String, Value As String)
        Using conn As New SQLiteConnection("Data Source=NestSwData.db;Version=3")
            conn.Open()
            Using cmd = conn.CreateCommand()
                cmd.CommandText = "UPDATE tblMakroKetteCommandEnum SET EnumWert = @w WHERE Enum = @e AND MaccComm LIKE @m"
                cmd.Parameters.AddWithValue("@w", Value)
                cmd.Parameters.AddWithValue("@e", OptionName)
                cmd.Parameters.AddWithValue("@m", ChainName & "÷%")
                Assert.True(cmd.ExecuteNonQuery() > 0, "no option " & OptionName)
            End Using
        End Using
    End Sub

    ''' <summary>The sub that the dispatcher calls for each command name.</summary>
    Public Shared ReadOnly Commands As New Dictionary(Of String, String) From {
        {"Anmerkungen bearbeiten", "AnmerkungBearbeiten"}, {"Tangentiale Kante", "AnsichtTangentialeKante"},
        {"Bemassung Genauigkeit", "BemassungGenauigkeit"}, {"Bemassung Text zentrieren", "BemassungTextZentrieren"},
        {"Bemassung Pfeilseite", "BemassungPfeilseiteEinstellen"}, {"Bemassung Pfeile Typ", "BemassungPfeileTyp"},
        {"Bemassung Text", "BemassungText"}, {"Bemassung Toleranz", "BemassungToleranz"},
        {"Einblenden Alles", "DisplayAllTypes"}, {"Ausblenden einblenden", "SetDisplay"},
        {"Zeichnung Struktur", "ZeichnungStruktur"}, {"Blatt Einstellung", "SheetSetup"},
        {"Stückliste mit Ansichten verbinden", "AnsichteAnStueckliste"}, {"Eigenschaften", "Eigenschaften"},
        {"Eigenschaften aus Tabelle", "EigenschaftenAusTabelle"}, {"Stückliste Einfügen", "StueckListeEin"},
        {"DokumentPath", "DokumentPath"}, {"Speichern Schliessen Öffnen", "SpeichernSchliessenOffnen"},
        {"Anzeigestatus Normteile", "AnzeigestatusNormteile"}, {"Bohrungsassistent Farbe", "BohrungsassistentFarbe"},
        {"Bohrungsassistent Farbe Löschen", "BohrungsassistentFarbeLoeschen"}, {"Zeichnung Erstellung", "ZeichnungAusModell"},
        {"SpeichernAlsNeu", "SpeichernAlsNeu"}, {"Anzeigestatus sortieren", "AnzeigestatusSort"},
        {"ExcludeFromCutList", "ExcludeFromCutListe"}, {"BlechStepSave", "BlechStepSave"}}

    ''' <summary>
    ''' Runs a chain as the dispatcher does behind the expiry check: reads the active document,
    ''' takes the chain's scope, gathers it with GetBereich for a drawing, then calls each command
    ''' (in Sort order) with the options read back by ArrayFillAlles, and lets go of the host.
    ''' </summary>
    Public Sub RunChain(ChainName As String)
        Const conn = "Data Source=NestSwData.db;Version=3"
        Me.Call("ActivatedDoc", Status)
        SetField("strBereichPub", Me.Call("WertStrAuslesen", conn, "tblMakroKette", "MakroKetteName", ChainName, "-x-", "-x-", "Bereich"))
        If CInt(Field("ActDocTyp")) = 3 Then
            SetField("IswDrawing", Field("IswModel"))
            SetField("objSelObj", Nothing)
            SetField("lngSelectedType", Nothing)
            Me.Call("GetBereich")
        End If
        For Each row In Rows("SELECT CommandName, MacCom FROM tblMakroKetteCommand WHERE MakroKetteName = '" & ChainName & "' ORDER BY Sort")
            Dim opt = Function(column As String) Me.Call("ArrayFillAlles", conn, "tblMakroKetteCommandEnum", column, "MaccComm", CStr(row(1)), "-x-", "-x-", "ID")
            Me.Call(Commands(CStr(row(0))), opt("Enum"), opt("EnumWert"), opt("EnumBool"))
        Next
        SetField("strBereichPub", Nothing)
        SetField("ArrViews", Nothing)
        SetField("strBlatt", Nothing)
        Me.Call("SolidWorksSetNothing")
    End Sub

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

' Supplies the starting text for a text box on this form, chosen from an entry name and a command
' name. The result comes from two Select Case blocks run in turn: the first looks at the entry
' name, then the second looks at the command name and can overwrite the first result. When neither
' name matches, the caller gets a general hint telling the user to pick from the list by
' double-click.
Imports System.Data.SQLite


Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Both names are checked in every call, and a command match wins. For example, "Welle" with
    ''' "Bohrungsassistent Farbe" first gives "h7", then "000.000.000", which is returned.
    ''' </summary>
    Private Function TextBoxEnumText(strEnumName As String, strBefehlName As String) As String
        ' The fallback hint is kept when neither block matches. A Nothing entry name compares as
        ' an empty string, so it matches no case and also keeps this hint.
        Dim strFormularTextEnum As String = "Nur Werte aus der Liste sind zulässig! (DoppeltClick)"
        Try
            ' Matching needs the exact whole text. Many entries return their own name, the
            ' "Anpassung" entries add "(Nummer)", and "Min Wert" and "Max Wert" both give "10".
            Select Case strEnumName
                Case "Eigenschaften Name"
                    strFormularTextEnum = "Eigenschaften Name"
                Case "Konfigurationen"
                    strFormularTextEnum = "KonfName1; KonfName2; KonfName3"
                Case "Text1"
                    strFormularTextEnum = "Text1"
                Case "Text2"
                    strFormularTextEnum = "Text2"
                Case "Text3"
                    strFormularTextEnum = "Text3"
                Case "Text4"
                    strFormularTextEnum = "Text4"
                Case "Anzeigestatus 1"
                    strFormularTextEnum = "Anzeigestatus 1"
                Case "Anzeigestatus 2"
                    strFormularTextEnum = "Anzeigestatus 2"
                Case "Anzeigestatus 3"
                    strFormularTextEnum = "Anzeigestatus 3"
                Case "Anzeigestatus Teile"
                    strFormularTextEnum = "Anzeigestatus Teile"
                Case "Anpassung A0"
                    strFormularTextEnum = "Anpassung A0 (Nummer)"
                Case "Anpassung A1"
                    strFormularTextEnum = "Anpassung A1 (Nummer)"
                Case "Anpassung A2"
                    strFormularTextEnum = "Anpassung A2 (Nummer)"
                Case "Anpassung A3"
                    strFormularTextEnum = "Anpassung A3 (Nummer)"
                Case "Anpassung A4"
                    strFormularTextEnum = "Anpassung A4 (Nummer)"
                Case "Nur Text"
                    strFormularTextEnum = "Text schreiben"
                Case "Prefix"
                    strFormularTextEnum = "Prefix schreiben"
                Case "Suffix"
                    strFormularTextEnum = "Suffix schreiben"
                Case "Text oben"
                    strFormularTextEnum = "Text oben schreiben"
                Case "Text unten"
                    strFormularTextEnum = "Text unten schreiben"
                Case "Welle"
                    strFormularTextEnum = "h7"
                Case "Bohrung"
                    strFormularTextEnum = "H7"
                Case "Pos-X"
                    strFormularTextEnum = "Pos-X"
                Case "Pos-Y"
                    strFormularTextEnum = "Pos-Y"
                Case "TableTemplate"
                    strFormularTextEnum = "TableTemplate"
                Case "AnchorX"
                    strFormularTextEnum = "AnchorX"
                Case "AnchorY"
                    strFormularTextEnum = "AnchorY"
                Case "Blatt Vorlage"
                    strFormularTextEnum = "Blatt Vorlage"
                Case "Blattname"
                    strFormularTextEnum = "Blattname"
                Case "Min Wert"
                    strFormularTextEnum = "10"
                Case "Max Wert"
                    strFormularTextEnum = "10"
                Case "Vorlage Teil"
                    strFormularTextEnum = "Hier Link zu Zeichnungsvorlage von Teilen .DRWDOT"
                Case "Vorlage Blech"
                    strFormularTextEnum = "Hier Link zu Zeichnungsvorlage von Blechteilen .DRWDOT"
                Case "Vorlage Bg ohne Bearbeitung"
                    strFormularTextEnum = "Hier Link zu Zeichnungsvorlage von Baugruppen .DRWDOT"
                Case "Vorlage Bg mit Bearbeitung"
                    strFormularTextEnum = "Hier Link zu Zeichnungsvorlage von Baugruppen mit Bearbeitung .DRWDOT"
                Case "Export Unterordner"
                    strFormularTextEnum = "Unterordner eingeben"

            End Select
        Catch ex As Exception
            ' After an error the message is shown and the current text is kept, so the command
            ' check below still runs.
            MessageBox.Show("TextBoxEnumText: " & ex.Message)
        End Try
        Try

            ' This block runs no matter what the first block found. Only "Bohrungsassistent Farbe"
            ' is handled, and any other command leaves the text unchanged.
            Select Case strBefehlName

                Case "Bohrungsassistent Farbe"
                    strFormularTextEnum = "000.000.000"


            End Select
        Catch ex As Exception
            MessageBox.Show("TextBoxEnumText: " & ex.Message)
        End Try
        ' The returned text is the command match if there is one, otherwise the entry match,
        ' otherwise the fallback hint.
        Return strFormularTextEnum
    End Function


End Class

' Builds, on each call, a fixed table of settings for one named command, then reshapes it into
' what the caller asked for. One Select Case picks the command and fills two local string arrays
' plus a three-entry flag array. After it, two loops run in a fixed order: the first rebuilds
' every parameter row, and the second keeps only the choice rows whose position equals the
' requested number. Nothing is cached between calls, so every row, including text read through
' SetTingsText, is built again each time. Every row depends on the "÷" separator, and the position
' in each choice row points to the parameter row with the same index.
Option Strict Off
Option Explicit On

Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

#Region "Enum"

    ''' <summary>
    ''' Returns one of three lists for the command named in ComName. Every row is text joined with
    ''' "÷". ArrHelp holds the parameters as "name÷default÷third field". ArrSplit holds the choices
    ''' as "parameter position÷value÷label". ArrTyp holds three Yes/No flags. strArrName picks
    ''' the list: "ArrEnum" gives the parameters, "ArrEnumWert" gives the choices whose first field
    ''' equals intEnum, and "ArrTyp" gives the flags. The result is Nothing for an unknown ComName,
    ''' for any other strArrName, or after a caught error.
    ''' </summary>
    Private Function FunArrEnumWert(ComName As String, intEnum As Integer, strArrName As String) As Array

        ' The result is set to Nothing first, so every way out that skips the three assignments at
        ' the end of the Try block returns Nothing. That covers Case Else, a caught exception and
        ' an unmatched strArrName.
        FunArrEnumWert = Nothing

        ' Everything runs inside this Try, including the SetTingsText calls in some cases and the
        ' CDbl conversion below. An exception from any row, conversion or helper call is turned
        ' into a message box and a Nothing result, so it never reaches the caller.
        Try
            ' Both arrays start with one slot, so the loops below always have a valid upper bound.
            ' Each case then resizes with ReDim Preserve to exactly its highest index. When adding
            ' a row, raise the bound with it. A write above the bound throws
            ' IndexOutOfRangeException, and a bound left too high leaves an empty slot with no
            ' usable fields, which makes the loops below throw. Either way the catch returns
            ' Nothing.
            Dim ArrHelp(0) As String
            Dim ArrSplit(0) As String

            ' Every case assigns a fresh array literal here, so a caller that changes the returned
            ' flags does not affect later calls. Nothing assigns it before the Select. Case Else
            ' leaves through Exit Try, so it is only read after a case has set it.
            Dim ArrTyp() As String
            ' i is shared by the fill loops inside the cases and by the two reshaping loops at the
            ' end. Each For header sets it again, so no value carries from one loop to the next.
            Dim i As Integer
            ' Intx is the write index for the cases filled in blocks. It is recomputed from i at
            ' the start of each block, so the Intx += 1 steps inside one block can never drift
            ' into the next.
            Dim Intx As Integer

            ' ComName has to equal a case label exactly as written, including spaces, umlauts and
            ' "ss" versus "ß". Any other text falls to Case Else and returns Nothing without a
            ' message.
            Select Case ComName
                ' This case has one parameter row and one choice row at position 0. So ArrEnum
                ' returns a single row, ArrEnumWert returns a single pair for intEnum 0, and any
                ' other intEnum returns Nothing.
                Case "Bohrungsassistent Farbe Löschen"
                    '################################################################################################################
                    ' swInputDimValOnCreate Bemasung Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"Yes", "Yes", "No"}

                    ' Variablen mit Inhalten füllen
                    ' Old Add List
                    ReDim Preserve ArrHelp(0)
                    ' This row has four fields, but the ArrEnum loop keeps only the first three.
                    ' The caller gets the name, "Nicht zu konfigurieren" and "True", and the
                    ' trailing " ." is dropped.
                    ArrHelp(0) = "Bohrungsassistent Farbe Löschen" + "÷" + "Nicht zu konfigurieren" + "÷" + "True" + "÷" + " ."
                    ReDim Preserve ArrSplit(0)
                    ' The ArrEnumWert loop removes the leading position, so this row reaches the
                    ' caller as "Nicht zu konfigurieren÷ .".
                    ArrSplit(0) = "0" + "÷" + "Nicht zu konfigurieren" + "÷" + " ."
                    '################################################################################################################
                Case "Bohrungsassistent Farbe"
                    '################################################################################################################
                    ' swInputDimValOnCreate Bemasung Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"Yes", "Yes", "No"}

                    ' Variablen mit Inhalten füllen
                    ' Old Add List
                    ReDim Preserve ArrHelp(70)

                    ' Each parameter row here has a dotted triple as its default, and ArrEnum
                    ' passes it on as text with its leading zeros. The number at the start of the
                    ' name text is part of the name only. The position a caller passes as intEnum
                    ' is the array index, 0 to 70, not that number.
                    ArrHelp(0) = "10 - Stirnsenkung Bohrung Blind" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(1) = "11 - Stirnsenkung Bohrung Blind Senke Mitte" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(2) = "12 - Stirnsenkung Bohrung Blind Senke Oben" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(3) = "13 - Stirnsenkung Bohrung Blind Senke Mitte Oben" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(4) = "14 - Stirnsenkung Bohrung Durch" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(5) = "15 - Stirnsenkung Bohrung Durch Senke Unten" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(6) = "16 - Stirnsenkung Bohrung Durch Senke Mitte" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(7) = "17 - Stirnsenkung Bohrung Durch  Senke Mitte Unten" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(8) = "18 - Stirnsenkung Bohrung Durch Senke Oben" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(9) = "19 - Stirnsenkung Bohrung Durch Senke Oben Unten" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(10) = "20 - Stirnsenkung Bohrung Durch Senke Oben Mitte" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(11) = "21 - Stirnsenkung Bohrung Durch Senke Oben Mitte  Unten" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(12) = "22 - Bohrung Blind" + "÷" + "000.175.175" + "÷" + " ."
                    ArrHelp(13) = "23 - Bohrung Blind Senke Oben" + "÷" + "000.127.255" + "÷" + " ."
                    ArrHelp(14) = "24 - Formsenkung Blind" + "÷" + "000.127.255" + "÷" + " ."
                    ' The default "-1.-1.-1" is also the value of the " Farbe Entfernen" choice
                    ' written in the loop below. A caller that looks up this default among the
                    ' choices therefore finds that row.
                    ArrHelp(15) = "25 - Bohrung Durch" + "÷" + "-1.-1.-1" + "÷" + " ."
                    ArrHelp(16) = "26 - Bohrung Senke Unten" + "÷" + "000.127.255" + "÷" + " ."
                    ArrHelp(17) = "27 - Bohrung Senke Oben" + "÷" + "000.127.255" + "÷" + " ."
                    ArrHelp(18) = "28 - Bohrung Senke Oben Unten" + "÷" + "000.127.255" + "÷" + " ."
                    ArrHelp(19) = "29 - Senkbohrung Durch" + "÷" + "000.127.255" + "÷" + " ."
                    ArrHelp(20) = "30 - Senkbohrung Senke Unten" + "÷" + "000.127.255" + "÷" + " ."
                    ArrHelp(21) = "31 - Gewindebohrung Blind" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(22) = "32 - Gewindebohrung Blind Senke Oben" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(23) = "33 - Gewindebohrung Durch" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(24) = "34 - Gewindebohrung Durch Senke Unten" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(25) = "35 - Gewindebohrung Durch Senke Oben" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(26) = "36 - Gewindebohrung Durch Senke Oben Unten" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(27) = "37 - Rohr Gewindebohrung Blind" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(28) = "38 - Rohr Gewindebohrung Blind Senke Oben" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(29) = "39 - Rohr Gewindebohrung Durch" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(30) = "40 - Rohr Gewindebohrung Durch Unten" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(31) = "41 - Rohr Gewindebohrung Durch Oben" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(32) = "42 - Rohr Gewindebohrung Durch Oben Unten" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(33) = "43 - Formsenkung Blind Ohne Vertiefung" + "÷" + "000.127.255" + "÷" + " ."
                    ArrHelp(34) = "44 - Formsenkung  Durch Ohne Vertiefung" + "÷" + "000.127.255" + "÷" + " ."
                    ArrHelp(35) = "45 - Formsenkung  Durch Ohne Vertiefung Senke Unten" + "÷" + "000.127.255" + "÷" + " ."
                    ArrHelp(36) = "46 - Gewindebohrung Blind Kosmetisch" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(37) = "47 - Gewindebohrung Kosmetisch Blind Senke Oben" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(38) = "48 - Gewindebohrung Kosmetisch Durch" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(39) = "49 - Gewindebohrung Kosmetisch Durch Senke Oben" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(40) = "50 - Gewindebohrung Kosmetisch Durch Senke Unten" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(41) = "51 - Gewindebohrung Kosmetisch Durch Senke Oben Unten" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(42) = "52 - Gewindebohrung Durch" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(43) = "53 - Gewindebohrung Durch Senke Oben" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(44) = "54 - Gewindebohrung Durch Senke Unten" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(45) = "55 - Gewindebohrung Durch Senke Oben Unten" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(46) = "56 - Gewindebohrung Blind" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(47) = "57 - Stirnsenkung Langloch Blind" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(48) = "58 - Stirnsenkung Langloch  Blind Senke Mitte" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(49) = "59 - Stirnsenkung Langloch  Blind Senke Oben" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(50) = "60 - Stirnsenkung Langloch  Blind Senke Oben Mitte" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(51) = "61 - Stirnsenkung Langloch  Durch" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(52) = "62 - Stirnsenkung Langloch  Durch Senke Unten" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(53) = "63 - Stirnsenkung Langloch  Durch Senke Mitte" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(54) = "64 - Stirnsenkung Langloch  Durch Senke Mitte Unten" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(55) = "65 - Stirnsenkung Langloch  Durch Senke Oben" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(56) = "66 - Stirnsenkung Langloch  Durch Senke Oben Unten" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(57) = "67 - Stirnsenkung Langloch  Durch Senke Oben Mitte" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(58) = "68 - Stirnsenkung Langloch  Durch Senke Oben Mitte Unten" + "÷" + "255.000.255" + "÷" + " ."
                    ArrHelp(59) = "69 - Langloch Blind" + "÷" + "000.255.000" + "÷" + " ."
                    ArrHelp(60) = "70 - Langloch Blind Senke Oben" + "÷" + "000.255.000" + "÷" + " ."
                    ArrHelp(61) = "71 - Senklangloch Blind" + "÷" + "000.255.000" + "÷" + " ."
                    ArrHelp(62) = "72 - Langloch" + "÷" + "-1.-1.-1" + "÷" + " ."
                    ArrHelp(63) = "73 - Langloch Senke Oben" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(64) = "74 - Langloch Senke Bottom" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(65) = "75 - Langloch Senke Oben Unten" + "÷" + "255.255.000" + "÷" + " ."
                    ArrHelp(66) = "76 - Formsenkung Langloch Durch" + "÷" + "000.127.255" + "÷" + " ."
                    ArrHelp(67) = "77 - Formsenkung Langloch Durch Senke Unten" + "÷" + "000.127.255" + "÷" + " ."
                    ArrHelp(68) = "78 - Formsenkung Langloch Blind ohne Vertiefung" + "÷" + "000.127.255" + "÷" + " ."
                    ArrHelp(69) = "79 - Formsenkung Langloch Blind mit Vertiefung" + "÷" + "000.127.255" + "÷" + " ."
                    ' Index 70 is the last parameter, and the loop below runs i from 0 to 70, so
                    ' each of these 71 rows gets its own block of choices. Adding a row here means
                    ' raising three numbers together: this array's bound, the loop's upper limit
                    ' and the ArrSplit bound, which needs 18 more slots per parameter.
                    ArrHelp(70) = "90 - Formsenkung Langloch Blind ohne Vertiefung Senke Unten" + "÷" + "000.127.255" + "÷" + " ."

                    '  RGB Values
                    ReDim Preserve ArrSplit(1277)
                    ' Each parameter i gets the same 18 colour choices in one block that starts at
                    ' 18*i. That is why ArrSplit was sized to 1277: 71 parameters times 18 rows is
                    ' 1278 slots, and the last block runs from 1260 to 1277. For intEnum 2 the
                    ' block is rows 36 to 53, and ArrEnumWert returns its 18 "value÷label" pairs
                    ' in the order written below.
                    For i = 0 To 70
                        ' The block width 18 must equal the number of rows written in one pass. If
                        ' a row is removed from the body but the multiplier stays 18, one slot per
                        ' block stays empty. The CDbl conversion below then throws for that slot,
                        ' and the whole call returns Nothing.
                        Intx = 18 * i
                        ' Here "0~0" is paired with the label " Farbe nicht Ändern". Elsewhere in
                        ' this function the same value is paired with " nicht aktualisieren". This
                        ' function only passes it through as text.
                        ArrSplit(Intx) = CStr(i) + "÷" + "0~0" + "÷" + " Farbe nicht Ändern"
                        Intx += 1
                        ArrSplit(Intx) = CStr(i) + "÷" + "-1.-1.-1" + "÷" + " Farbe Entfernen"
                        Intx += 1
                        ' Values are dotted triples with three digits per part. They are returned
                        ' as text, so a caller comparing against them must use the same form, for
                        ' example "095.000.000" rather than "95.0.0".
                        ArrSplit(Intx) = CStr(i) + "÷" + "175.255.175" + "÷" + " Olivegrün"
                        Intx += 1
                        ArrSplit(Intx) = CStr(i) + "÷" + "255.175.175" + "÷" + " Rosa"
                        Intx += 1
                        ArrSplit(Intx) = CStr(i) + "÷" + "095.000.000" + "÷" + " Rotbraun"
                        Intx += 1
                        ArrSplit(Intx) = CStr(i) + "÷" + "255.190.070" + "÷" + " Honiggelb"
                        Intx += 1
                        ArrSplit(Intx) = CStr(i) + "÷" + "095.095.175" + "÷" + " Blau 1"
                        Intx += 1
                        ArrSplit(Intx) = CStr(i) + "÷" + "095.000.095" + "÷" + " Lila"
                        Intx += 1
                        ArrSplit(Intx) = CStr(i) + "÷" + "000.000.255" + "÷" + " Blau"
                        Intx += 1
                        ArrSplit(Intx) = CStr(i) + "÷" + "000.000.095" + "÷" + " Dunkelblau"
                        Intx += 1
                        ArrSplit(Intx) = CStr(i) + "÷" + "255.255.000" + "÷" + " Gelb"
                        Intx += 1
                        ArrSplit(Intx) = CStr(i) + "÷" + "255.175.000" + "÷" + " Orange 1"
                        Intx += 1
                        ArrSplit(Intx) = CStr(i) + "÷" + "255.095.000" + "÷" + " Orange 2"
                        Intx += 1
                        ArrSplit(Intx) = CStr(i) + "÷" + "255.000.255" + "÷" + " Magente"
                        Intx += 1
                        ArrSplit(Intx) = CStr(i) + "÷" + "000.175.175" + "÷" + " Cyan"
                        Intx += 1
                        ArrSplit(Intx) = CStr(i) + "÷" + "000.127.255" + "÷" + " Hellblau"
                        Intx += 1
                        ArrSplit(Intx) = CStr(i) + "÷" + "255.255.255" + "÷" + " Weis"
                        Intx += 1
                        ' The last choice of each block has the value "000.000.000" and a label
                        ' naming the 0-255 range. This function gives it no special handling and
                        ' returns it as text like every other value.
                        ArrSplit(Intx) = CStr(i) + "÷" + "000.000.000" + "÷" + " Rot-Grün-Blau (0-255)"
                    Next i


                ' This case has 20 parameter rows, indexes 0 to 19. Position 0 is a filler with
                ' three identical choices. Positions 1 to 19 each get three choices from the loop
                ' below.
                Case "Anmerkungen bearbeiten"
                    '################################################################################################################
                    ' swInputDimValOnCreate Bemasung Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"No", "No", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ' Old Add List
                    ReDim Preserve ArrHelp(19)
                    ' Row 0 repeats the same text in all three fields. For intEnum 0, ArrEnumWert
                    ' returns the three identical pairs "Ohne Bedeutung÷." built from ArrSplit
                    ' rows 0 to 2.
                    ArrHelp(0) = "Ohne Bedeutung" + "÷" + "Ohne Bedeutung" + "÷" + " Ohne Bedeutung"
                    ArrHelp(1) = "swCThread" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(2) = "swDatumTag" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(3) = "swDatumTargetSym" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(4) = "swDisplayDimension" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(5) = "swGTol" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(6) = "swNote" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(7) = "swSFSymbol" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(8) = "swWeldSymbol" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(9) = "swCustomSymbol" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(10) = "swDowelSym" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(11) = "swLeader" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(12) = "swBlock" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(13) = "swCenterMarkSym" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(14) = "swTableAnnotation" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(15) = "swCenterLine" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(16) = "swDatumOrigin" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(17) = "swWeldBeadSymbol" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(18) = "swRevisionCloud" + "÷" + "Ungebundene" + "÷" + " ."
                    ArrHelp(19) = "swPMIOnly" + "÷" + "Ungebundene" + "÷" + " ."

                    ' The first resize to 8 only has to hold rows 0 to 2. The second resize, to
                    ' 59, keeps them because of Preserve and makes room for the loop. The loop
                    ' needs 19 × 3 rows at indexes 3 to 59, so together exactly 60 slots are
                    ' filled and none is left empty.
                    ReDim Preserve ArrSplit(8)
                    ArrSplit(0) = "0" + "÷" + "Ohne Bedeutung" + "÷" + "."
                    ArrSplit(1) = "0" + "÷" + "Ohne Bedeutung" + "÷" + "."
                    ArrSplit(2) = "0" + "÷" + "Ohne Bedeutung" + "÷" + "."
                    ReDim Preserve ArrSplit(59)
                    ' Row 3*i is the first of parameter i's three choices. For i = 1 the rows are
                    ' 3, 4 and 5, with values False, True and Ungebundene; for i = 19 they are 57,
                    ' 58 and 59, the last slot. The loop starts at 1 because position 0 was filled
                    ' by hand above.
                    For i = 1 To 19
                        ArrSplit(3 * i) = CStr(i) + "÷" + "False" + "÷" + " nicht löschen"
                        ArrSplit(3 * i + 1) = CStr(i) + "÷" + "True" + "÷" + " alle löschen"
                        ArrSplit(3 * i + 2) = CStr(i) + "÷" + "Ungebundene" + "÷" + " Nur ungebundene löschen"
                    Next i
                ' There are two parameters, at positions 0 and 1. Choice values are numeric
                ' strings, and the labels are enum member names stored as plain text. For intEnum
                ' 1, ArrEnumWert returns eight pairs, from "0÷swLineCONTINUOUS" to
                ' "7÷swLineDEFAULT". For intEnum 2 no row matches, so the result is Nothing.
                Case "Tangentiale Kante"
                    '################################################################################################################
                    ' swInputDimValOnCreate Bemasung Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"No", "No", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ' Old Add List
                    ReDim Preserve ArrHelp(1)
                    ' The defaults "1" and "0" each equal the value of one choice: row 1 at
                    ' position 0 and row 3 at position 1. A caller can therefore find the label of
                    ' the current default by comparing value texts.
                    ArrHelp(0) = "KantenTyp" + "÷" + "1" + "÷" + " ."
                    ArrHelp(1) = "LinieTyp" + "÷" + "0" + "÷" + " ."

                    ReDim Preserve ArrSplit(10)
                    ArrSplit(0) = "0" + "÷" + "0" + "÷" + "swTangentEdgesHidden"
                    ArrSplit(1) = "0" + "÷" + "1" + "÷" + "swTangentEdgesVisibleAndFonted"
                    ArrSplit(2) = "0" + "÷" + "2" + "÷" + "swTangentEdgesVisible"

                    ArrSplit(3) = "1" + "÷" + "0" + "÷" + "swLineCONTINUOUS"
                    ArrSplit(4) = "1" + "÷" + "1" + "÷" + "swLineHIDDEN"
                    ArrSplit(5) = "1" + "÷" + "2" + "÷" + "swLinePHANTOM"
                    ArrSplit(6) = "1" + "÷" + "3" + "÷" + "swLineCHAIN"
                    ArrSplit(7) = "1" + "÷" + "4" + "÷" + "swLineCENTER"
                    ArrSplit(8) = "1" + "÷" + "5" + "÷" + "swLineSTITCH"
                    ArrSplit(9) = "1" + "÷" + "6" + "÷" + "swLineCHAINTHICK"
                    ArrSplit(10) = "1" + "÷" + "7" + "÷" + "swLineDEFAULT"
                ' There are eight parameters, and every position from 0 to 7 has choices, but the
                ' counts differ. Positions 3 and 4 have 18 each, position 5 has four, 6 has three
                ' and 7 has two. The length of the ArrEnumWert result therefore depends strongly
                ' on intEnum.
                Case "Bemassung Toleranz"
                    '################################################################################################################
                    ' swInputDimValOnCreate Bemasung Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"No", "No", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ' Old Add List
                    ReDim Preserve ArrHelp(7)
                    ArrHelp(0) = "Toleranz Typ" + "÷" + "0" + "÷" + " ."
                    ' These "0~0" defaults equal the values of the rows that end the position 1
                    ' and 2 choice lists, rows 21 and 31.
                    ArrHelp(1) = "Bohrung" + "÷" + "0~0" + "÷" + " ."
                    ArrHelp(2) = "Welle" + "÷" + "0~0" + "÷" + " ."
                    ArrHelp(3) = "Min Wert" + "÷" + "1" + "÷" + " ."
                    ArrHelp(4) = "Max Wert" + "÷" + "1" + "÷" + " ."
                    ArrHelp(5) = "Klassifizierung" + "÷" + "0" + "÷" + " ."
                    ArrHelp(6) = "Anpassen der Anzeigeart" + "÷" + "3" + "÷" + " ."
                    ArrHelp(7) = "Klammern anzeigen" + "÷" + "False" + "÷" + " ."

                    ' The bound 76 equals the last row written, the False row at position 7. The
                    ' headings inside this block do not affect grouping; only each row's first
                    ' field decides which parameter a choice belongs to.
                    ReDim Preserve ArrSplit(76)
                    ' swTolType:   swTolType_e
                    ArrSplit(0) = "0" + "÷" + "0" + "÷" + " Keine"
                    ArrSplit(1) = "0" + "÷" + "1" + "÷" + " Grundlegend"
                    ArrSplit(2) = "0" + "÷" + "2" + "÷" + " Zweiseitig"
                    ArrSplit(3) = "0" + "÷" + "3" + "÷" + " Limit"
                    ArrSplit(4) = "0" + "÷" + "4" + "÷" + " Symmetrisch +- MaxValue"
                    ArrSplit(5) = "0" + "÷" + "5" + "÷" + " Min"
                    ArrSplit(6) = "0" + "÷" + "6" + "÷" + " Max"
                    ArrSplit(7) = "0" + "÷" + "7" + "÷" + " Passung"
                    ArrSplit(8) = "0" + "÷" + "8" + "÷" + " Passung mit Toleranz"
                    ArrSplit(9) = "0" + "÷" + "9" + "÷" + " Passung nur Toleranz"
                    ArrSplit(10) = "0" + "÷" + "10" + "÷" + " swTolBLOCK"
                    ArrSplit(11) = "0" + "÷" + "11" + "÷" + " swTolGeneral"
                    ' swTolClass: swTolClass_e
                    ArrSplit(12) = "1" + "÷" + "F6" + "÷" + " ."
                    ArrSplit(13) = "1" + "÷" + "G6" + "÷" + " ."
                    ArrSplit(14) = "1" + "÷" + "H6" + "÷" + " ."
                    ArrSplit(15) = "1" + "÷" + "F7" + "÷" + " ."
                    ArrSplit(16) = "1" + "÷" + "G7" + "÷" + " ."
                    ArrSplit(17) = "1" + "÷" + "H7" + "÷" + " ."
                    ArrSplit(18) = "1" + "÷" + "F8" + "÷" + " ."
                    ArrSplit(19) = "1" + "÷" + "G8" + "÷" + " ."
                    ArrSplit(20) = "1" + "÷" + "H8" + "÷" + " ."
                    ' This row has four fields. ArrEnumWert keeps only fields 1 and 2, so it
                    ' reaches the caller as "0~0÷ nicht aktualisieren", and the trailing " ." is
                    ' lost.
                    ArrSplit(21) = "1" + "÷" + "0~0" + "÷" + " nicht aktualisieren" + "÷" + " ."
                    ' swTolFitBasis:   swTolFitBasis_e
                    ArrSplit(22) = "2" + "÷" + "f6" + "÷" + " ."
                    ArrSplit(23) = "2" + "÷" + "g6" + "÷" + " ."
                    ArrSplit(24) = "2" + "÷" + "h6" + "÷" + " ."
                    ArrSplit(25) = "2" + "÷" + "f7" + "÷" + " ."
                    ArrSplit(26) = "2" + "÷" + "g7" + "÷" + " ."
                    ArrSplit(27) = "2" + "÷" + "h7" + "÷" + " ."
                    ArrSplit(28) = "2" + "÷" + "f8" + "÷" + " ."
                    ArrSplit(29) = "2" + "÷" + "g8" + "÷" + " ."
                    ArrSplit(30) = "2" + "÷" + "h8" + "÷" + " ."
                    ArrSplit(31) = "2" + "÷" + "0~0" + "÷" + " nicht aktualisieren" + "÷" + " ."
                    ' swTolerancePrecision: swDualToleranceEnum_e
                    ArrSplit(32) = "3" + "÷" + "0.1" + "÷" + " ."
                    ArrSplit(33) = "3" + "÷" + "0.2" + "÷" + " ."
                    ArrSplit(34) = "3" + "÷" + "0.3" + "÷" + " ."
                    ArrSplit(35) = "3" + "÷" + "0.4" + "÷" + " ."
                    ArrSplit(36) = "3" + "÷" + "0.5" + "÷" + " ."
                    ArrSplit(37) = "3" + "÷" + "0.6" + "÷" + " ."
                    ArrSplit(38) = "3" + "÷" + "0.7" + "÷" + " ."
                    ArrSplit(39) = "3" + "÷" + "0.8" + "÷" + " ."
                    ArrSplit(40) = "3" + "÷" + "1" + "÷" + " ."
                    ArrSplit(41) = "3" + "÷" + "2" + "÷" + " ."
                    ArrSplit(42) = "3" + "÷" + "3" + "÷" + " ."
                    ArrSplit(43) = "3" + "÷" + "4" + "÷" + " ."
                    ArrSplit(44) = "3" + "÷" + "5" + "÷" + " ."
                    ArrSplit(45) = "3" + "÷" + "6" + "÷" + " ."
                    ArrSplit(46) = "3" + "÷" + "7" + "÷" + " ."
                    ArrSplit(47) = "3" + "÷" + "8" + "÷" + " ."
                    ArrSplit(48) = "3" + "÷" + "9" + "÷" + " ."
                    ArrSplit(49) = "3" + "÷" + "10" + "÷" + " ."
                    ' Position 4 repeats the 18 values of position 3 exactly. The two groups are
                    ' told apart only by the first field, "3" or "4".
                    ArrSplit(50) = "4" + "÷" + "0.1" + "÷" + " ."
                    ArrSplit(51) = "4" + "÷" + "0.2" + "÷" + " ."
                    ArrSplit(52) = "4" + "÷" + "0.3" + "÷" + " ."
                    ArrSplit(53) = "4" + "÷" + "0.4" + "÷" + " ."
                    ArrSplit(54) = "4" + "÷" + "0.5" + "÷" + " ."
                    ArrSplit(55) = "4" + "÷" + "0.6" + "÷" + " ."
                    ArrSplit(56) = "4" + "÷" + "0.7" + "÷" + " ."
                    ArrSplit(57) = "4" + "÷" + "0.8" + "÷" + " ."
                    ArrSplit(58) = "4" + "÷" + "1" + "÷" + " ."
                    ArrSplit(59) = "4" + "÷" + "2" + "÷" + " ."
                    ArrSplit(60) = "4" + "÷" + "3" + "÷" + " ."
                    ArrSplit(61) = "4" + "÷" + "4" + "÷" + " ."
                    ArrSplit(62) = "4" + "÷" + "5" + "÷" + " ."
                    ArrSplit(63) = "4" + "÷" + "6" + "÷" + " ."
                    ArrSplit(64) = "4" + "÷" + "7" + "÷" + " ."
                    ArrSplit(65) = "4" + "÷" + "8" + "÷" + " ."
                    ArrSplit(66) = "4" + "÷" + "9" + "÷" + " ."
                    ArrSplit(67) = "4" + "÷" + "10" + "÷" + " ."
                    ' swTolClass: swTolClass_e
                    ArrSplit(68) = "5" + "÷" + "0" + "÷" + " Benutzerdefiniert"
                    ArrSplit(69) = "5" + "÷" + "1" + "÷" + " Spielpassung"
                    ArrSplit(70) = "5" + "÷" + "2" + "÷" + " Übergangspassung"
                    ArrSplit(71) = "5" + "÷" + "3" + "÷" + " Übermaßpassung"
                    ' swSharedTextAlignmentLinear_e
                    ArrSplit(72) = "6" + "÷" + "1" + "÷" + " Geschichtet mit Linienanzeige"
                    ArrSplit(73) = "6" + "÷" + "2" + "÷" + " Geschichtet ohne Linienanzeige"
                    ArrSplit(74) = "6" + "÷" + "3" + "÷" + " Linear"
                    ' Bool
                    ArrSplit(75) = "7" + "÷" + "True" + "÷" + " ."
                    ArrSplit(76) = "7" + "÷" + "False" + "÷" + " ."
                ' There are five parameters, and choices are grouped only by their first field.
                ' Rows 1 to 13 all start with "1" and rows 14 to 26 with "2". So intEnum 1 returns
                ' 13 pairs and intEnum 2 returns 13 pairs, in index order, whatever the headings
                ' in between say. Position 0 has a single choice, row 0.
                Case "Bemassung Text"
                    '################################################################################################################
                    ' swDimensionText Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"No", "No", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ' Old Add List
                    ReDim Preserve ArrHelp(4)
                    ArrHelp(0) = "Nur Text" + "÷" + "0~0" + "÷" + " ."
                    ArrHelp(1) = "Prefix" + "÷" + "0~0" + "÷" + " ."
                    ArrHelp(2) = "Suffix" + "÷" + "0~0" + "÷" + " ."
                    ArrHelp(3) = "Text oben" + "÷" + "0~0" + "÷" + " ."
                    ArrHelp(4) = "Text unten" + "÷" + "0~0" + "÷" + " ."

                    ' Split
                    ReDim Preserve ArrSplit(28)
                    ' This row has four fields. Only "0~0" and " nicht aktualisieren" reach the
                    ' caller, because the ArrEnumWert loop drops the fourth field.
                    ArrSplit(0) = "0" + "÷" + "0~0" + "÷" + " nicht aktualisieren" + "÷" + " ."
                    ' Nur Text
                    ArrSplit(1) = "1" + "÷" + "<MOD-BOX>" + "÷" + " ."
                    ArrSplit(2) = "1" + "÷" + "<HOLE-SINK>" + "÷" + " ."
                    ArrSplit(3) = "1" + "÷" + "<HOLE-SPOT>" + "÷" + " ."
                    ArrSplit(4) = "1" + "÷" + "<MOD-DIAM>" + "÷" + " ."
                    ArrSplit(5) = "1" + "÷" + "<MOD-DEG>" + "÷" + " ."
                    ArrSplit(6) = "1" + "÷" + "<MOD-PM>" + "÷" + " ."
                    ArrSplit(7) = "1" + "÷" + "<MOD-CL>" + "÷" + " ."
                    ' Prefix
                    ArrSplit(8) = "1" + "÷" + "<MOD-BOX>" + "÷" + " ."
                    ArrSplit(9) = "1" + "÷" + "<HOLE-SINK>" + "÷" + " ."
                    ArrSplit(10) = "1" + "÷" + "<HOLE-SPOT>" + "÷" + " ."
                    ArrSplit(11) = "1" + "÷" + "<HOLE-DEPTH>" + "÷" + " ."
                    ' "x45" and the tag are joined with no separator, so they form one value
                    ' field. ArrEnumWert returns "x45<MOD-DEG>÷ .".
                    ArrSplit(12) = "1" + "÷" + "x45" + "<MOD-DEG>" + "÷" + " ."
                    ArrSplit(13) = "1" + "÷" + "0~0" + "÷" + " nicht aktualisieren" + "÷" + " ."
                    ' Suffix
                    ArrSplit(14) = "2" + "÷" + "<MOD-BOX>" + "÷" + " ."
                    ArrSplit(15) = "2" + "÷" + "<HOLE-SINK>" + "÷" + " ."
                    ArrSplit(16) = "2" + "÷" + "<HOLE-SPOT>" + "÷" + " ."
                    ArrSplit(17) = "2" + "÷" + "<MOD-DIAM>" + "÷" + " ."
                    ArrSplit(18) = "2" + "÷" + "<MOD-DEG>" + "÷" + " ."
                    ArrSplit(19) = "2" + "÷" + "<MOD-PM>" + "÷" + " ."
                    ArrSplit(20) = "2" + "÷" + "<MOD-CL>" + "÷" + " ."
                    ' Prefix
                    ArrSplit(21) = "2" + "÷" + "<MOD-BOX>" + "÷" + " ."
                    ArrSplit(22) = "2" + "÷" + "<HOLE-SINK>" + "÷" + " ."
                    ArrSplit(23) = "2" + "÷" + "<HOLE-SPOT>" + "÷" + " ."
                    ArrSplit(24) = "2" + "÷" + "<HOLE-DEPTH>" + "÷" + " ."
                    ArrSplit(25) = "2" + "÷" + "x45" + "<MOD-DEG>" + "÷" + " ."
                    ArrSplit(26) = "2" + "÷" + "0~0" + "÷" + " nicht aktualisieren" + "÷" + " ."
                    ' Text oben
                    ArrSplit(27) = "3" + "÷" + "0~0" + "÷" + " nicht aktualisieren" + "÷" + " ."
                    ' Text unten
                    ArrSplit(28) = "4" + "÷" + "0~0" + "÷" + " nicht aktualisieren" + "÷" + " ."

                ' There are six parameters. Position 0 has six numeric choices, 0 to 5. Positions
                ' 1 to 5 each have the same three values, 5, 10 and 15, labelled " %". For intEnum
                ' 3, rows 12 to 14 give "5÷ %", "10÷ %" and "15÷ %".
                Case "Bemassung Pfeilseite"
                    '################################################################################################################
                    ' swDimensionArrowSide Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"No", "No", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ' Old Add List
                    ReDim Preserve ArrHelp(5)
                    ArrHelp(0) = "Pfeilseite" + "÷" + "5" + "÷" + " ."
                    ' The third field here is " %" instead of " .", and the ArrEnum loop passes it
                    ' through unchanged as the row's third field.
                    ArrHelp(1) = "Anpassung A0" + "÷" + "5" + "÷" + " %"
                    ArrHelp(2) = "Anpassung A1" + "÷" + "5" + "÷" + " %"
                    ArrHelp(3) = "Anpassung A2" + "÷" + "5" + "÷" + " %"
                    ArrHelp(4) = "Anpassung A3" + "÷" + "5" + "÷" + " %"
                    ArrHelp(5) = "Anpassung A4" + "÷" + "5" + "÷" + " %"
                    ' Split
                    ReDim Preserve ArrSplit(20)
                    ' Parameter 0's default "5" equals the value of row 5, the last choice at this
                    ' position.
                    ArrSplit(0) = "0" + "÷" + "0" + "÷" + " Innen - Always inside"
                    ArrSplit(1) = "0" + "÷" + "1" + "÷" + " Außen - Always outside"
                    ArrSplit(2) = "0" + "÷" + "2" + "÷" + " Innen oder Außen (Auto)"
                    ArrSplit(3) = "0" + "÷" + "3" + "÷" + " Nach Dokument"
                    ArrSplit(4) = "0" + "÷" + "4" + "÷" + " Wie es ist"
                    ArrSplit(5) = "0" + "÷" + "5" + "÷" + " An Bemassungswert und Ansichtmaßstab anpassen"
                    ArrSplit(6) = "1" + "÷" + "5" + "÷" + " %"
                    ArrSplit(7) = "1" + "÷" + "10" + "÷" + " %"
                    ArrSplit(8) = "1" + "÷" + "15" + "÷" + " %"
                    ArrSplit(9) = "2" + "÷" + "5" + "÷" + " %"
                    ArrSplit(10) = "2" + "÷" + "10" + "÷" + " %"
                    ArrSplit(11) = "2" + "÷" + "15" + "÷" + " %"
                    ArrSplit(12) = "3" + "÷" + "5" + "÷" + " %"
                    ArrSplit(13) = "3" + "÷" + "10" + "÷" + " %"
                    ArrSplit(14) = "3" + "÷" + "15" + "÷" + " %"
                    ArrSplit(15) = "4" + "÷" + "5" + "÷" + " %"
                    ArrSplit(16) = "4" + "÷" + "10" + "÷" + " %"
                    ArrSplit(17) = "4" + "÷" + "15" + "÷" + " %"
                    ArrSplit(18) = "5" + "÷" + "5" + "÷" + " %"
                    ArrSplit(19) = "5" + "÷" + "10" + "÷" + " %"
                    ArrSplit(20) = "5" + "÷" + "15" + "÷" + " %"


                ' One parameter with two choices, both at position 0. intEnum 0 returns "True÷
                ' Zentriert" and then "False÷ nicht Zentriert"; any other intEnum returns Nothing.
                Case "Bemassung Text zentrieren"
                    '################################################################################################################
                    ' swDimensionTextCentered Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"No", "No", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ' Old Add List
                    ReDim Preserve ArrHelp(0)
                    ArrHelp(0) = "Zentriert" + "÷" + "True" + "÷" + " ."

                    ' Split
                    ReDim Preserve ArrSplit(1)
                    ArrSplit(0) = "0" + "÷" + "True" + "÷" + " Zentriert"
                    ArrSplit(1) = "0" + "÷" + "False" + "÷" + " nicht Zentriert"

                ' There are three parameters. Positions 1 and 2 have the same 11 values, 0 to 10,
                ' with the same labels, and are told apart only by the first field. The "UseDoc"
                ' default "True" matches row 0, and the arrow defaults "1" match rows 3 and 14.
                Case "Bemassung Pfeile Typ"
                    '################################################################################################################
                    ' swDimensionDoc, swDimensionArrowType, swDimensionArrowSide Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"No", "No", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ' Old Add List
                    ReDim Preserve ArrHelp(2)
                    ArrHelp(0) = "UseDoc" + "÷" + "True" + "÷" + " ."
                    ArrHelp(1) = "Arrow1" + "÷" + "1" + "÷" + " ."
                    ArrHelp(2) = "Arrow2" + "÷" + "1" + "÷" + " ."

                    ' Split
                    ReDim Preserve ArrSplit(23)
                    'swDimensionDoc:   swDimensionDoc_e
                    ArrSplit(0) = "0" + "÷" + "True" + "÷" + " Dokumenteinstelung"
                    ArrSplit(1) = "0" + "÷" + "False" + "÷" + " nicht Dokumenteinstelung"
                    ' swDimensionArrowType
                    ArrSplit(2) = "1" + "÷" + "0" + "÷" + " No fill"
                    ArrSplit(3) = "1" + "÷" + "1" + "÷" + " Filled"
                    ArrSplit(4) = "1" + "÷" + "2" + "÷" + " Slash"
                    ArrSplit(5) = "1" + "÷" + "3" + "÷" + " Filled circle"
                    ArrSplit(6) = "1" + "÷" + "4" + "÷" + " No fill circle"
                    ArrSplit(7) = "1" + "÷" + "5" + "÷" + " Wide"
                    ArrSplit(8) = "1" + "÷" + "6" + "÷" + " ISO wide"
                    ArrSplit(9) = "1" + "÷" + "7" + "÷" + " GOST standard"
                    ArrSplit(10) = "1" + "÷" + "8" + "÷" + " Filled top only"
                    ArrSplit(11) = "1" + "÷" + "9" + "÷" + " Filled bottom only"
                    ArrSplit(12) = "1" + "÷" + "10" + "÷" + " None"
                    ' swDimensionArrowSide;
                    ArrSplit(13) = "2" + "÷" + "0" + "÷" + " No fill"
                    ArrSplit(14) = "2" + "÷" + "1" + "÷" + " Filled"
                    ArrSplit(15) = "2" + "÷" + "2" + "÷" + " Slash"
                    ArrSplit(16) = "2" + "÷" + "3" + "÷" + " Filled circle"
                    ArrSplit(17) = "2" + "÷" + "4" + "÷" + " No fill circle"
                    ArrSplit(18) = "2" + "÷" + "5" + "÷" + " Wide"
                    ArrSplit(19) = "2" + "÷" + "6" + "÷" + " ISO wide"
                    ArrSplit(20) = "2" + "÷" + "7" + "÷" + " GOST standard"
                    ArrSplit(21) = "2" + "÷" + "8" + "÷" + " Filled top only"
                    ArrSplit(22) = "2" + "÷" + "9" + "÷" + " Filled bottom only"
                    ArrSplit(23) = "2" + "÷" + "10" + "÷" + " None"

                ' Positions 1 to 4 each list eight precision values, 0 to 7, followed by a "0~0"
                ' row, so each returns nine pairs. The label column holds the decimal pattern; for
                ' example, value "3" is paired with label "0.001".
                Case "Bemassung Genauigkeit"
                    '################################################################################################################
                    ' swDimensionDoc, swDimensionArrowType, swDimensionArrowSide Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"No", "No", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ' Old Add List
                    ReDim Preserve ArrHelp(4)
                    ' These defaults, "False", "2", "4", "3" and "6", each equal one value among
                    ' their position's choices. A caller matching by text can mark the preselected
                    ' entry.
                    ArrHelp(0) = "UseDoc" + "÷" + "False" + "÷" + " ."
                    ArrHelp(1) = "Primary" + "÷" + "2" + "÷" + " ."
                    ArrHelp(2) = "Dual" + "÷" + "4" + "÷" + " ."
                    ArrHelp(3) = "PrimaryTol" + "÷" + "3" + "÷" + " ."
                    ArrHelp(4) = "DualTol" + "÷" + "6" + "÷" + " ."

                    ' Split
                    ReDim Preserve ArrSplit(37)
                    'swDimensionDoc:   swDimensionDoc_e
                    ArrSplit(0) = "0" + "÷" + "True" + "÷" + " Dokumenteinstelung"
                    ArrSplit(1) = "0" + "÷" + "False" + "÷" + " nicht Dokumenteinstelung"
                    ' swDimensionPrecision
                    ArrSplit(2) = "1" + "÷" + "0" + "÷" + "0"
                    ArrSplit(3) = "1" + "÷" + "1" + "÷" + "0.1"
                    ArrSplit(4) = "1" + "÷" + "2" + "÷" + "0.01"
                    ArrSplit(5) = "1" + "÷" + "3" + "÷" + "0.001"
                    ArrSplit(6) = "1" + "÷" + "4" + "÷" + "0.0001"
                    ArrSplit(7) = "1" + "÷" + "5" + "÷" + "0.00001"
                    ArrSplit(8) = "1" + "÷" + "6" + "÷" + "0.000001"
                    ArrSplit(9) = "1" + "÷" + "7" + "÷" + "0.0000001"
                    ArrSplit(10) = "1" + "÷" + "0~0" + "÷" + " nicht aktualisieren"
                    ' swDimensionDualPre
                    ArrSplit(11) = "2" + "÷" + "0" + "÷" + "0"
                    ArrSplit(12) = "2" + "÷" + "1" + "÷" + "0.1"
                    ArrSplit(13) = "2" + "÷" + "2" + "÷" + "0.01"
                    ArrSplit(14) = "2" + "÷" + "3" + "÷" + "0.001"
                    ArrSplit(15) = "2" + "÷" + "4" + "÷" + "0.0001"
                    ArrSplit(16) = "2" + "÷" + "5" + "÷" + "0.00001"
                    ArrSplit(17) = "2" + "÷" + "6" + "÷" + "0.000001"
                    ArrSplit(18) = "2" + "÷" + "7" + "÷" + "0.0000001"
                    ArrSplit(19) = "2" + "÷" + "0~0" + "÷" + " nicht aktualisieren"
                    ' swDimensionPrecisionTol
                    ArrSplit(20) = "3" + "÷" + "0" + "÷" + "0"
                    ArrSplit(21) = "3" + "÷" + "1" + "÷" + "0.1"
                    ArrSplit(22) = "3" + "÷" + "2" + "÷" + "0.01"
                    ArrSplit(23) = "3" + "÷" + "3" + "÷" + "0.001"
                    ArrSplit(24) = "3" + "÷" + "4" + "÷" + "0.0001"
                    ArrSplit(25) = "3" + "÷" + "5" + "÷" + "0.00001"
                    ArrSplit(26) = "3" + "÷" + "6" + "÷" + "0.000001"
                    ArrSplit(27) = "3" + "÷" + "7" + "÷" + "0.0000001"
                    ArrSplit(28) = "3" + "÷" + "0~0" + "÷" + " nicht aktualisieren"
                    ' swDimensionDualPreTol
                    ArrSplit(29) = "4" + "÷" + "0" + "÷" + "0"
                    ArrSplit(30) = "4" + "÷" + "1" + "÷" + "0.1"
                    ArrSplit(31) = "4" + "÷" + "2" + "÷" + "0.01"
                    ArrSplit(32) = "4" + "÷" + "3" + "÷" + "0.001"
                    ArrSplit(33) = "4" + "÷" + "4" + "÷" + "0.0001"
                    ArrSplit(34) = "4" + "÷" + "5" + "÷" + "0.00001"
                    ArrSplit(35) = "4" + "÷" + "6" + "÷" + "0.000001"
                    ArrSplit(36) = "4" + "÷" + "7" + "÷" + "0.0000001"
                    ArrSplit(37) = "4" + "÷" + "0~0" + "÷" + " nicht aktualisieren"


                ' There are three parameters with two choices each. Position 1's values are
                ' phrases, not flags, and its default "Im zuletzt verwendeten Ordner" equals the
                ' value of row 3.
                Case "SpeichernAlsNeu"
                    '################################################################################################################
                    ' swSaveAsCopyAndOpen, swSaveAsCurrentVersion, swSaveAsOptions_SilentMode Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"Yes", "Yes", "No"}

                    ' Variablen mit Inhalten füllen
                    ' Old Add List
                    ReDim Preserve ArrHelp(2)
                    ArrHelp(0) = "Zeichnung speichern" + "÷" + "True" + "÷" + " ."
                    ArrHelp(1) = "Speichern in" + "÷" + "Im zuletzt verwendeten Ordner" + "÷" + " ."
                    ArrHelp(2) = "Nur schreibgeschutzte Dokumente" + "÷" + "True" + "÷" + " ."

                    ReDim Preserve ArrSplit(5)
                    ArrSplit(0) = "0" + "÷" + "True" + "÷" + " Zeichnung speichern"
                    ArrSplit(1) = "0" + "÷" + "False" + "÷" + " Zeichnung nicht speichern"

                    ArrSplit(2) = "1" + "÷" + "In demselben Ordner" + "÷" + " ."
                    ArrSplit(3) = "1" + "÷" + "Im zuletzt verwendeten Ordner" + "÷" + " ."

                    ArrSplit(4) = "2" + "÷" + "True" + "÷" + " schreibgeschutzte Dokumente speichern"
                    ArrSplit(5) = "2" + "÷" + "False" + "÷" + " schreibgeschutzte Dokumente nicht speichern"

                ' Positions 3, 4 and 5 each offer the default text plus a "0~0" row. Position 6
                ' has the values "1", "2" and "3", and its default "1" matches row 12. Position 7
                ' offers three texts, one of them equal to the default "AnzSt".
                Case "Anzeigestatus Normteile"
                    '################################################################################################################
                    ' swSaveAsCopyAndOpen, swSaveAsCurrentVersion, swSaveAsOptions_SilentMode Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"Yes", "Yes", "No"}

                    ' Variablen mit Inhalten füllen
                    ' Old Add List
                    ReDim Preserve ArrHelp(7)
                    ArrHelp(0) = "Andere Anzeigestatus löschen" + "÷" + "True" + "÷" + " ."
                    ArrHelp(1) = "Unterbaugruppe bearbeiten" + "÷" + "False" + "÷" + " ."
                    ArrHelp(2) = "IsFastener" + "÷" + "True" + "÷" + " ."
                    ArrHelp(3) = "Anzeigestatus 1" + "÷" + "normal" + "÷" + " ."
                    ArrHelp(4) = "Anzeigestatus 2" + "÷" + "ohne normteile muster" + "÷" + " ."
                    ArrHelp(5) = "Anzeigestatus 3" + "÷" + "ohne normteile" + "÷" + " ."
                    ArrHelp(6) = "Anzeigestatus Aktiv" + "÷" + "1" + "÷" + " ."
                    ArrHelp(7) = "Anzeigestatus Teile" + "÷" + "AnzSt" + "÷" + " ."

                    ReDim Preserve ArrSplit(17)
                    ArrSplit(0) = "0" + "÷" + "True" + "÷" + "Andere Anzeigestatus löschen"
                    ArrSplit(1) = "0" + "÷" + "False" + "÷" + "Andere Anzeigestatus nicht  löschen"
                    ArrSplit(2) = "1" + "÷" + "True" + "÷" + "Unterbaugruppe bearbeiten"
                    ArrSplit(3) = "1" + "÷" + "False" + "÷" + "Unterbaugruppe nicht bearbeiten"
                    ArrSplit(4) = "2" + "÷" + "True" + "÷" + "IsFastener Teile einbeziehen"
                    ArrSplit(5) = "2" + "÷" + "False" + "÷" + "IsFastener Teile nicht einbeziehen"
                    ArrSplit(6) = "3" + "÷" + "normal" + "÷" + " Text unten schreiben um zu ändern"
                    ArrSplit(7) = "3" + "÷" + "0~0" + "÷" + " nicht aktualisieren"
                    ArrSplit(8) = "4" + "÷" + "ohne normteile muster" + "÷" + " Text unten schreiben um zu ändern"
                    ArrSplit(9) = "4" + "÷" + "0~0" + "÷" + " nicht aktualisieren"
                    ArrSplit(10) = "5" + "÷" + "ohne normteile" + "÷" + " Text unten schreiben um zu ändern"
                    ArrSplit(11) = "5" + "÷" + "0~0" + "÷" + " nicht aktualisieren"
                    ' Position 6 has one row for each of the three display states.
                    ArrSplit(12) = "6" + "÷" + "1" + "÷" + " Anzeigestatus 1 Aktiv"
                    ArrSplit(13) = "6" + "÷" + "2" + "÷" + " Anzeigestatus 2 Aktiv"
                    ArrSplit(14) = "6" + "÷" + "3" + "÷" + " Anzeigestatus 3 Aktiv"
                    ArrSplit(15) = "7" + "÷" + "0~0" + "÷" + " nicht aktualisieren"
                    ArrSplit(16) = "7" + "÷" + "AnzSt" + "÷" + " ."
                    ArrSplit(17) = "7" + "÷" + "MakroBox08" + "÷" + " ."

                ' There are seven parameters, at positions 0 to 6. From row 2 on, the separator is
                ' part of the value literal itself, so those rows still split into exactly three
                ' fields.
                Case "Anzeigestatus sortieren"
                    '################################################################################################################
                    ' swSaveAsCopyAndOpen, swSaveAsCurrentVersion, swSaveAsOptions_SilentMode Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"Yes", "Yes", "No"}

                    ' Variablen mit Inhalten füllen
                    ' Old Add List
                    ReDim Preserve ArrHelp(6)
                    ArrHelp(0) = "Alte Anzeigestatus löschen" + "÷" + "True" + "÷" + " ."
                    ArrHelp(1) = "Neuer Name" + "÷" + "Wie alter" + "÷" + " ."
                    ArrHelp(2) = "Prefix" + "÷" + "A" + "÷" + " ."
                    ArrHelp(3) = "Suffix" + "÷" + "0" + "÷" + " ."
                    ArrHelp(4) = "Anfang Index" + "÷" + "0" + "÷" + " ."
                    ArrHelp(5) = "Separator" + "÷" + "-" + "÷" + " ."
                    ArrHelp(6) = "Anzeigestatus zu aktivieren" + "÷" + "Neu erstes" + "÷" + " ."


                    ReDim Preserve ArrSplit(22)
                    ArrSplit(0) = "0" + "÷" + "True" + "÷" + "Alte Anzeigestatus löschen"
                    ArrSplit(1) = "0" + "÷" + "False" + "÷" + "Alte Anzeigestatus nicht löschen"
                    ' Split does not trim. A value read from a row like this keeps the space
                    ' before the separator, so it reaches the caller as "Wie alter " with a
                    ' trailing space. Comparisons against these values must use exactly that text.
                    ArrSplit(2) = "1" + "÷" + "Wie alter ÷" + " Wie alter (Alte Anzeigestatus werden gelöscht)"
                    ArrSplit(3) = "1" + "÷" + "Prefix Index Alter Name Sufix ÷" + " ."
                    ArrSplit(4) = "1" + "÷" + "Prefix Alter Name Sufix Index ÷" + " ."
                    ArrSplit(5) = "1" + "÷" + "Prefix Index Sufix ÷" + " ."
                    ArrSplit(6) = "1" + "÷" + "Prefix Sufix Index ÷" + " ."
                    ArrSplit(7) = "2" + "÷" + "Kein ÷" + " Kein Prefix "
                    ArrSplit(8) = "2" + "÷" + "A ÷" + " ."
                    ArrSplit(9) = "2" + "÷" + "Konf ÷" + " Konfiguration Name "
                    ArrSplit(10) = "2" + "÷" + "YYYY.MM.DD ÷" + " Datum "
                    ArrSplit(11) = "3" + "÷" + "Kein ÷" + " Kein Suffix "
                    ArrSplit(12) = "3" + "÷" + "A ÷" + "."
                    ArrSplit(13) = "3" + "÷" + "Konf ÷" + " Konfiguration Name "
                    ArrSplit(14) = "3" + "÷" + "YYYY.MM.DD ÷" + " Datum "
                    ' Values at positions 4 and 5 also carry spaces around them. For example, row
                    ' 16 yields " 0 " and row 19 yields " - ", each followed by its label.
                    ArrSplit(15) = "4" + "÷" + " Kein ÷" + " Kein Index"
                    ArrSplit(16) = "4" + "÷" + " 0 ÷" + " 0,1,2..."
                    ArrSplit(17) = "4" + "÷" + " 1 ÷" + " 1,2,3..."
                    ArrSplit(18) = "5" + "÷" + "Kein ÷" + " Kein"
                    ArrSplit(19) = "5" + "÷" + " - ÷" + " Minus"
                    ArrSplit(20) = "5" + "÷" + " . ÷" + " Punkt "
                    ArrSplit(21) = "6" + "÷" + "Neu erstes ÷" + " ."
                    ArrSplit(22) = "6" + "÷" + "Neu letztes ÷" + " ."



                ' Single placeholder row in each list. As with the other placeholder cases, only
                ' intEnum 0 finds a choice.
                Case "Zeichnung Struktur"
                    '################################################################################################################
                    ' swDrawingProperties Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"No", "No", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ReDim Preserve ArrHelp(0)
                    ArrHelp(0) = "Zeichnung Struktur" + "÷" + "Nicht zu konfigurieren" + "÷" + " ."

                    ReDim Preserve ArrSplit(0)
                    ArrSplit(0) = "0" + "÷" + "Nicht zu konfigurieren" + "÷" + " ."

                Case "ExcludeFromCutList"
                    '################################################################################################################
                    ' swDrawingProperties Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"Yes", "No", "No"}

                    ' Variablen mit Inhalten füllen
                    ReDim Preserve ArrHelp(0)
                    ' This row has four fields. ArrEnum keeps "ExcludeFromCutList", "Nicht zu
                    ' konfigurieren" and "True", and drops the final " .".
                    ArrHelp(0) = "ExcludeFromCutList" + "÷" + "Nicht zu konfigurieren" + "÷" + "True" + "÷" + " ."

                    ReDim Preserve ArrSplit(0)
                    ArrSplit(0) = "0" + "÷" + "Nicht zu konfigurieren" + "÷" + " ."

                ' There are six parameters. Position 3's default and four of its choices are built
                ' from SetTingsText, so their text is read anew on each call. If that text
                ' contained "÷", Split would yield extra fields and the value and label would
                ' shift along by one.
                Case "Blatt Einstellung"
                    '################################################################################################################
                    ' swSheetProps Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"No", "No", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ReDim Preserve ArrHelp(5)
                    ' The third field here is " nicht aktualisieren" instead of " .", and ArrEnum
                    ' passes it on as the third field.
                    ArrHelp(0) = "Blattname" + "÷" + "0~0" + "÷" + " nicht aktualisieren"
                    ArrHelp(1) = "Blatt Grosse" + "÷" + "3" + "÷" + " ."
                    ArrHelp(2) = "Vorlage Grosse" + "÷" + "3" + "÷" + " ."
                    ArrHelp(3) = "Blatt Vorlage" + "÷" + SetTingsText(setTing.VorlageA3) + "÷" + " ."
                    ArrHelp(4) = "Blattmaßstab anpassen" + "÷" + "True" + "÷" + " ."
                    ArrHelp(5) = "Ansichtmaßstab anpassen" + "÷" + "True" + "÷" + " ."

                    ReDim Preserve ArrSplit(29)
                    ArrSplit(0) = "0" + "÷" + "0~0" + "÷" + " nicht aktualisieren"
                    ' Positions 1 and 2 use the same value set, 0 to 5 plus "100", each with its
                    ' own labels. The default "3" of both parameters matches the A3 rows, 4 and
                    ' 11.
                    ArrSplit(1) = "1" + "÷" + "0" + "÷" + " Blatt A0"
                    ArrSplit(2) = "1" + "÷" + "1" + "÷" + " Blatt A1"
                    ArrSplit(3) = "1" + "÷" + "2" + "÷" + " Blatt A2"
                    ArrSplit(4) = "1" + "÷" + "3" + "÷" + " Blatt A3"
                    ArrSplit(5) = "1" + "÷" + "4" + "÷" + " Blatt A4"
                    ArrSplit(6) = "1" + "÷" + "5" + "÷" + " Blatt A4 Vertikal"
                    ArrSplit(7) = "1" + "÷" + "100" + "÷" + " nicht aktualisieren"
                    ArrSplit(8) = "2" + "÷" + "0" + "÷" + " Vorlage A0"
                    ArrSplit(9) = "2" + "÷" + "1" + "÷" + " Vorlage A1"
                    ArrSplit(10) = "2" + "÷" + "2" + "÷" + " Vorlage A2"
                    ArrSplit(11) = "2" + "÷" + "3" + "÷" + " Vorlage A3"
                    ArrSplit(12) = "2" + "÷" + "4" + "÷" + " Vorlage A4"
                    ArrSplit(13) = "2" + "÷" + "5" + "÷" + " Vorlage A4 Vertikal"
                    ArrSplit(14) = "2" + "÷" + "100" + "÷" + " nicht aktualisieren"
                    ' Six template texts plus a "0~0" row belong to position 3. The default at
                    ' ArrHelp(3) and row 18 both come from the same SetTingsText call within one
                    ' call of this function, so they hold the same text.
                    ArrSplit(15) = "3" + "÷" + SetTingsText(setTing.VorlageA0) + "÷" + " ."
                    ArrSplit(16) = "3" + "÷" + SetTingsText(setTing.VorlageA1) + "÷" + " ."
                    ArrSplit(17) = "3" + "÷" + SetTingsText(setTing.VorlageA2) + "÷" + " ."
                    ArrSplit(18) = "3" + "÷" + SetTingsText(setTing.VorlageA3) + "÷" + " ."
                    ArrSplit(19) = "3" + "÷" + SetTingsText(setTing.VorlageA4_H) + "÷" + " ."
                    ArrSplit(20) = "3" + "÷" + SetTingsText(setTing.VorlageA4_V) + "÷" + " ."
                    ArrSplit(21) = "3" + "÷" + "0~0" + "÷" + " nicht aktualisieren"

                    ' Positions 4 and 5 mix Boolean texts with the word values "Vergr" and
                    ' "Verkl". This function keeps them all as plain text, so each position
                    ' returns four choices.
                    ArrSplit(22) = "4" + "÷" + "True" + "÷" + " Automatisch vergrößern oder verkleinern"

                    ArrSplit(23) = "4" + "÷" + "False" + "÷" + " Blattmaßstab nicht anpassen"

                    ArrSplit(24) = "4" + "÷" + "Vergr" + "÷" + " Blattmaßstab  vergrößern"

                    ArrSplit(25) = "4" + "÷" + "Verkl" + "÷" + " Blattmaßstab verkleinern"

                    ArrSplit(26) = "5" + "÷" + "True" + "÷" + " Automatisch vergrößern oder verkleinern (Benutzerdefinierter Maßstab)"

                    ArrSplit(27) = "5" + "÷" + "Fals " + "÷" + " Ansichtmaßstab nicht anpassen (Benutzerdefinierter Maßstab)"

                    ArrSplit(28) = "5" + "÷" + "Vergr" + "÷" + " Ansichtmaßstab  vergrößern (Benutzerdefinierter Maßstab)"

                    ArrSplit(29) = "5" + "÷" + "Verkl" + "÷" + " Ansichtmaßstab verkleinern (Benutzerdefinierter Maßstab)"

                ' There are 27 parameter rows, each with three choices written in blocks that
                ' start at 3*i. 27 × 3 is 81 slots, which matches the bound 80. For intEnum 10 the
                ' block is rows 30 to 32: "0~0÷ nicht aktualisieren", "True÷ einblenden" and
                ' "False÷ ausblenden".
                Case "Ausblenden einblenden"
                    '################################################################################################################
                    ' swShowHide Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"Yes", "Yes", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ReDim Preserve ArrHelp(26)
                    ' In this case the third field of each parameter row is a number rather than "
                    ' .". ArrEnum keeps it unchanged as the row's third field.
                    ArrHelp(0) = "Komponentenbeschriftungen" + "÷" + "False" + "÷" + "575"
                    ArrHelp(1) = "Beschriftungen oberster Ebene" + "÷" + "False" + "÷" + "197"
                    ArrHelp(2) = "Achsen" + "÷" + "False" + "÷" + "4"
                    ArrHelp(3) = "Temporäre Achsen" + "÷" + "False" + "÷" + "7"
                    ArrHelp(4) = "Kameras" + "÷" + "False" + "÷" + "314"
                    ArrHelp(5) = "Massenmittelpunkt" + "÷" + "False" + "÷" + "529"
                    ArrHelp(6) = "Begranzungsrahmen" + "÷" + "False" + "÷" + "684"
                    ArrHelp(7) = "Koordinatensysteme" + "÷" + "False" + "÷" + "13"
                    ArrHelp(8) = "Bezugselemente-Referenzrahmen" + "÷" + "False" + "÷" + "618"
                    ArrHelp(9) = "Kurven" + "÷" + "False" + "÷" + "195"
                    ArrHelp(10) = "Bemassungsnamen" + "÷" + "False" + "÷" + "76"
                    ArrHelp(11) = "Beleuchtung" + "÷" + "False" + "÷" + "313"
                    ArrHelp(12) = "Ursprünge" + "÷" + "False" + "÷" + "6"
                    ArrHelp(13) = "Ebene" + "÷" + "False" + "÷" + "5"
                    ArrHelp(14) = "Aktivierte Schnittebenen" + "÷" + "False" + "÷" + "374"
                    ArrHelp(15) = "Punkte" + "÷" + "False" + "÷" + "219"
                    ArrHelp(16) = "Leitungsführungspunkte" + "÷" + "False" + "÷" + "19"
                    ArrHelp(17) = "Skizzen" + "÷" + "True" + "÷" + "196"
                    ArrHelp(18) = "Skizzenbemaßungen" + "÷" + "True" + "÷" + "616"
                    ArrHelp(19) = "Sketch Planes" + "÷" + "False" + "÷" + "664"
                    ArrHelp(20) = "Skizzenbeziehungen" + "÷" + "True" + "÷" + "229"
                    ArrHelp(21) = "Schweißnaht" + "÷" + "False" + "÷" + "665"
                    ArrHelp(22) = "Schweißnaht" + "÷" + "False" + "÷" + "665"
                    ArrHelp(23) = "Fehler bei Beschriftungsverknüpfung" + "÷" + "False" + "÷" + "347"
                    ArrHelp(24) = "Verknüpfungsvariablen Beschriftung" + "÷" + "False" + "÷" + "348"
                    ArrHelp(25) = "Markierungen" + "÷" + "False" + "÷" + "662"
                    ArrHelp(26) = "Grid" + "÷" + "False" + "÷" + "57"

                    ReDim Preserve ArrSplit(80)
                    ' The loop limit 26 must equal ArrHelp's highest index. Otherwise some
                    ' parameters get no choices, or the write at 3*i runs past the bound 80 and
                    ' throws.
                    For i = 0 To 26
                        ' Intx restarts at 3*i for each parameter, so the block width 3 must equal
                        ' the number of rows written per pass, or the blocks overlap or leave
                        ' gaps.
                        Intx = 3 * i
                        ArrSplit(Intx) = CStr(i) + "÷" + "0~0" + "÷" + " nicht aktualisieren"
                        Intx += 1
                        ArrSplit(Intx) = CStr(i) + "÷" + "True" + "÷" + " einblenden"
                        Intx += 1
                        ArrSplit(Intx) = CStr(i) + "÷" + "False" + "÷" + " ausblenden"
                    Next i

                ' One parameter with two choices at position 0. The default "True" matches row 0.
                Case "Einblenden Alles"
                    '################################################################################################################
                    ' swShowHide Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"Yes", "Yes", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ReDim Preserve ArrHelp(0)
                    ArrHelp(0) = "Einblenden Alles" + "÷" + "True" + "÷" + " ."

                    ReDim Preserve ArrSplit(1)
                    ArrSplit(0) = "0" + "÷" + "True" + "÷" + " Einblenden Alles"
                    ArrSplit(1) = "0" + "÷" + "False" + "÷" + " Ausblenden Alles"

                ' There are 16 parameters, and every position from 0 to 15 has at least one
                ' choice. Positions 6, 8, 10, 12 and 14 have only a "0~0" row. Positions 9, 11, 13
                ' and 15 list field names: eight at position 9 and six at each of the others.
                Case "Eigenschaften"
                    '################################################################################################################
                    ' swLink_EigenschaftenAktualisieren Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"Yes", "Yes", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ReDim Preserve ArrHelp(15)
                    ArrHelp(0) = "Konfiguration-Alle" + "÷" + "True" + "÷" + " ."
                    ArrHelp(1) = "Konfiguration-abgeleitete" + "÷" + "False" + "÷" + " ."
                    ArrHelp(2) = "Konfiguration-Benutzerdefiniert" + "÷" + "False" + "÷" + " ."
                    ArrHelp(3) = "Konfiguration-Standard" + "÷" + "False" + "÷" + " ."
                    ArrHelp(4) = "Abgeleitete-StandardSM-FLAT-PATTERN" + "÷" + "False" + "÷" + " ."
                    ArrHelp(5) = "Konfigurationen" + "÷" + "0~0" + "÷" + " ."
                    ArrHelp(6) = "Eigenschaften Name" + "÷" + "GrundMakro" + "÷" + " ."
                    ' The default "30" equals the value of row 16 at position 7, whose label is "
                    ' Text".
                    ArrHelp(7) = "DataTyp" + "÷" + "30" + "÷" + " ."
                    ArrHelp(8) = "Text1" + "÷" + "   Material: " + "÷" + " ."
                    ArrHelp(9) = "Wert1" + "÷" + "SW-Material@" + "÷" + " ."
                    ArrHelp(10) = "Text2" + "÷" + "---" + "÷" + " ."
                    ArrHelp(11) = "Wert2" + "÷" + "0~0" + "÷" + " ."
                    ArrHelp(12) = "Text3" + "÷" + "Gewicht: " + "÷" + " ."
                    ArrHelp(13) = "Wert3" + "÷" + "SW-Mass@" + "÷" + " ."
                    ArrHelp(14) = "Text4" + "÷" + "0~0" + "÷" + " ."
                    ArrHelp(15) = "Wert4" + "÷" + "0~0" + "÷" + " ."

                    ReDim Preserve ArrSplit(48)
                    ' At positions 0 to 4 both rows carry the same label. The value field is the
                    ' only thing that tells the True choice from the False one in the returned
                    ' pairs.
                    ArrSplit(0) = "0" + "÷" + "True" + "÷" + " Alle"
                    ArrSplit(1) = "0" + "÷" + "False" + "÷" + " Alle"
                    ArrSplit(2) = "1" + "÷" + "True" + "÷" + " Alle - abgeleitete"
                    ArrSplit(3) = "1" + "÷" + "False" + "÷" + " Alle - abgeleitete"
                    ArrSplit(4) = "2" + "÷" + "True" + "÷" + " Benutzerdefinierte"
                    ArrSplit(5) = "2" + "÷" + "False" + "÷" + " Benutzerdefiniert"
                    ArrSplit(6) = "3" + "÷" + "True" + "÷" + " Standard"
                    ArrSplit(7) = "3" + "÷" + "False" + "÷" + " Standard"
                    ArrSplit(8) = "4" + "÷" + "True" + "÷" + " StandardSM-FLAT - PATTERN (Blechteile)"
                    ArrSplit(9) = "4" + "÷" + "False" + "÷" + " StandardSM-FLAT - PATTERN (Blechteile)"
                    ArrSplit(10) = "5" + "÷" + "0~0" + "÷" + " nicht aktualisieren oder unten schreiben"
                    ArrSplit(11) = "5" + "÷" + "AktKonf" + "÷" + " Nur aktive Konfiguration"
                    ArrSplit(12) = "6" + "÷" + "0~0" + "÷" + " nicht aktualisieren oder unten schreiben"
                    ArrSplit(13) = "7" + "÷" + "64" + "÷" + " Datum"
                    ArrSplit(14) = "7" + "÷" + "5" + "÷" + " Nummer doppelt"
                    ArrSplit(15) = "7" + "÷" + "3" + "÷" + " Nummer"
                    ArrSplit(16) = "7" + "÷" + "30" + "÷" + " Text"
                    ArrSplit(17) = "7" + "÷" + "0" + "÷" + " nicht definiert"
                    ArrSplit(18) = "7" + "÷" + "11" + "÷" + " YesOrNo"
                    ArrSplit(19) = "8" + "÷" + "0~0" + "÷" + " Text-1 nicht aktualisieren oder unten schreiben"
                    ArrSplit(20) = "9" + "÷" + "0~0" + "÷" + " nicht eingeben"
                    ArrSplit(21) = "9" + "÷" + "ActDocName" + "÷" + " Dokumentname"
                    ArrSplit(22) = "9" + "÷" + "Dicke" + "÷" + " nur Blechteile"
                    ArrSplit(23) = "9" + "÷" + "SW-Density@" + "÷" + " ."
                    ArrSplit(24) = "9" + "÷" + "SW-Mass@" + "÷" + " ."
                    ArrSplit(25) = "9" + "÷" + "SW-Material@" + "÷" + " ."
                    ArrSplit(26) = "9" + "÷" + "SW-SurfaceArea@" + "÷" + " ."
                    ArrSplit(27) = "9" + "÷" + "SW-Volume@" + "÷" + " ."
                    ' Positions from 10 up have two digits. CDbl("10") gives 10, so intEnum 10
                    ' matches this row; the comparison is numeric, not a text comparison.
                    ArrSplit(28) = "10" + "÷" + "0~0" + "÷" + " nicht aktualisieren oder unten schreiben"
                    ArrSplit(29) = "11" + "÷" + "0~0" + "÷" + " nicht eingeben"
                    ArrSplit(30) = "11" + "÷" + "Dicke" + "÷" + " ."
                    ArrSplit(31) = "11" + "÷" + "SW-Density@" + "÷" + " ."
                    ArrSplit(32) = "11" + "÷" + "SW-Mass@" + "÷" + " ."
                    ArrSplit(33) = "11" + "÷" + "SW-Material@" + "÷" + " ."
                    ArrSplit(34) = "11" + "÷" + "SW-SurfaceArea@" + "÷" + " ."
                    ArrSplit(35) = "12" + "÷" + "0~0" + "÷" + " nicht aktualisieren oder unten schreiben"
                    ArrSplit(36) = "13" + "÷" + "0~0" + "÷" + " nicht eingeben"
                    ArrSplit(37) = "13" + "÷" + "Dicke" + "÷" + " ."
                    ArrSplit(38) = "13" + "÷" + "SW-Density@" + "÷" + " ."
                    ArrSplit(39) = "13" + "÷" + "SW-Mass@" + "÷" + " ."
                    ArrSplit(40) = "13" + "÷" + "SW-Material@" + "÷" + " ."
                    ArrSplit(41) = "13" + "÷" + "SW-SurfaceArea@" + "÷" + " ."
                    ArrSplit(42) = "14" + "÷" + "0~0" + "÷" + " nicht aktualisieren oder unten schreiben"
                    ArrSplit(43) = "15" + "÷" + "0~0" + "÷" + " nicht eingeben"
                    ArrSplit(44) = "15" + "÷" + "Dicke" + "÷" + " ."
                    ArrSplit(45) = "15" + "÷" + "SW-Density@" + "÷" + " ."
                    ArrSplit(46) = "15" + "÷" + "SW-Mass@" + "÷" + " ."
                    ArrSplit(47) = "15" + "÷" + "SW-Material@" + "÷" + " ."
                    ArrSplit(48) = "15" + "÷" + "SW-SurfaceArea@" + "÷" + " ."

                ' There are nine parameters. Positions 0 to 5 repeat the rows of "Eigenschaften".
                ' Positions 7 and 8 have four-field choice rows, and the trailing " ." is dropped
                ' in the ArrEnumWert output.
                Case "Eigenschaften aus Tabelle"
                    '################################################################################################################
                    ' swLink_EigenschaftenAktualisieren Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"Yes", "Yes", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ReDim Preserve ArrHelp(8)
                    ArrHelp(0) = "Konfiguration-Alle" + "÷" + "True" + "÷" + " ."
                    ArrHelp(1) = "Konfiguration-abgeleitete" + "÷" + "False" + "÷" + " ."
                    ArrHelp(2) = "Konfiguration-Benutzerdefiniert" + "÷" + "False" + "÷" + " ."
                    ArrHelp(3) = "Konfiguration-Standard" + "÷" + "False" + "÷" + " ."
                    ArrHelp(4) = "Abgeleitete-StandardSM-FLAT-PATTERN" + "÷" + "False" + "÷" + " ."
                    ArrHelp(5) = "Konfigurationen" + "÷" + "0~0" + "÷" + " ."
                    ArrHelp(6) = "Tabellenname" + "÷" + "Tabelle A" + "÷" + " ."
                    ArrHelp(7) = "Werte überschreiben" + "÷" + "True" + "÷" + " ."
                    ArrHelp(8) = "Andere Eigenschaften löschen" + "÷" + "True" + "÷" + " ."

                    ' The bound 18 equals the last row written, and positions 0 to 8 all have
                    ' choices. Position 6 offers three table names, and the default "Tabelle A"
                    ' matches row 12.
                    ReDim Preserve ArrSplit(18)
                    ArrSplit(0) = "0" + "÷" + "True" + "÷" + " Alle"
                    ArrSplit(1) = "0" + "÷" + "False" + "÷" + " Alle"
                    ArrSplit(2) = "1" + "÷" + "True" + "÷" + " Alle - abgeleitete"
                    ArrSplit(3) = "1" + "÷" + "False" + "÷" + " Alle - abgeleitete"
                    ArrSplit(4) = "2" + "÷" + "True" + "÷" + " Benutzerdefinierte"
                    ArrSplit(5) = "2" + "÷" + "False" + "÷" + " Benutzerdefiniert"
                    ArrSplit(6) = "3" + "÷" + "True" + "÷" + " Standard"
                    ArrSplit(7) = "3" + "÷" + "False" + "÷" + " Standard"
                    ArrSplit(8) = "4" + "÷" + "True" + "÷" + " StandardSM-FLAT - PATTERN (Blechteile)"
                    ArrSplit(9) = "4" + "÷" + "False" + "÷" + " StandardSM-FLAT - PATTERN (Blechteile)"
                    ArrSplit(10) = "5" + "÷" + "0~0" + "÷" + " nicht aktualisieren oder unten schreiben"
                    ArrSplit(11) = "5" + "÷" + "AktKonf" + "÷" + " Nur aktive Konfiguration"
                    ArrSplit(12) = "6" + "÷" + "Tabelle A" + "÷" + " ."
                    ArrSplit(13) = "6" + "÷" + "Tabelle B" + "÷" + " ."
                    ArrSplit(14) = "6" + "÷" + "Tabelle C" + "÷" + " ."
                    ArrSplit(15) = "7" + "÷" + "True" + "÷" + " Vorhandene Eigenschaften überschreiben" + "÷" + " ."
                    ArrSplit(16) = "7" + "÷" + "False" + "÷" + " Vorhandene Eigenschaften nicht überschreiben" + "÷" + " ."
                    ArrSplit(17) = "8" + "÷" + "True" + "÷" + " Andere Eigenschaften löschen" + "÷" + " ."
                    ArrSplit(18) = "8" + "÷" + "False" + "÷" + " Andere Eigenschaften nicht löschen" + "÷" + " ."

                ' One parameter with default "0" and a single choice, value "100" at position 0.
                ' intEnum 0 returns that one pair.
                Case "SetUserPreferenceInteger"
                    '################################################################################################################
                    ' swSetUserPreferenceInteger Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"Yes", "Yes", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ReDim Preserve ArrHelp(0)
                    ArrHelp(0) = "swLineFontTangentEdgesStyle" + "÷" + "0" + "÷" + " ."

                    ReDim Preserve ArrSplit(0)
                    ArrSplit(0) = "0" + "÷" + "100" + "÷" + " Set 100"

                Case "Komponente der Baugruppe speichern"
                    '################################################################################################################
                    ' swLaden Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"No", "Yes", "No"}

                    ' Variablen mit Inhalten füllen
                    ReDim Preserve ArrHelp(0)
                    ' One parameter at position 0 with a two-row choice list. ArrTyp is set before
                    ' the rows, just as in every other case.
                    ArrHelp(0) = "Ordner aktualisieren" + "÷" + "True" + "÷" + " ."

                    ReDim Preserve ArrSplit(1)
                    ArrSplit(0) = "0" + "÷" + "True " + "÷" + " Ordner aktualisieren"
                    ArrSplit(1) = "0" + "÷" + "False " + "÷" + "  Ordner nicht aktualisieren"

                Case "GewindeSpeichern"
                    '################################################################################################################
                    ' swThreadFiles Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"Yes", "No", "No"}

                    ' Variablen mit Inhalten füllen
                    ReDim Preserve ArrHelp(1)
                    ' Two parameters, at positions 0 and 1, each with two choices in the rows
                    ' below.
                    ArrHelp(0) = "STEP 3D" + "÷" + "True" + "÷" + " ."
                    ArrHelp(1) = "PDF 2D" + "÷" + "True" + "÷" + " ."

                    ReDim Preserve ArrSplit(3)
                    ArrSplit(0) = "0" + "÷" + "True " + "÷" + " STEP speichern"
                    ArrSplit(1) = "0" + "÷" + "False " + "÷" + " STEP nicht  speichern"
                    ArrSplit(2) = "1" + "÷" + "True " + "÷" + " PDF 2D speichern"
                    ArrSplit(3) = "1" + "÷" + "False " + "÷" + " PDF 2D nicht  speichern"

                Case "Modelldokumentart"
                    '################################################################################################################
                    ' swDocumentVisible Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"Yes", "Yes", "No"}

                    ' Variablen mit Inhalten füllen
                    ReDim Preserve ArrHelp(1)
                    ' Both parameters default to "-x-", and each has exactly one choice with that
                    ' same value, at positions 0 and 1.
                    ArrHelp(0) = "Eigenschaften -x-" + "÷" + "-x-" + "÷" + " ."
                    ArrHelp(1) = "Eigenschaften Blechdicke" + "÷" + "-x-" + "÷" + " ."

                    ReDim Preserve ArrSplit(1)
                    ArrSplit(0) = "0" + "÷" + "-x-" + "÷" + " ."
                    ArrSplit(1) = "1" + "÷" + "-x-" + "÷" + " ."

                Case "Stückliste mit Ansichten verbinden"
                    '################################################################################################################
                    ' swBOMSetAsTemplate Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"No", "No", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ReDim Preserve ArrHelp(0)
                    ' Single placeholder row in each list. Only intEnum 0 returns a pair.
                    ArrHelp(0) = "Stückliste mit Ansichten verbinden" + "÷" + "Nicht zu konfigurieren" + "÷" + " ."

                    ReDim Preserve ArrSplit(0)
                    ArrSplit(0) = "0" + "÷" + "Nicht zu konfigurieren" + "÷" + " ."

                ' There are 17 parameters, at positions 0 to 16. The TableTemplate default and the
                ' three position 6 choices are built from SetTingsText on each call.
                Case "Stückliste Einfügen"
                    '################################################################################################################
                    ' Stückliste Einfügen Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"No", "No", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ReDim Preserve ArrHelp(16)
                    ArrHelp(0) = "Ankerpunkt verwenden" + "÷" + "True" + "÷" + " ."
                    ' The Pos-X default "0" matches row 2. Its choices are multipliers written as
                    ' text, from 0 to 1.1, and this function does not convert them.
                    ArrHelp(1) = "Pos-X" + "÷" + "0" + "÷" + " ."
                    ArrHelp(2) = "Pos-Y" + "÷" + "0" + "÷" + " ."
                    ArrHelp(3) = "AnchorType" + "÷" + "2" + "÷" + " ."
                    ArrHelp(4) = "Stückliste Type" + "÷" + "2" + "÷" + " ."
                    ArrHelp(5) = "Configuration" + "÷" + "Ansicht" + "÷" + " ."
                    ArrHelp(6) = "TableTemplate" + "÷" + SetTingsText(setTing.StListeA) + "÷" + " ."
                    ArrHelp(7) = "Hidden" + "÷" + "False" + "÷" + " ."
                    ArrHelp(8) = "Nummerierung" + "÷" + "1" + "÷" + " ."
                    ArrHelp(9) = "Detaillierte Schnittliste" + "÷" + "False" + "÷" + " ."
                    ArrHelp(10) = "Baugruppenanordnung folgen" + "÷" + "True" + "÷" + " ."
                    ArrHelp(11) = "Als eine Positionsnummer anzeigen" + "÷" + "True" + "÷" + " ."
                    ArrHelp(12) = "Vorhandene Stückliste löschen" + "÷" + "True" + "÷" + " ."
                    ArrHelp(13) = "Bereich" + "÷" + "Blatt" + "÷" + " ."
                    ArrHelp(14) = "Alle Ansichte" + "÷" + "True" + "÷" + " ."
                    ' The anchor defaults are expression texts. This function stores and returns
                    ' them without evaluating them. "Width-0.01" matches row 52, and "Height-0.01"
                    ' matches row 58.
                    ArrHelp(15) = "AnchorX" + "÷" + "Width-0.01" + "÷" + " ."
                    ArrHelp(16) = "AnchorY" + "÷" + "Height-0.01" + "÷" + " ."

                    ReDim Preserve ArrSplit(61)
                    ArrSplit(0) = "0" + "÷" + "True" + "÷" + " Ankerpunkt verwenden"
                    ArrSplit(1) = "0" + "÷" + "False" + "÷" + " Ankerpunkt nicht verwenden"
                    ArrSplit(2) = "1" + "÷" + "0" + "÷" + " x Breite"
                    ArrSplit(3) = "1" + "÷" + "0.2" + "÷" + " x Breite"
                    ArrSplit(4) = "1" + "÷" + "0.4" + "÷" + " x Breite"
                    ArrSplit(5) = "1" + "÷" + "0.6" + "÷" + " x Breite"
                    ArrSplit(6) = "1" + "÷" + "0.8" + "÷" + " x Breite"
                    ArrSplit(7) = "1" + "÷" + "0.9" + "÷" + " x Breite"
                    ArrSplit(8) = "1" + "÷" + "0.95" + "÷" + " x Breite"
                    ArrSplit(9) = "1" + "÷" + "1.05" + "÷" + " x Breite"
                    ArrSplit(10) = "1" + "÷" + "1.1" + "÷" + " x Breite"
                    ArrSplit(11) = "2" + "÷" + "0" + "÷" + " x Höhe"
                    ArrSplit(12) = "2" + "÷" + "0.1" + "÷" + " x Höhe"
                    ArrSplit(13) = "2" + "÷" + "0.2" + "÷" + " x Höhe"
                    ArrSplit(14) = "2" + "÷" + "0.4" + "÷" + " x Höhe"
                    ArrSplit(15) = "2" + "÷" + "0.5" + "÷" + " x Höhe"
                    ArrSplit(16) = "2" + "÷" + "0.6" + "÷" + " x Höhe"
                    ArrSplit(17) = "2" + "÷" + "0.8" + "÷" + " x Höhe"
                    ArrSplit(18) = "2" + "÷" + "0.9" + "÷" + " x Höhe"
                    ArrSplit(19) = "2" + "÷" + "0.95" + "÷" + " x Höhe"
                    ' AnchorType values 1 to 4 carry corner names as labels, and the default "2"
                    ' matches row 21.
                    ArrSplit(20) = "3" + "÷" + "1" + "÷" + " TopLeft"
                    ArrSplit(21) = "3" + "÷" + "2" + "÷" + " TopRight"
                    ArrSplit(22) = "3" + "÷" + "3" + "÷" + " BottomLeft"
                    ArrSplit(23) = "3" + "÷" + "4" + "÷" + " BottomRight"
                    ArrSplit(24) = "4" + "÷" + "1" + "÷" + " Nur Teile"
                    ArrSplit(25) = "4" + "÷" + "2" + "÷" + " Nur oberste Ebene"
                    ArrSplit(26) = "4" + "÷" + "3" + "÷" + " Mit Einzug"
                    ArrSplit(27) = "5" + "÷" + "Ansicht" + "÷" + " Konfiguration von der aktiven Ansicht"

                    ArrSplit(28) = "6" + "÷" + SetTingsText(setTing.StListeA) + "÷" + " ."
                    ArrSplit(29) = "6" + "÷" + SetTingsText(setTing.StListeB) + "÷" + " ."
                    ArrSplit(30) = "6" + "÷" + SetTingsText(setTing.StListeC) + "÷" + " ."
                    ArrSplit(31) = "7" + "÷" + "True" + "÷" + " ausgeblendet"
                    ArrSplit(32) = "7" + "÷" + "False" + "÷" + " nicht ausgeblendet"
                    ArrSplit(33) = "8" + "÷" + "0" + "÷" + " Keine Nummerierung"
                    ArrSplit(34) = "8" + "÷" + "1" + "÷" + " Detaillierte Nummerierung"
                    ArrSplit(35) = "8" + "÷" + "2" + "÷" + " Grobnummerierung"
                    ArrSplit(36) = "8" + "÷" + "3" + "÷" + " IndentedBOMNotSet"
                    ArrSplit(37) = "9" + "÷" + "True" + "÷" + " mit Detaillierte Schnittliste"
                    ArrSplit(38) = "9" + "÷" + "False" + "÷" + " ohne Detaillierte Schnittliste"
                    ArrSplit(39) = "10" + "÷" + "True" + "÷" + " folgen"
                    ArrSplit(40) = "10" + "÷" + "False" + "÷" + " nicht folgen"
                    ArrSplit(41) = "11" + "÷" + "True" + "÷" + " eine Positionsnummer"
                    ArrSplit(42) = "11" + "÷" + "False" + "÷" + " verschiedene Positionsnummer"
                    ArrSplit(43) = "12" + "÷" + "True" + "÷" + " andere Stückliste löschen"
                    ArrSplit(44) = "12" + "÷" + "False" + "÷" + " andere Stückliste nicht löschen"
                    ArrSplit(45) = "13" + "÷" + "Ansicht" + "÷" + " aktive Ansicht"
                    ArrSplit(46) = "13" + "÷" + "Blatt" + "÷" + " Aktives Blatt"
                    ArrSplit(47) = "13" + "÷" + "Dokument" + "÷" + " Aktives Dokument"
                    ArrSplit(48) = "14" + "÷" + "True" + "÷" + " Alle Ansichte mit Stückliste verknüpfen"
                    ArrSplit(49) = "14" + "÷" + "False" + "÷" + " Ansichte mit Stückliste nicht verknüpfen"
                    ArrSplit(50) = "15" + "÷" + "0-0.01" + "÷" + " Position"
                    ArrSplit(51) = "15" + "÷" + "0+0.01" + "÷" + " Position"
                    ArrSplit(52) = "15" + "÷" + "Width-0.01" + "÷" + " Position"
                    ArrSplit(53) = "15" + "÷" + "Width+0.01" + "÷" + " Position"
                    ArrSplit(54) = "15" + "÷" + "Width*0.05" + "÷" + " Position"
                    ArrSplit(55) = "15" + "÷" + "Width*0.95" + "÷" + " Position"
                    ArrSplit(56) = "16" + "÷" + "0-0.01" + "÷" + " Position"
                    ArrSplit(57) = "16" + "÷" + "0+0.01" + "÷" + " Position"
                    ArrSplit(58) = "16" + "÷" + "Height-0.01" + "÷" + " Position"
                    ArrSplit(59) = "16" + "÷" + "Height+0.01" + "÷" + " Position"
                    ArrSplit(60) = "16" + "÷" + "Height*0.01" + "÷" + " Position"
                    ArrSplit(61) = "16" + "÷" + "Height*0.95" + "÷" + " Position"

                Case "Speichern Schliessen Öffnen"
                    '################################################################################################################
                    ' swLink_SpeichernSchliessenOeffnen Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"Yes", "Yes", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ReDim Preserve ArrHelp(2)
                    ' Three Boolean parameters, at positions 0 to 2. Each has a True and a False
                    ' row labelled " Wahr" and " Falsch".
                    ArrHelp(0) = "Speichern" + "÷" + "True" + "÷" + " ."
                    ArrHelp(1) = "Schliessen" + "÷" + "True" + "÷" + " ."
                    ArrHelp(2) = "Öffnen" + "÷" + "True" + "÷" + " ."

                    ReDim Preserve ArrSplit(5)
                    ArrSplit(0) = "0" + "÷" + "True" + "÷" + " Wahr"
                    ArrSplit(1) = "0" + "÷" + "False" + "÷" + " Falsch"
                    ArrSplit(2) = "1" + "÷" + "True" + "÷" + " Wahr"
                    ArrSplit(3) = "1" + "÷" + "False" + "÷" + " Falsch"
                    ArrSplit(4) = "2" + "÷" + "True" + "÷" + " Wahr"
                    ArrSplit(5) = "2" + "÷" + "False" + "÷" + " Falsch"

                Case "Zeichnung Erstellung"
                    '################################################################################################################
                    ' DeleteFastener Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"Yes", "Yes", "No"}

                    ' Variablen mit Inhalten füllen
                    ReDim Preserve ArrHelp(7)
                    ArrHelp(0) = "Begrenzungsrahmen löschen" + "÷" + "True" + "÷" + " ."
                    ' The default "Automatisch" matches row 8, the last of position 1's seven view
                    ' choices.
                    ArrHelp(1) = "Erste Ansicht" + "÷" + "Automatisch" + "÷" + " ."
                    ArrHelp(2) = "Mittelkreuze löschen" + "÷" + "True" + "÷" + " ."
                    ArrHelp(3) = "Bigebeschreibung hiden" + "÷" + "False" + "÷" + " ."
                    ' Positions 4 to 7 each list the same four template texts. Each parameter's
                    ' default is the one read from its own setting, so it matches a different row
                    ' in each group: 13, 18, 23 and 28.
                    ArrHelp(4) = "Vorlage Teil" + "÷" + SetTingsText(setTing.DrwDotTeil) + "÷" + " ."
                    ArrHelp(5) = "Vorlage Blech" + "÷" + SetTingsText(setTing.DrwDotBlech) + "÷" + " ."
                    ArrHelp(6) = "Vorlage Bg ohne Bearbeitung" + "÷" + SetTingsText(setTing.DrwDotBg) + "÷" + " ."
                    ArrHelp(7) = "Vorlage Bg mit Bearbeitung" + "÷" + SetTingsText(setTing.DrwDotBgMitBearbeitung) + "÷" + " ."

                    ReDim Preserve ArrSplit(28)
                    ArrSplit(0) = "0" + "÷" + "True" + "÷" + " Wahr"
                    ArrSplit(1) = "0" + "÷" + "False" + "÷" + " Falsch"
                    ArrSplit(2) = "1" + "÷" + "Vorderseite" + "÷" + " ."
                    ArrSplit(3) = "1" + "÷" + "Rückseite" + "÷" + " ."
                    ArrSplit(4) = "1" + "÷" + "Oben" + "÷" + " ."
                    ArrSplit(5) = "1" + "÷" + "Unten" + "÷" + " ."
                    ArrSplit(6) = "1" + "÷" + "Rechts" + "÷" + " ."
                    ArrSplit(7) = "1" + "÷" + "Links" + "÷" + " ."
                    ArrSplit(8) = "1" + "÷" + "Automatisch" + "÷" + " ."
                    ArrSplit(9) = "2" + "÷" + "True" + "÷" + "Löschen"
                    ArrSplit(10) = "2" + "÷" + "False" + "÷" + "Nicht löschen Löschen"
                    ArrSplit(11) = "3" + "÷" + "True" + "÷" + " Hiden"
                    ArrSplit(12) = "3" + "÷" + "False" + "÷" + " Nicht hiden"
                    ArrSplit(13) = "4" + "÷" + SetTingsText(setTing.DrwDotTeil) + "÷" + " ."
                    ArrSplit(14) = "4" + "÷" + SetTingsText(setTing.DrwDotBlech) + "÷" + " ."
                    ArrSplit(15) = "4" + "÷" + SetTingsText(setTing.DrwDotBg) + "÷" + " ."
                    ArrSplit(16) = "4" + "÷" + SetTingsText(setTing.DrwDotBgMitBearbeitung) + "÷" + " ."
                    ArrSplit(17) = "5" + "÷" + SetTingsText(setTing.DrwDotTeil) + "÷" + " ."
                    ArrSplit(18) = "5" + "÷" + SetTingsText(setTing.DrwDotBlech) + "÷" + " ."
                    ArrSplit(19) = "5" + "÷" + SetTingsText(setTing.DrwDotBg) + "÷" + " ."
                    ArrSplit(20) = "5" + "÷" + SetTingsText(setTing.DrwDotBgMitBearbeitung) + "÷" + " ."
                    ArrSplit(21) = "6" + "÷" + SetTingsText(setTing.DrwDotTeil) + "÷" + " ."
                    ArrSplit(22) = "6" + "÷" + SetTingsText(setTing.DrwDotBlech) + "÷" + " ."
                    ArrSplit(23) = "6" + "÷" + SetTingsText(setTing.DrwDotBg) + "÷" + " ."
                    ArrSplit(24) = "6" + "÷" + SetTingsText(setTing.DrwDotBgMitBearbeitung) + "÷" + " ."
                    ArrSplit(25) = "7" + "÷" + SetTingsText(setTing.DrwDotTeil) + "÷" + " ."
                    ArrSplit(26) = "7" + "÷" + SetTingsText(setTing.DrwDotBlech) + "÷" + " ."
                    ArrSplit(27) = "7" + "÷" + SetTingsText(setTing.DrwDotBg) + "÷" + " ."
                    ArrSplit(28) = "7" + "÷" + SetTingsText(setTing.DrwDotBgMitBearbeitung) + "÷" + " ."

                Case "DokumentPath"
                    '################################################################################################################
                    ' swDocumentOpen(FullPathName, aufzählung
                    '
                    ArrTyp = {"Yes", "Yes", "Yes"}

                    ' Variablen mit Inhalten füllen
                    ReDim Preserve ArrHelp(1)
                    ' Two Boolean parameters, at positions 0 and 1, each with a True and a False
                    ' choice below.
                    ArrHelp(0) = "Copy" + "÷" + "True" + "÷" + " ."
                    ArrHelp(1) = "Open" + "÷" + "False" + "÷" + " ."

                    ReDim Preserve ArrSplit(3)
                    ArrSplit(0) = "0" + "÷" + "True" + "÷" + " Wahr"
                    ArrSplit(1) = "0" + "÷" + "False" + "÷" + " Falsch"
                    ArrSplit(2) = "1" + "÷" + "True" + "÷" + " Wahr"
                    ArrSplit(3) = "1" + "÷" + "False" + "÷" + " Falsch"

                Case "BlechStepSave"
                    '################################################################################################################
                    ' BlechCutListProps Eigenschaften Einfügung aktivieren 
                    '
                    ArrTyp = {"Yes", "No", "No"}

                    ' Variablen mit Inhalten füllen
                    ReDim Preserve ArrHelp(6)
                    ArrHelp(0) = "Dokument muss schreibgeschützt sein" + "÷" + "True" + "÷" + " ."
                    ' VB string literals have no escape sequences, so the backslashes are stored
                    ' exactly as written. The same text appears as the value of row 2, which is
                    ' the matching choice.
                    ArrHelp(1) = "Export Ordner" + "÷" + "C:\Temp\MakroBox\BlechStepSave" + "÷" + " ."
                    ' The default "Neutralformate" equals the value of row 7, the last of position
                    ' 2's three choices.
                    ArrHelp(2) = "Export Unterordner" + "÷" + "Neutralformate" + "÷" + " ."
                    ArrHelp(3) = "Log File öffnen" + "÷" + "True" + "÷" + " ."
                    ArrHelp(4) = "WizardHoleFeatureData in Log File" + "÷" + "False" + "÷" + " ."
                    ArrHelp(5) = "STEP erstellen" + "÷" + "True" + "÷" + " ."
                    ArrHelp(6) = "Neues Teil öffnen" + "÷" + "False" + "÷" + " ."


                    ReDim Preserve ArrSplit(15)
                    ArrSplit(0) = "0" + "÷" + "True" + "÷" + " Wahr"
                    ArrSplit(1) = "0" + "÷" + "False" + "÷" + " Falsch"
                    ArrSplit(2) = "1" + "÷" + "C:\Temp\MakroBox\BlechStepSave" + "÷" + " ."
                    ArrSplit(3) = "1" + "÷" + "Dokument Ordner" + "÷" + " ."
                    ArrSplit(4) = "1" + "÷" + "Makro Ordner" + "÷" + " ."
                    ArrSplit(5) = "2" + "÷" + "0~0" + "÷" + " nicht eingeben"
                    ArrSplit(6) = "2" + "÷" + "Dokument Name" + "÷" + " ."
                    ArrSplit(7) = "2" + "÷" + "Neutralformate" + "÷" + " ."
                    ArrSplit(8) = "3" + "÷" + "True" + "÷" + " Wahr"
                    ArrSplit(9) = "3" + "÷" + "False" + "÷" + " Falsch"
                    ArrSplit(10) = "4" + "÷" + "True" + "÷" + " Wahr"
                    ArrSplit(11) = "4" + "÷" + "False" + "÷" + " Falsch"
                    ArrSplit(12) = "5" + "÷" + "True" + "÷" + " Wahr"
                    ArrSplit(13) = "5" + "÷" + "False" + "÷" + " Falsch"
                    ArrSplit(14) = "6" + "÷" + "True" + "÷" + " Wahr"
                    ArrSplit(15) = "6" + "÷" + "False" + "÷" + " Falsch"

                Case Else
                    ' Exit Try jumps past End Try without running the Catch block. An unknown
                    ' command therefore returns Nothing silently, while errors inside a case show
                    ' a message.
                    Exit Try
            End Select

            ' ArrFelder is reused by both loops. Each Split replaces it with a new array, so
            ' nothing carries over from one row to the next.
            Dim ArrFelder() As String
            Dim ArrEnum() As String
            ' ReDim Preserve on an array that is Nothing creates it. The first pass of the loop
            ' below therefore produces a one-slot array.
            ArrEnum = Nothing
            ' j starts at -1 and rises with i, so ArrEnum grows by one slot per row and ends
            ' with as many rows as ArrHelp.
            Dim j As Integer = -1
            ' ArrHelp always has at least one slot, so this loop always runs. Each row needs at
            ' least three fields. The first three are rejoined, so any further fields are dropped,
            ' and a row with fewer than three throws IndexOutOfRangeException, which ends the call
            ' with Nothing.
            For i = 0 To ArrHelp.GetUpperBound(0)
                ArrFelder = Split(ArrHelp(i), "÷")
                j += 1
                ReDim Preserve ArrEnum(j)
                ' The row is rebuilt from its split fields rather than copied, which is how a
                ' fourth field is removed. The same "÷" joins the three fields, so callers can
                ' split the result the same way.
                ArrEnum(j) = ArrFelder(0) + "÷" + ArrFelder(1) + "÷" + ArrFelder(2)
            Next i

            ' It is declared without a size, so it stays Nothing until the first matching row.
            Dim ArrSplitEnumWert() As String
            ' j still holds the last ArrEnum index from the loop above, so it must be reset before
            ' counting matches.
            j = -1
            ' Every choice row of the case is scanned, not just those for one parameter. A single
            ' row with a bad first field therefore breaks every intEnum. The rows for one position
            ' need not be next to each other; matches are collected in index order wherever they
            ' are.
            For i = 0 To ArrSplit.GetUpperBound(0)
                ArrFelder = Split(ArrSplit(i), "÷")
                ' CDbl turns the first field into a Double, and intEnum is widened to Double. A
                ' text such as "07" would also match 7. If a field cannot be converted, including
                ' an empty slot, InvalidCastException is thrown and the catch returns Nothing.
                If intEnum = CDbl(ArrFelder(0)) Then
                    j += 1
                    ' The first match creates the array from Nothing. If no row matches,
                    ' ArrSplitEnumWert stays Nothing. So "ArrEnumWert" for a position without
                    ' choices, such as intEnum 2 under "Tangentiale Kante" or any negative
                    ' intEnum, returns Nothing rather than an empty array.
                    ReDim Preserve ArrSplitEnumWert(j)
                    ' Only the value and the label are kept; the position and any fourth field are
                    ' dropped. For example, "1÷F6÷ ." becomes "F6÷ .".
                    ArrSplitEnumWert(j) = ArrFelder(1) + "÷" + ArrFelder(2)
                End If
            Next i

            ' Both lists are built before this choice is made. A request for "ArrTyp" therefore
            ' still returns Nothing if any row in the case is malformed. strArrName must match one
            ' of these three texts exactly; anything else keeps the Nothing set at the start, with
            ' no message.
            If strArrName = "ArrEnum" Then
                ' The String arrays are returned through the declared Array type, so a caller that
                ' needs String() has to cast the result.
                FunArrEnumWert = ArrEnum
            ElseIf strArrName = "ArrEnumWert" Then
                FunArrEnumWert = ArrSplitEnumWert
            ElseIf strArrName = "ArrTyp" Then
                FunArrEnumWert = ArrTyp
            End If

        Catch ex As Exception
            ' MessageBox.Show blocks until the user closes the box; then the function ends and
            ' returns Nothing. The message shows only the exception's text, not which row or
            ' command caused it.
            MessageBox.Show("ArrEnumWertDefault:  " + ex.Message)

        End Try

    End Function

#End Region

End Class

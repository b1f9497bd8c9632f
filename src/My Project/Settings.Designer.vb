Namespace My

    ''' <summary>
    ''' The program's user settings. The defaults are those that "Einstellungen > Reset Standard" assigns.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>Mono's settings store writes the values not read yet as empty, so all are set before a save.</summary>
        Public Overrides Sub Save()
            For Each p As Global.System.Configuration.SettingsProperty In Properties
                Me(p.Name) = Me(p.Name)
            Next
            MyBase.Save()
        End Sub

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("MyApp\SwVorlage\a0 - din.slddrt")>
        Public Property VorlageA0() As String
            Get
                Return CType(Me("VorlageA0"), String)
            End Get
            Set
                Me("VorlageA0") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("MyApp\SwVorlage\a1 - din.slddrt")>
        Public Property VorlageA1() As String
            Get
                Return CType(Me("VorlageA1"), String)
            End Get
            Set
                Me("VorlageA1") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("MyApp\SwVorlage\a2 - din.slddrt")>
        Public Property VorlageA2() As String
            Get
                Return CType(Me("VorlageA2"), String)
            End Get
            Set
                Me("VorlageA2") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("MyApp\SwVorlage\a3 - din.slddrt")>
        Public Property VorlageA3() As String
            Get
                Return CType(Me("VorlageA3"), String)
            End Get
            Set
                Me("VorlageA3") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("MyApp\SwVorlage\a4 - din.slddrt")>
        Public Property VorlageA4_H() As String
            Get
                Return CType(Me("VorlageA4_H"), String)
            End Get
            Set
                Me("VorlageA4_H") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("MyApp\SwVorlage\a4 - portrait.slddrt")>
        Public Property VorlageA4_V() As String
            Get
                Return CType(Me("VorlageA4_V"), String)
            End Get
            Set
                Me("VorlageA4_V") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("MyApp\SwVorlage\bom-standard.sldbomtbt")>
        Public Property StListeA() As String
            Get
                Return CType(Me("StListeA"), String)
            End Get
            Set
                Me("StListeA") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("MyApp\SwVorlage\bom-all.sldbomtbt")>
        Public Property StListeB() As String
            Get
                Return CType(Me("StListeB"), String)
            End Get
            Set
                Me("StListeB") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("MyApp\SwVorlage\bom-material.sldbomtbt")>
        Public Property StListeC() As String
            Get
                Return CType(Me("StListeC"), String)
            End Get
            Set
                Me("StListeC") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Den÷30÷SW-Density@")>
        Public Property EigTblA_0() As String
            Get
                Return CType(Me("EigTblA_0"), String)
            End Get
            Set
                Me("EigTblA_0") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Gewicht÷30÷SW-Mass@")>
        Public Property EigTblA_1() As String
            Get
                Return CType(Me("EigTblA_1"), String)
            End Get
            Set
                Me("EigTblA_1") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Mat÷30÷SW-Material@")>
        Public Property EigTblA_2() As String
            Get
                Return CType(Me("EigTblA_2"), String)
            End Get
            Set
                Me("EigTblA_2") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Surf÷30÷SW-SurfaceArea@")>
        Public Property EigTblA_3() As String
            Get
                Return CType(Me("EigTblA_3"), String)
            End Get
            Set
                Me("EigTblA_3") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Vo÷30÷SW-Volumen@")>
        Public Property EigTblA_4() As String
            Get
                Return CType(Me("EigTblA_4"), String)
            End Get
            Set
                Me("EigTblA_4") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblA_5() As String
            Get
                Return CType(Me("EigTblA_5"), String)
            End Get
            Set
                Me("EigTblA_5") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblA_6() As String
            Get
                Return CType(Me("EigTblA_6"), String)
            End Get
            Set
                Me("EigTblA_6") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblA_7() As String
            Get
                Return CType(Me("EigTblA_7"), String)
            End Get
            Set
                Me("EigTblA_7") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblA_8() As String
            Get
                Return CType(Me("EigTblA_8"), String)
            End Get
            Set
                Me("EigTblA_8") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblA_9() As String
            Get
                Return CType(Me("EigTblA_9"), String)
            End Get
            Set
                Me("EigTblA_9") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblB_0() As String
            Get
                Return CType(Me("EigTblB_0"), String)
            End Get
            Set
                Me("EigTblB_0") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblB_1() As String
            Get
                Return CType(Me("EigTblB_1"), String)
            End Get
            Set
                Me("EigTblB_1") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblB_2() As String
            Get
                Return CType(Me("EigTblB_2"), String)
            End Get
            Set
                Me("EigTblB_2") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblB_3() As String
            Get
                Return CType(Me("EigTblB_3"), String)
            End Get
            Set
                Me("EigTblB_3") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblB_4() As String
            Get
                Return CType(Me("EigTblB_4"), String)
            End Get
            Set
                Me("EigTblB_4") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblB_5() As String
            Get
                Return CType(Me("EigTblB_5"), String)
            End Get
            Set
                Me("EigTblB_5") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblB_6() As String
            Get
                Return CType(Me("EigTblB_6"), String)
            End Get
            Set
                Me("EigTblB_6") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblB_7() As String
            Get
                Return CType(Me("EigTblB_7"), String)
            End Get
            Set
                Me("EigTblB_7") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblB_8() As String
            Get
                Return CType(Me("EigTblB_8"), String)
            End Get
            Set
                Me("EigTblB_8") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblB_9() As String
            Get
                Return CType(Me("EigTblB_9"), String)
            End Get
            Set
                Me("EigTblB_9") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblC_0() As String
            Get
                Return CType(Me("EigTblC_0"), String)
            End Get
            Set
                Me("EigTblC_0") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblC_1() As String
            Get
                Return CType(Me("EigTblC_1"), String)
            End Get
            Set
                Me("EigTblC_1") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblC_2() As String
            Get
                Return CType(Me("EigTblC_2"), String)
            End Get
            Set
                Me("EigTblC_2") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblC_3() As String
            Get
                Return CType(Me("EigTblC_3"), String)
            End Get
            Set
                Me("EigTblC_3") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblC_4() As String
            Get
                Return CType(Me("EigTblC_4"), String)
            End Get
            Set
                Me("EigTblC_4") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblC_5() As String
            Get
                Return CType(Me("EigTblC_5"), String)
            End Get
            Set
                Me("EigTblC_5") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblC_6() As String
            Get
                Return CType(Me("EigTblC_6"), String)
            End Get
            Set
                Me("EigTblC_6") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblC_7() As String
            Get
                Return CType(Me("EigTblC_7"), String)
            End Get
            Set
                Me("EigTblC_7") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblC_8() As String
            Get
                Return CType(Me("EigTblC_8"), String)
            End Get
            Set
                Me("EigTblC_8") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>
        Public Property EigTblC_9() As String
            Get
                Return CType(Me("EigTblC_9"), String)
            End Get
            Set
                Me("EigTblC_9") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("MyApp\SwVorlage\TeilOhneBig.DRWDOT")>
        Public Property DrwDotTeil() As String
            Get
                Return CType(Me("DrwDotTeil"), String)
            End Get
            Set
                Me("DrwDotTeil") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("MyApp\SwVorlage\TeilMitBig.DRWDOT")>
        Public Property DrwDotBlech() As String
            Get
                Return CType(Me("DrwDotBlech"), String)
            End Get
            Set
                Me("DrwDotBlech") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("MyApp\SwVorlage\BgOhneBe.DRWDOT")>
        Public Property DrwDotBg() As String
            Get
                Return CType(Me("DrwDotBg"), String)
            End Get
            Set
                Me("DrwDotBg") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("MyApp\SwVorlage\BgMitBe.DRWDOT")>
        Public Property DrwDotBgMitBearbeitung() As String
            Get
                Return CType(Me("DrwDotBgMitBearbeitung"), String)
            End Get
            Set
                Me("DrwDotBgMitBearbeitung") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("5")>
        Public Property FaktorBreite() As Integer
            Get
                Return CType(Me("FaktorBreite"), Integer)
            End Get
            Set
                Me("FaktorBreite") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("1")>
        Public Property FaktorHohe() As Integer
            Get
                Return CType(Me("FaktorHohe"), Integer)
            End Get
            Set
                Me("FaktorHohe") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("MakroKetteName")>
        Public Property MakroSort() As String
            Get
                Return CType(Me("MakroSort"), String)
            End Get
            Set
                Me("MakroSort") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property MakroAuto() As String
            Get
                Return CType(Me("MakroAuto"), String)
            End Get
            Set
                Me("MakroAuto") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property BildschirmToOpen() As String
            Get
                Return CType(Me("BildschirmToOpen"), String)
            End Get
            Set
                Me("BildschirmToOpen") = Value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property MyPass() As String
            Get
                Return CType(Me("MyPass"), String)
            End Get
            Set
                Me("MyPass") = Value
            End Set
        End Property

    End Class

End Namespace

Option Strict On
Option Explicit On


Namespace My

    ''' <summary>
    ''' The plug-in's settings. User-scoped values are saved with Save; TrackingServer is
    ''' application-scoped, so the host's configuration file can point it at another server.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        ''' <summary>
        ''' Mono's bindings follow a data source through its NameChanged events rather than
        ''' PropertyChanged, so the colours that the layout reset writes raise one.
        ''' </summary>
        Public Event c1Changed As EventHandler
        Public Event c2Changed As EventHandler
        Public Event c3Changed As EventHandler
        Public Event c4Changed As EventHandler
        Public Event c5Changed As EventHandler
        Public Event c6Changed As EventHandler
        Public Event c7Changed As EventHandler
        Public Event c1fChanged As EventHandler
        Public Event c2fChanged As EventHandler
        Public Event c3fChanged As EventHandler
        Public Event c4fChanged As EventHandler
        Public Event c5fChanged As EventHandler
        Public Event c6fChanged As EventHandler
        Public Event c7fChanged As EventHandler

        ''' <summary>
        ''' Mono writes a value still at its default as an empty string, which reads back as an
        ''' empty colour, so every user setting is set once before it is written.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(sender As Object, e As Global.System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each setting As Global.System.Configuration.SettingsProperty In Properties
                If setting.Attributes.ContainsKey(GetType(Global.System.Configuration.UserScopedSettingAttribute)) Then Me(setting.Name) = Me(setting.Name)
            Next
        End Sub

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property DLtime() As Decimal
            Get
                Return CType(Me("DLtime"), Decimal)
            End Get
            Set
                Me("DLtime") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5")>  _
        Public Property drawTime() As Decimal
            Get
                Return CType(Me("drawTime"), Decimal)
            End Get
            Set
                Me("drawTime") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("6")>  _
        Public Property IgnoreHours() As Decimal
            Get
                Return CType(Me("IgnoreHours"), Decimal)
            End Get
            Set
                Me("IgnoreHours") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("60")>  _
        Public Property timeout() As Decimal
            Get
                Return CType(Me("timeout"), Decimal)
            End Get
            Set
                Me("timeout") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property extWidth() As Decimal
            Get
                Return CType(Me("extWidth"), Decimal)
            End Get
            Set
                Me("extWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5")>  _
        Public Property extLength() As Decimal
            Get
                Return CType(Me("extLength"), Decimal)
            End Get
            Set
                Me("extLength") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("6")>  _
        Public Property CrewDotSize() As Decimal
            Get
                Return CType(Me("CrewDotSize"), Decimal)
            End Get
            Set
                Me("CrewDotSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CrewTracking() As Boolean
            Get
                Return CType(Me("CrewTracking"), Boolean)
            End Get
            Set
                Me("CrewTracking") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property Live() As Boolean
            Get
                Return CType(Me("Live"), Boolean)
            End Get
            Set
                Me("Live") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ShowWptData() As Boolean
            Get
                Return CType(Me("ShowWptData"), Boolean)
            End Get
            Set
                Me("ShowWptData") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property WindsShow() As Boolean
            Get
                Return CType(Me("WindsShow"), Boolean)
            End Get
            Set
                Me("WindsShow") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property TOWarning() As Boolean
            Get
                Return CType(Me("TOWarning"), Boolean)
            End Get
            Set
                Me("TOWarning") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property testing() As Boolean
            Get
                Return CType(Me("testing"), Boolean)
            End Get
            Set
                Me("testing") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property TeamWindsVisible() As Boolean
            Get
                Return CType(Me("TeamWindsVisible"), Boolean)
            End Get
            Set
                Me("TeamWindsVisible") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property projectTrk() As Boolean
            Get
                Return CType(Me("projectTrk"), Boolean)
            End Get
            Set
                Me("projectTrk") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property trackShow() As Boolean
            Get
                Return CType(Me("trackShow"), Boolean)
            End Get
            Set
                Me("trackShow") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Slide() As Boolean
            Get
                Return CType(Me("Slide"), Boolean)
            End Get
            Set
                Me("Slide") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Move() As Boolean
            Get
                Return CType(Me("Move"), Boolean)
            End Get
            Set
                Me("Move") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("PAA01")>  _
        Public Property Pilot() As String
            Get
                Return CType(Me("Pilot"), String)
            End Get
            Set
                Me("Pilot") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Pilotname() As String
            Get
                Return CType(Me("Pilotname"), String)
            End Get
            Set
                Me("Pilotname") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Name")>  _
        Public Property trackDisplay() As String
            Get
                Return CType(Me("trackDisplay"), String)
            End Get
            Set
                Me("trackDisplay") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-16776961")>  _
        Public Property BrgColour() As Integer
            Get
                Return CType(Me("BrgColour"), Integer)
            End Get
            Set
                Me("BrgColour") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-65536")>  _
        Public Property CrewColour() As Integer
            Get
                Return CType(Me("CrewColour"), Integer)
            End Get
            Set
                Me("CrewColour") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("100, 100")>  _
        Public Property Location() As Global.System.Drawing.Point
            Get
                Return CType(Me("Location"), Global.System.Drawing.Point)
            End Get
            Set
                Me("Location") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"<ArrayOfString xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" />")>  _
        Public Property FormOrder() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("FormOrder"), Global.System.Collections.Specialized.StringCollection)
            End Get
            Set
                Me("FormOrder") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.SettingsSerializeAsAttribute(Global.System.Configuration.SettingsSerializeAs.String),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SandyBrown")>  _
        Public Property c1() As Global.System.Drawing.Color
            Get
                Return CType(Me("c1"), Global.System.Drawing.Color)
            End Get
            Set
                Me("c1") = value
                RaiseEvent c1Changed(Me, EventArgs.Empty)
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.SettingsSerializeAsAttribute(Global.System.Configuration.SettingsSerializeAs.String),  _
         Global.System.Configuration.DefaultSettingValueAttribute("NavajoWhite")>  _
        Public Property c2() As Global.System.Drawing.Color
            Get
                Return CType(Me("c2"), Global.System.Drawing.Color)
            End Get
            Set
                Me("c2") = value
                RaiseEvent c2Changed(Me, EventArgs.Empty)
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.SettingsSerializeAsAttribute(Global.System.Configuration.SettingsSerializeAs.String),  _
         Global.System.Configuration.DefaultSettingValueAttribute("NavajoWhite")>  _
        Public Property c3() As Global.System.Drawing.Color
            Get
                Return CType(Me("c3"), Global.System.Drawing.Color)
            End Get
            Set
                Me("c3") = value
                RaiseEvent c3Changed(Me, EventArgs.Empty)
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.SettingsSerializeAsAttribute(Global.System.Configuration.SettingsSerializeAs.String),  _
         Global.System.Configuration.DefaultSettingValueAttribute("PaleGreen")>  _
        Public Property c4() As Global.System.Drawing.Color
            Get
                Return CType(Me("c4"), Global.System.Drawing.Color)
            End Get
            Set
                Me("c4") = value
                RaiseEvent c4Changed(Me, EventArgs.Empty)
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.SettingsSerializeAsAttribute(Global.System.Configuration.SettingsSerializeAs.String),  _
         Global.System.Configuration.DefaultSettingValueAttribute("PaleGreen")>  _
        Public Property c5() As Global.System.Drawing.Color
            Get
                Return CType(Me("c5"), Global.System.Drawing.Color)
            End Get
            Set
                Me("c5") = value
                RaiseEvent c5Changed(Me, EventArgs.Empty)
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.SettingsSerializeAsAttribute(Global.System.Configuration.SettingsSerializeAs.String),  _
         Global.System.Configuration.DefaultSettingValueAttribute("PaleGreen")>  _
        Public Property c6() As Global.System.Drawing.Color
            Get
                Return CType(Me("c6"), Global.System.Drawing.Color)
            End Get
            Set
                Me("c6") = value
                RaiseEvent c6Changed(Me, EventArgs.Empty)
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.SettingsSerializeAsAttribute(Global.System.Configuration.SettingsSerializeAs.String),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Thistle")>  _
        Public Property c7() As Global.System.Drawing.Color
            Get
                Return CType(Me("c7"), Global.System.Drawing.Color)
            End Get
            Set
                Me("c7") = value
                RaiseEvent c7Changed(Me, EventArgs.Empty)
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.SettingsSerializeAsAttribute(Global.System.Configuration.SettingsSerializeAs.String),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property c1f() As Global.System.Drawing.Color
            Get
                Return CType(Me("c1f"), Global.System.Drawing.Color)
            End Get
            Set
                Me("c1f") = value
                RaiseEvent c1fChanged(Me, EventArgs.Empty)
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.SettingsSerializeAsAttribute(Global.System.Configuration.SettingsSerializeAs.String),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property c2f() As Global.System.Drawing.Color
            Get
                Return CType(Me("c2f"), Global.System.Drawing.Color)
            End Get
            Set
                Me("c2f") = value
                RaiseEvent c2fChanged(Me, EventArgs.Empty)
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.SettingsSerializeAsAttribute(Global.System.Configuration.SettingsSerializeAs.String),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property c3f() As Global.System.Drawing.Color
            Get
                Return CType(Me("c3f"), Global.System.Drawing.Color)
            End Get
            Set
                Me("c3f") = value
                RaiseEvent c3fChanged(Me, EventArgs.Empty)
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.SettingsSerializeAsAttribute(Global.System.Configuration.SettingsSerializeAs.String),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property c4f() As Global.System.Drawing.Color
            Get
                Return CType(Me("c4f"), Global.System.Drawing.Color)
            End Get
            Set
                Me("c4f") = value
                RaiseEvent c4fChanged(Me, EventArgs.Empty)
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.SettingsSerializeAsAttribute(Global.System.Configuration.SettingsSerializeAs.String),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property c5f() As Global.System.Drawing.Color
            Get
                Return CType(Me("c5f"), Global.System.Drawing.Color)
            End Get
            Set
                Me("c5f") = value
                RaiseEvent c5fChanged(Me, EventArgs.Empty)
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.SettingsSerializeAsAttribute(Global.System.Configuration.SettingsSerializeAs.String),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property c6f() As Global.System.Drawing.Color
            Get
                Return CType(Me("c6f"), Global.System.Drawing.Color)
            End Get
            Set
                Me("c6f") = value
                RaiseEvent c6fChanged(Me, EventArgs.Empty)
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.SettingsSerializeAsAttribute(Global.System.Configuration.SettingsSerializeAs.String),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property c7f() As Global.System.Drawing.Color
            Get
                Return CType(Me("c7f"), Global.System.Drawing.Color)
            End Get
            Set
                Me("c7f") = value
                RaiseEvent c7fChanged(Me, EventArgs.Empty)
            End Set
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://trackserver.example/otm/api/v1/")>  _
        Public ReadOnly Property TrackingServer() As String
            Get
                Return CType(Me("TrackingServer"), String)
            End Get
        End Property
    End Class
End Namespace

Option Strict On
Option Explicit On

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property Code() As String
            Get
                Return CType(Me("Code"), String)
            End Get
            Set(ByVal value As String)
                Me("Code") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property KKType() As String
            Get
                Return CType(Me("KKType"), String)
            End Get
            Set(ByVal value As String)
                Me("KKType") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property DebugMode() As Boolean
            Get
                Return CType(Me("DebugMode"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DebugMode") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property IsWriteLog2() As Boolean
            Get
                Return CType(Me("IsWriteLog2"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("IsWriteLog2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property ShowErrorMessage() As Boolean
            Get
                Return CType(Me("ShowErrorMessage"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ShowErrorMessage") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property ShowProcessEndMessage() As Boolean
            Get
                Return CType(Me("ShowProcessEndMessage"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ShowProcessEndMessage") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property IsDeleteCookie() As Boolean
            Get
                Return CType(Me("IsDeleteCookie"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("IsDeleteCookie") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property UsePassive() As Boolean
            Get
                Return CType(Me("UsePassive"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("UsePassive") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property AutoKidou() As Boolean
            Get
                Return CType(Me("AutoKidou"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("AutoKidou") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property FTPTimeout() As Integer
            Get
                Return CType(Me("FTPTimeout"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("FTPTimeout") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.CalraDor.My.MySettings
            Get
                Return Global.CalraDor.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

''' <summary>
''' Exposes entries of one shared ApplicationSettingsBase instance as typed static properties, each
''' keyed by a private string constant. Every getter returns its type's default (False, 0 or
''' Nothing) while _settings is unassigned. Every setter indexes _settings directly, so _settings
''' must be assigned before any write. Each setter persists at once through Save, which hands
''' failures to DebugUtil.CatchException instead of throwing. Only IsWriteLog2 falls back to
''' DebugMode when its own entry cannot be read or written.
''' </summary>
Public Class Settings

    Public Const SETTINGS_CODE As String = "Code"

    Private Const SETTINGS_KKTYPE As String = "KKType"
    Private Const SETTINGS_DEBUG_MODE As String = "DebugMode"

    Private Const SETTINGS_IS_WRITE_LOG2 As String = "IsWriteLog2"
    Private Const SETTINGS_SHOW_ERROR_MESSAGE As String = "ShowErrorMessage"
    Private Const SETTINGS_SHOW_PROCESS_END_MESSAGE As String = "ShowProcessEndMessage"

    Private Const SETTINGS_IS_DELETE_COOKIE As String = "IsDeleteCookie"

    Private Const SETTINGS_USE_PASSIVE As String = "UsePassive"
    Private Const SETTINGS_FTP_TIMEOUT As String = "FTPTimeout"

    Private Const SETTINGS_AUTO_KIDOU As String = "AutoKidou"

    ''' <summary>
    ''' The shared store behind every property; while it is Nothing, reads yield type defaults and
    ''' writes throw.
    ''' </summary>
    Protected Friend Shared _settings As System.Configuration.ApplicationSettingsBase = Nothing

    Friend Shared Property Code() As String
        Get
            ' The indexer returns Object, so the If expression is Object and is converted to
            ' String on return.
            Return If(_settings Is Nothing, Nothing, _settings(SETTINGS_CODE))
        End Get
        Set(ByVal value As String)
            _settings(SETTINGS_CODE) = value
            Save()
        End Set
    End Property

    Friend Shared Property KKType() As String
        Get
            Return If(_settings Is Nothing, Nothing, _settings(SETTINGS_KKTYPE))
        End Get
        Set(ByVal value As String)
            _settings(SETTINGS_KKTYPE) = value
            Save()
        End Set
    End Property

    Public Shared Property DebugMode() As Boolean
        Get
            ' When _settings is Nothing, the Nothing result converts to False for this Boolean
            ' property.
            Return If(_settings Is Nothing, Nothing, _settings(SETTINGS_DEBUG_MODE))
        End Get
        Set(ByVal value As Boolean)
            _settings(SETTINGS_DEBUG_MODE) = value
            Save()
        End Set
    End Property

    Public Shared Property IsWriteLog2() As Boolean
        Get
            If _settings Is Nothing Then
                Return Nothing
            End If

            ' The settings indexer throws when no property with this name is defined, so a
            ' configuration without IsWriteLog2 reads DebugMode instead.
            Try
                Return _settings(SETTINGS_IS_WRITE_LOG2)
            Catch ex As Exception
                Return DebugMode
            End Try

        End Get
        Set(ByVal value As Boolean)
            ' If storing fails, the value goes to DebugMode instead, which matches the getter's
            ' fallback, so a later read still returns it.
            Try
                _settings(SETTINGS_IS_WRITE_LOG2) = value
                Save()
            Catch ex As Exception
                DebugMode = value
            End Try

        End Set
    End Property

    Public Shared Property ShowErrorMessage() As Boolean
        Get
            Return If(_settings Is Nothing, Nothing, _settings(SETTINGS_SHOW_ERROR_MESSAGE))
        End Get
        Set(ByVal value As Boolean)
            _settings(SETTINGS_SHOW_ERROR_MESSAGE) = value
            Save()
        End Set
    End Property

    Public Shared Property ShowProcessEndMessage() As Boolean
        Get
            Return If(_settings Is Nothing, Nothing, _settings(SETTINGS_SHOW_PROCESS_END_MESSAGE))
        End Get
        Set(ByVal value As Boolean)
            _settings(SETTINGS_SHOW_PROCESS_END_MESSAGE) = value
            Save()
        End Set
    End Property

    Public Shared Property IsDeleteCookie() As Boolean
        Get
            Return If(_settings Is Nothing, Nothing, _settings(SETTINGS_IS_DELETE_COOKIE))
        End Get
        Set(ByVal value As Boolean)
            _settings(SETTINGS_IS_DELETE_COOKIE) = value
            Save()
        End Set
    End Property

    Friend Shared Property UsePassive() As Boolean
        Get
            Return If(_settings Is Nothing, Nothing, _settings(SETTINGS_USE_PASSIVE))
        End Get
        Set(ByVal value As Boolean)
            _settings(SETTINGS_USE_PASSIVE) = value
            Save()
        End Set
    End Property

    Friend Shared Property FTPTimeout() As Integer
        Get
            ' Returns 0 when _settings is unassigned, because Nothing converts to the Integer
            ' default.
            Return If(_settings Is Nothing, Nothing, _settings(SETTINGS_FTP_TIMEOUT))
        End Get
        Set(ByVal value As Integer)
            _settings(SETTINGS_FTP_TIMEOUT) = value
            Save()
        End Set
    End Property

    Friend Shared Property AutoKidou() As Boolean
        Get
            Return If(_settings Is Nothing, Nothing, _settings(SETTINGS_AUTO_KIDOU))
        End Get
        Set(ByVal value As Boolean)
            _settings(SETTINGS_AUTO_KIDOU) = value
            Save()
        End Set
    End Property

    ''' <summary>
    ''' Persists all current values and runs after each individual property write.
    ''' </summary>
    Public Shared Sub Save()
        Try
            _settings.Save()
        Catch ex As Exception
            ' The exception is swallowed here, so a failed save does not propagate out of a
            ' setter.
            DebugUtil.CatchException(ex, False)
        End Try
    End Sub

End Class

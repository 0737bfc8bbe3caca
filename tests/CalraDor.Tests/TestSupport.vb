Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs code that opens dialogs and answers them: a Windows Forms timer finds each form that opens
''' meanwhile in Application.OpenForms and records its text (a message box's message, else its title).
''' FormLicense gets the key typed and OK pressed, FormLicenseSleep closes itself, others are closed.
''' </summary>
Friend Class Dialogs

    Public Shared Function Run(ByVal action As Action, Optional ByVal licenseKey As String = "") As List(Of String)
        Dim texts As New List(Of String)
        Dim handled As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                        If Not f.Visible OrElse Not handled.Add(f) Then Continue For
                        Dim message As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        texts.Add(If(message Is Nothing, f.Text, CStr(message.GetValue(f))))
                        If TypeOf f Is FormLicense Then
                            CType(f, FormLicense).TextBoxCode.Text = licenseKey
                            CType(f, FormLicense).ButtonOK.PerformClick()
                        ElseIf Not TypeOf f Is FormLicenseSleep Then
                            f.Close()
                        End If
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

End Class

''' <summary>Binds the program's settings and puts back, after each test, the settings and registry values the tests change.</summary>
Public MustInherit Class ProgramTest
    Implements IDisposable

    Protected Const EMULATION_KEY As String = "Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION\"
    Protected Const TOOL_LIST_KEY As String = "Software\PriroRel\"
    Protected Shared ReadOnly ExeName As String = Application.ExecutablePath.Substring(Application.ExecutablePath.LastIndexOf("\"c) + 1)

    Private ReadOnly _code As String
    Private ReadOnly _kkType As String
    Private ReadOnly _autoKidou As Boolean
    Private ReadOnly _emulation As Object = ReadValue(EMULATION_KEY, ExeName)
    Private ReadOnly _toolList As Object = ReadValue(TOOL_LIST_KEY, "ToolListFilePath")

    Protected Sub New()
        Settings._settings = Global.CalraDor.My.MySettings.Default
        _code = Settings.Code
        _kkType = Settings.KKType
        _autoKidou = Settings.AutoKidou
    End Sub

    Protected Shared Function ReadValue(ByVal key As String, ByVal name As String) As Object
        Using regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(key)
            Return regkey.GetValue(name)
        End Using
    End Function

    Protected Shared Sub WriteValue(ByVal key As String, ByVal name As String, ByVal value As Object)
        Using regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(key)
            If value Is Nothing Then regkey.DeleteValue(name, False) Else regkey.SetValue(name, value)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Settings.Code = _code
        Settings.KKType = _kkType
        Settings.AutoKidou = _autoKidou
        WriteValue(EMULATION_KEY, ExeName, _emulation)
        WriteValue(TOOL_LIST_KEY, "ToolListFilePath", _toolList)
    End Sub

End Class

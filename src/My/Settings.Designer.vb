Option Strict On
Option Explicit On

Imports System.Configuration

Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Synchronized(New MySettings), MySettings)
        Private Shared addedHandler As Boolean

        ' Saves the settings when the application shuts down, if SaveMySettingsOnExit is set.
        Private Shared Sub AutoSaveSettings(ByVal sender As Object, ByVal e As EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub

        ' Mono's settings provider writes a setting that still holds its default as an empty value,
        ' which then reads back empty; marking each value as set has it write the value itself.
        Protected Overrides Sub OnSettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
            For Each value As SettingsPropertyValue In PropertyValues
                value.PropertyValue = value.PropertyValue
            Next
            MyBase.OnSettingsSaving(sender, e)
        End Sub

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                If Not addedHandler Then
                    AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                    addedHandler = True
                End If
                Return defaultInstance
            End Get
        End Property

        <UserScopedSetting(), DefaultSettingValue("60")> _
        Public Property PlayFor() As String
            Get
                Return CStr(Me("PlayFor"))
            End Get
            Set(ByVal value As String)
                Me("PlayFor") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("1")> _
        Public Property ChangeEvery() As String
            Get
                Return CStr(Me("ChangeEvery"))
            End Get
            Set(ByVal value As String)
                Me("ChangeEvery") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("True")> _
        Public Property AlwaysOnTop() As Boolean
            Get
                Return CBool(Me("AlwaysOnTop"))
            End Get
            Set(ByVal value As Boolean)
                Me("AlwaysOnTop") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("True")> _
        Public Property ShowInTaskbar() As Boolean
            Get
                Return CBool(Me("ShowInTaskbar"))
            End Get
            Set(ByVal value As Boolean)
                Me("ShowInTaskbar") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0")> _
        Public Property StatusView() As Integer
            Get
                Return CInt(Me("StatusView"))
            End Get
            Set(ByVal value As Integer)
                Me("StatusView") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("00000000-0000-0000-0000-000000000000")> _
        Public Property ApplicationID() As Guid
            Get
                Return CType(Me("ApplicationID"), Guid)
            End Get
            Set(ByVal value As Guid)
                Me("ApplicationID") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("True")> _
        Public Property IsFirstRun() As Boolean
            Get
                Return CBool(Me("IsFirstRun"))
            End Get
            Set(ByVal value As Boolean)
                Me("IsFirstRun") = value
            End Set
        End Property
    End Class

    <HideModuleName()> _
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module
End Namespace

Namespace Suitcheck
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "8.0.0.0")> _
Friend NotInheritable Class Settings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    Private Shared defaultInstance As Settings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New Settings), Settings)

    Public Sub New()
    End Sub

    Private Sub SettingChangingEventHandler(ByVal sender As Object, ByVal e As Global.System.Configuration.SettingChangingEventArgs)
    End Sub

    Private Sub SettingsSavingEventHandler(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CancelEventArgs)
    End Sub

    Public Shared ReadOnly Property [Default]() As Settings
        Get
            Return defaultInstance
        End Get
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1750")> _
    Public Property InflationPressure() As Integer
        Get
            Return CType(Me("InflationPressure"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("InflationPressure") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1700")> _
    Public Property StabilisePressure() As Integer
        Get
            Return CType(Me("StabilisePressure"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("StabilisePressure") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1650")> _
    Public Property TestPressure() As Integer
        Get
            Return CType(Me("TestPressure"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("TestPressure") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1350")> _
    Public Property PassFailPressure() As Integer
        Get
            Return CType(Me("PassFailPressure"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("PassFailPressure") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("600")> _
    Public Property StabiliseSeconds() As Integer
        Get
            Return CType(Me("StabiliseSeconds"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("StabiliseSeconds") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("360")> _
    Public Property TestSeconds() As Integer
        Get
            Return CType(Me("TestSeconds"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("TestSeconds") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("Pa")> _
    Public Property Units() As String
        Get
            Return CType(Me("Units"), String)
        End Get
        Set(ByVal value As String)
            Me("Units") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property CallUpgrade() As Boolean
        Get
            Return CType(Me("CallUpgrade"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("CallUpgrade") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("Unknown")> _
    Public Property CustomName() As String
        Get
            Return CType(Me("CustomName"), String)
        End Get
        Set(ByVal value As String)
            Me("CustomName") = value
        End Set
    End Property
End Class
End Namespace

Option Strict On
Option Explicit On


Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "12.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
                   If Not addedHandler Then
                        SyncLock addedHandlerLockObject
                            If Not addedHandler Then
                                AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                                addedHandler = True
                            End If
                        End SyncLock
                    End If
#End If
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property DimensionFromLS() As Boolean
            Get
                Return CType(Me("DimensionFromLS"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DimensionFromLS") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0.25")> _
        Public Property stretchValue() As Double
            Get
                Return CType(Me("stretchValue"), Double)
            End Get
            Set(ByVal value As Double)
                Me("stretchValue") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("Drill Holes")> _
        Public Property OffsetHoleLibrary() As String
            Get
                Return CType(Me("OffsetHoleLibrary"), String)
            End Get
            Set(ByVal value As String)
                Me("OffsetHoleLibrary") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("Orifice Plugs")> _
        Public Property OrificeLibrary() As String
            Get
                Return CType(Me("OrificeLibrary"), String)
            End Get
            Set(ByVal value As String)
                Me("OrificeLibrary") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property MergeOrifcieChecked() As Boolean
            Get
                Return CType(Me("MergeOrifcieChecked"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("MergeOrifcieChecked") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("MBolt")> _
        Public Property MHcompID() As String
            Get
                Return CType(Me("MHcompID"), String)
            End Get
            Set(ByVal value As String)
                Me("MHcompID") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("4")> _
        Public Property NumberofMH() As Integer
            Get
                Return CType(Me("NumberofMH"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("NumberofMH") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property IsMHThrough() As Boolean
            Get
                Return CType(Me("IsMHThrough"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("IsMHThrough") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property ReplaceAll() As Boolean
            Get
                Return CType(Me("ReplaceAll"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ReplaceAll") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property MHLastLibrary() As String
            Get
                Return CType(Me("MHLastLibrary"), String)
            End Get
            Set(ByVal value As String)
                Me("MHLastLibrary") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property MHLastCavity() As String
            Get
                Return CType(Me("MHLastCavity"), String)
            End Get
            Set(ByVal value As String)
                Me("MHLastCavity") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("90")> _
        Public Property NetPopupW() As Integer
            Get
                Return CType(Me("NetPopupW"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("NetPopupW") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("118")> _
        Public Property NetPopupH() As Integer
            Get
                Return CType(Me("NetPopupH"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("NetPopupH") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property ShowAllNetsinPopup() As Boolean
            Get
                Return CType(Me("ShowAllNetsinPopup"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ShowAllNetsinPopup") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property AlignMultiple() As Boolean
            Get
                Return CType(Me("AlignMultiple"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("AlignMultiple") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property ChkIncludeCavityWithSlot() As Boolean
            Get
                Return CType(Me("ChkIncludeCavityWithSlot"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ChkIncludeCavityWithSlot") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property MergeOrifcieCheckedHI() As Boolean
            Get
                Return CType(Me("MergeOrifcieCheckedHI"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("MergeOrifcieCheckedHI") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.NorveTro.My.MySettings
            Get
                Return Global.NorveTro.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

Namespace My

	<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.0.3.0"),  _
	 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
	Partial Friend NotInheritable Class MySettings
		Inherits Global.System.Configuration.ApplicationSettingsBase
		
		Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
		
#Region "My.Settings Auto-Save Functionality"
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            SettingsHolder.Settings.Save()
        End If
    End Sub
#End Region
		
		Public Shared Function GetInstance() As MySettings
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
				Return defaultInstance
		End Function
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
		Public Property Horizontal() As Boolean
			Get
				Return CType(Me("Horizontal"),Boolean)
			End Get
			Set
				Me("Horizontal") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("300")>  _
		Public Property LocationX() As Integer
			Get
				Return CType(Me("LocationX"),Integer)
			End Get
			Set
				Me("LocationX") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("200")>  _
		Public Property LocationY() As Integer
			Get
				Return CType(Me("LocationY"),Integer)
			End Get
			Set
				Me("LocationY") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
		Public Property Width() As Integer
			Get
				Return CType(Me("Width"),Integer)
			End Get
			Set
				Me("Width") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
		Public Property ScaleOnTop() As Boolean
			Get
				Return CType(Me("ScaleOnTop"),Boolean)
			End Get
			Set
				Me("ScaleOnTop") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
		Public Property Height() As Integer
			Get
				Return CType(Me("Height"),Integer)
			End Get
			Set
				Me("Height") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("")>  _
		Public Property Code1() As String
			Get
				Return CType(Me("Code1"),String)
			End Get
			Set
				Me("Code1") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("")>  _
		Public Property Code2() As String
			Get
				Return CType(Me("Code2"),String)
			End Get
			Set
				Me("Code2") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
		Public Property ConfirmOnExit() As Boolean
			Get
				Return CType(Me("ConfirmOnExit"),Boolean)
			End Get
			Set
				Me("ConfirmOnExit") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
		Public Property ShowHelpBalloonsOnRuler() As Boolean
			Get
				Return CType(Me("ShowHelpBalloonsOnRuler"),Boolean)
			End Get
			Set
				Me("ShowHelpBalloonsOnRuler") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property FenceRulerOnScreen() As Boolean
			Get
				Return CType(Me("FenceRulerOnScreen"),Boolean)
			End Get
			Set
				Me("FenceRulerOnScreen") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("15")>  _
		Public Property Bump() As Integer
			Get
				Return CType(Me("Bump"),Integer)
			End Get
			Set
				Me("Bump") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
		Public Property ShowLength() As Boolean
			Get
				Return CType(Me("ShowLength"),Boolean)
			End Get
			Set
				Me("ShowLength") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
		Public Property LeftToRightHor() As Boolean
			Get
				Return CType(Me("LeftToRightHor"),Boolean)
			End Get
			Set
				Me("LeftToRightHor") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
		Public Property LeftToRightVer() As Boolean
			Get
				Return CType(Me("LeftToRightVer"),Boolean)
			End Get
			Set
				Me("LeftToRightVer") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ShowReadingGuide() As Boolean
			Get
				Return CType(Me("ShowReadingGuide"),Boolean)
			End Get
			Set
				Me("ShowReadingGuide") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("not yet set")>  _
		Public Property ApplicationVersion() As String
			Get
				Return CType(Me("ApplicationVersion"),String)
			End Get
			Set
				Me("ApplicationVersion") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ControlsAreHidden() As Boolean
			Get
				Return CType(Me("ControlsAreHidden"),Boolean)
			End Get
			Set
				Me("ControlsAreHidden") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("c:\")>  _
		Public Property LastDirectoryLocation() As String
			Get
				Return CType(Me("LastDirectoryLocation"),String)
			End Get
			Set
				Me("LastDirectoryLocation") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("")>  _
		Public Property CustomColours() As String
			Get
				Return CType(Me("CustomColours"),String)
			End Get
			Set
				Me("CustomColours") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("Wood")>  _
		Public Property CurrentSkinName() As String
			Get
				Return CType(Me("CurrentSkinName"),String)
			End Get
			Set
				Me("CurrentSkinName") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
		Public Property ReasonCount() As Integer
			Get
				Return CType(Me("ReasonCount"),Integer)
			End Get
			Set
				Me("ReasonCount") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property QuickStartup() As Boolean
			Get
				Return CType(Me("QuickStartup"),Boolean)
			End Get
			Set
				Me("QuickStartup") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("not yet set")>  _
		Public Property Language() As String
			Get
				Return CType(Me("Language"),String)
			End Get
			Set
				Me("Language") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
		Public Property AdjustReadingGuideThickness() As Integer
			Get
				Return CType(Me("AdjustReadingGuideThickness"),Integer)
			End Get
			Set
				Me("AdjustReadingGuideThickness") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property AutoExpand() As Boolean
			Get
				Return CType(Me("AutoExpand"),Boolean)
			End Get
			Set
				Me("AutoExpand") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
		Public Property scale() As Single
			Get
				Return CType(Me("scale"),Single)
			End Get
			Set
				Me("scale") = value
			End Set
		End Property
	End Class
End Namespace

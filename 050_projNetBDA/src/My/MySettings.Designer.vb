Option Strict On
Option Explicit On

Namespace My
	
	<Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
	 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "15.9.0.0"),  _
	 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
	Partial Friend NotInheritable Class MySettings
		Inherits Global.System.Configuration.ApplicationSettingsBase
		
		Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
		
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
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ViewProductionCounts() As Boolean
			Get
				Return CType(Me("ViewProductionCounts"),Boolean)
			End Get
			Set
				Me("ViewProductionCounts") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ViewGroupedProduction() As Boolean
			Get
				Return CType(Me("ViewGroupedProduction"),Boolean)
			End Get
			Set
				Me("ViewGroupedProduction") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ViewProductionGroupedByJob() As Boolean
			Get
				Return CType(Me("ViewProductionGroupedByJob"),Boolean)
			End Get
			Set
				Me("ViewProductionGroupedByJob") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ViewProductionGroupedByProfile() As Boolean
			Get
				Return CType(Me("ViewProductionGroupedByProfile"),Boolean)
			End Get
			Set
				Me("ViewProductionGroupedByProfile") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ViewProductionGroupedByColor() As Boolean
			Get
				Return CType(Me("ViewProductionGroupedByColor"),Boolean)
			End Get
			Set
				Me("ViewProductionGroupedByColor") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ViewProductionGroupedByTime() As Boolean
			Get
				Return CType(Me("ViewProductionGroupedByTime"),Boolean)
			End Get
			Set
				Me("ViewProductionGroupedByTime") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ViewGroupedPieces() As Boolean
			Get
				Return CType(Me("ViewGroupedPieces"),Boolean)
			End Get
			Set
				Me("ViewGroupedPieces") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ViewPiecesGroupedByJob() As Boolean
			Get
				Return CType(Me("ViewPiecesGroupedByJob"),Boolean)
			End Get
			Set
				Me("ViewPiecesGroupedByJob") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ViewPiecesGroupedByProfile() As Boolean
			Get
				Return CType(Me("ViewPiecesGroupedByProfile"),Boolean)
			End Get
			Set
				Me("ViewPiecesGroupedByProfile") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ViewPiecesGroupedByColor() As Boolean
			Get
				Return CType(Me("ViewPiecesGroupedByColor"),Boolean)
			End Get
			Set
				Me("ViewPiecesGroupedByColor") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ViewPiecesGroupedByCommission() As Boolean
			Get
				Return CType(Me("ViewPiecesGroupedByCommission"),Boolean)
			End Get
			Set
				Me("ViewPiecesGroupedByCommission") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ViewPiecesGroupedByDesignation() As Boolean
			Get
				Return CType(Me("ViewPiecesGroupedByDesignation"),Boolean)
			End Get
			Set
				Me("ViewPiecesGroupedByDesignation") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ViewSummedMessages() As Boolean
			Get
				Return CType(Me("ViewSummedMessages"),Boolean)
			End Get
			Set
				Me("ViewSummedMessages") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ViewPieceCounts() As Boolean
			Get
				Return CType(Me("ViewPieceCounts"),Boolean)
			End Get
			Set
				Me("ViewPieceCounts") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ViewMaintenanceCounts() As Boolean
			Get
				Return CType(Me("ViewMaintenanceCounts"),Boolean)
			End Get
			Set
				Me("ViewMaintenanceCounts") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property ViewWordorderCounts() As Boolean
			Get
				Return CType(Me("ViewWordorderCounts"),Boolean)
			End Get
			Set
				Me("ViewWordorderCounts") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property SumViewProductionCounts() As Boolean
			Get
				Return CType(Me("SumViewProductionCounts"),Boolean)
			End Get
			Set
				Me("SumViewProductionCounts") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property SumViewGroupedProduction() As Boolean
			Get
				Return CType(Me("SumViewGroupedProduction"),Boolean)
			End Get
			Set
				Me("SumViewGroupedProduction") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property SumViewProductionGroupedByJob() As Boolean
			Get
				Return CType(Me("SumViewProductionGroupedByJob"),Boolean)
			End Get
			Set
				Me("SumViewProductionGroupedByJob") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property SumViewProductionGroupedByProfile() As Boolean
			Get
				Return CType(Me("SumViewProductionGroupedByProfile"),Boolean)
			End Get
			Set
				Me("SumViewProductionGroupedByProfile") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property SumViewProductionGroupedByColor() As Boolean
			Get
				Return CType(Me("SumViewProductionGroupedByColor"),Boolean)
			End Get
			Set
				Me("SumViewProductionGroupedByColor") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property SumViewGroupedPieces() As Boolean
			Get
				Return CType(Me("SumViewGroupedPieces"),Boolean)
			End Get
			Set
				Me("SumViewGroupedPieces") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property SumViewPiecesGroupedByJob() As Boolean
			Get
				Return CType(Me("SumViewPiecesGroupedByJob"),Boolean)
			End Get
			Set
				Me("SumViewPiecesGroupedByJob") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property SumViewPiecesGroupedByProfile() As Boolean
			Get
				Return CType(Me("SumViewPiecesGroupedByProfile"),Boolean)
			End Get
			Set
				Me("SumViewPiecesGroupedByProfile") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property SumViewPiecesGroupedByColor() As Boolean
			Get
				Return CType(Me("SumViewPiecesGroupedByColor"),Boolean)
			End Get
			Set
				Me("SumViewPiecesGroupedByColor") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property SumViewPiecesGroupedByCommission() As Boolean
			Get
				Return CType(Me("SumViewPiecesGroupedByCommission"),Boolean)
			End Get
			Set
				Me("SumViewPiecesGroupedByCommission") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property SumViewPiecesGroupedByDesignation() As Boolean
			Get
				Return CType(Me("SumViewPiecesGroupedByDesignation"),Boolean)
			End Get
			Set
				Me("SumViewPiecesGroupedByDesignation") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property SumViewSummedMessages() As Boolean
			Get
				Return CType(Me("SumViewSummedMessages"),Boolean)
			End Get
			Set
				Me("SumViewSummedMessages") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property SumViewPieceCounts() As Boolean
			Get
				Return CType(Me("SumViewPieceCounts"),Boolean)
			End Get
			Set
				Me("SumViewPieceCounts") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property SumViewMaintenanceCounts() As Boolean
			Get
				Return CType(Me("SumViewMaintenanceCounts"),Boolean)
			End Get
			Set
				Me("SumViewMaintenanceCounts") = value
			End Set
		End Property
		
		<Global.System.Configuration.UserScopedSettingAttribute(),  _
		 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
		Public Property SumViewWordorderCounts() As Boolean
			Get
				Return CType(Me("SumViewWordorderCounts"),Boolean)
			End Get
			Set
				Me("SumViewWordorderCounts") = value
			End Set
		End Property
	End Class
End Namespace
